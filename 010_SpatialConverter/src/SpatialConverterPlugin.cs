using System.Drawing;
using MapWindow.Interfaces;
using SpatialConverter.Forms;

namespace SpatialConverter
{
    /// <summary>
    /// The part's start in the host: menu items that open the export forms.
    /// </summary>
    public class SpatialConverterPlugin : IPlugin
    {
        private IMapWin mapWin;

        public string Author => "";
        public string BuildDate => System.IO.File.GetLastWriteTime(GetType().Assembly.Location).ToString();
        public string Description => "Exports a shapefile to DBF and XLS";
        public string Name => "Spatial Converter";
        public string SerialNumber => "";
        public string Version => GetType().Assembly.GetName().Version.ToString();

        public void Initialize(IMapWin MapWin, int ParentHandle)
        {
            mapWin = MapWin;
            mapWin.Menus.AddMenu("mnuSpatialConverter", null, null, "Spatial Converter");
            mapWin.Menus.AddMenu("mnuExportDBF", "mnuSpatialConverter", null, "Export shapefile to DBF");
            mapWin.Menus.AddMenu("mnuExportXLS", "mnuSpatialConverter", null, "Export shapefile to XLS");
        }

        public void Terminate()
        {
            mapWin.Menus.Remove("mnuSpatialConverter");
        }

        public void ItemClicked(string ItemName, ref bool Handled)
        {
            if (ItemName == "mnuExportDBF") new ExportDBF().Show();
            else if (ItemName == "mnuExportXLS") new ExportXLS().Show();
            else return;
            Handled = true;
        }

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
