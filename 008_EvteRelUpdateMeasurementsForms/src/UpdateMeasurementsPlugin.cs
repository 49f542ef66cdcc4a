/*
 * Registers one host menu item and, when it is clicked, opens frmUpdateMeasurements modally with
 * the host passed in, then disposes the form when it closes. Initialize must run first, because
 * Terminate and the click both use the stored host. Every other host event is accepted and
 * ignored.
 */
using System;
using System.Drawing;
using MapWindow.Interfaces;
using EvteRel.UpdateMeasurements.Forms;

namespace EvteRel.UpdateMeasurements
{
    /// <summary>The part's start in the host: one menu item that opens frmUpdateMeasurements.</summary>
    public class UpdateMeasurementsPlugin : IPlugin
    {
        private const string MenuName = "mnuEvteRelUpdateMeasurements";
        private IMapWin _mapWin;

        public string Author => "";
        /// <summary>
        /// The assembly file's last write time, in the current culture's format.
        /// </summary>
        public string BuildDate => System.IO.File.GetLastWriteTime(GetType().Assembly.Location).ToString();
        public string Description => "Writes area, perimeter or length into the attribute table";
        public string Name => "Update measurements";
        public string SerialNumber => "";
        public string Version => GetType().Assembly.GetName().Version.ToString();

        public void Initialize(IMapWin MapWin, int ParentHandle)
        {
            _mapWin = MapWin;
            // AddMenu returns the new item, and its caption is set here; Terminate removes it by
            // MenuName.
            _mapWin.Menus.AddMenu(MenuName).Text = "Update measurements";
        }

        public void Terminate()
        {
            _mapWin.Menus.Remove(MenuName);
        }

        public void ItemClicked(string ItemName, ref bool Handled)
        {
            // Items of other plugins are left with Handled unchanged.
            if (ItemName != MenuName)
                return;
            // Handled is set before the form opens, so the click counts as handled even when the
            // form fails.
            Handled = true;
            try
            {
                // Any exception while building or showing the form is swallowed below and does not
                // reach the host.
                using (frmUpdateMeasurements form = new frmUpdateMeasurements(_mapWin))
                    form.ShowDialog();
            }
            catch (Exception)
            {
                // The form has already told the user why it can't open.
            }
        }

        /// <summary>
        /// IPlugin requires these host events, and this plugin has no use for them.
        /// </summary>
        public void LayerRemoved(int Handle) { }
        public void LayersAdded(Layer[] Layers) { }
        public void LayersCleared() { }
        public void LayerSelected(int Handle) { }
        public void LegendDoubleClick(int Handle, ClickLocation Location, ref bool Handled) { }
        public void LegendMouseDown(int Handle, int Button, ClickLocation Location, ref bool Handled) { }
        public void LegendMouseUp(int Handle, int Button, ClickLocation Location, ref bool Handled) { }
        public void MapDragFinished(Rectangle Bounds, ref bool Handled) { }
        public void MapExtentsChanged() { }
        public void MapMouseDown(int Button, int Shift, int x, int y, ref bool Handled) { }
        public void MapMouseUp(int Button, int Shift, int x, int y, ref bool Handled) { }
        public void MapMouseMove(int ScreenX, int ScreenY, ref bool Handled) { }
        public void Message(string msg, ref bool Handled) { }
        public void ProjectLoading(string ProjectFile, string SettingsString) { }
        public void ProjectSaving(string ProjectFile, ref string SettingsString) { }
        public void ShapesSelected(int Handle, SelectInfo SelectInfo) { }
    }
}
