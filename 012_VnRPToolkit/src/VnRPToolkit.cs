/*
 * Acts as a MapWindow plugin that puts its tools into the host's menus and forwards host events to
 * them. Initialize stores the host, its main form and a menu helper in the shared mPublics fields,
 * so it must run before ItemClicked or Terminate use that helper. Menu clicks go to the helper,
 * and map clicks go to the georeferencing form while it is open. Terminate removes the menus
 * again, and most of the other host callbacks do nothing.
 */
using MapWinGIS;

using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace VnRPToolkit
{
    public class VnRPToolkit : MapWindow.Interfaces.IPlugin
    {
        #region Map_window_necessary_Stuff

        public string Author
        {
            get
            {
                return "Torvivia";
            }
        }
        public string BuildDate
        {
            get
            {
                // The build date is the assembly file's last write time, formatted with the
                // current culture.
                return (new FileInfo(GetType().Assembly.Location)).LastWriteTime.ToString();
            }
        }
        public string Description
        {
            get
            {
                return "Raster tools for Fuzzy logic analysis";
            }
        }
        [CLSCompliant(false)]
        public void Initialize(MapWindow.Interfaces.IMapWin MapWin, int ParentHandle)
        {
            mPublics.g_MW = MapWin;
            // Form.FromHandle returns null when the handle is not a Windows Forms control, and in
            // that case g_MapWindowForm is null.
            mPublics.g_MapWindowForm = (Form)Form.FromHandle(new IntPtr(ParentHandle));
            mPublics.g_MWMenus = new clsMenus(ref MapWin);
            // Menus are loaded only after the helper holds the host reference it was built with.
            mPublics.g_MWMenus.LoadMenus();
        }
        public void ItemClicked(string ItemName, ref bool Handled)
        {
            // Handled is passed by reference, so the menu helper decides whether the host treats
            // the click as consumed.
            mPublics.g_MWMenus.HandleMenuEvent(ItemName, ref Handled);
        }
        public void LayerRemoved(int Handle)
        {
        }

        [CLSCompliant(false)]
        public void LayersAdded(MapWindow.Interfaces.Layer[] Layers)
        {
        }

        public void LayersCleared()
        {
        }

        public void LayerSelected(int Handle)
        {
        }

        [CLSCompliant(false)]
        public void LegendDoubleClick(int Handle, MapWindow.Interfaces.ClickLocation Location, ref bool Handled)
        {
        }

        [CLSCompliant(false)]
        public void LegendMouseDown(int Handle, int Button, MapWindow.Interfaces.ClickLocation Location, ref bool Handled)
        {
        }

        [CLSCompliant(false)]
        public void LegendMouseUp(int Handle, int Button, MapWindow.Interfaces.ClickLocation Location, ref bool Handled)
        {
        }

        public void MapDragFinished(System.Drawing.Rectangle Bounds, ref bool Handled)
        {
        }

        public void MapExtentsChanged()
        {
        }

        public void MapMouseDown(int Button, int Shift, int x, int y, ref bool Handled)
        {
            // While the georeferencing form is open, pass map clicks to it in map coordinates.
            if (mPublics.g_georef_form != null && !mPublics.g_georef_form.IsDisposed)
            {
                double projX = 0, projY = 0;
                // PixelToProj writes the map-projection coordinates of the clicked screen pixel
                // into projX and projY.
                mPublics.g_MW.View.PixelToProj(x, y, ref projX, ref projY);
                mPublics.g_georef_form.NotifyMapClick(projX, projY);
            }
        }

        public void MapMouseMove(int ScreenX, int ScreenY, ref bool Handled)
        {
        }

        public void MapMouseUp(int Button, int Shift, int x, int y, ref bool Handled)
        {
        }

        public void Message(string msg, ref bool Handled)
        {
        }
        public string Name
        {
            get
            {
                return "Reddys VnRPToolkit";
            }
        }
        public void ProjectLoading(string ProjectFile, string SettingsString)
        {
        }
        public void ProjectSaving(string ProjectFile, ref string SettingsString)
        {
        }
        public string SerialNumber
        {
            get
            {
                // No serial number is reported.
                return "";
            }
        }
        [CLSCompliant(false)]
        public void ShapesSelected(int Handle, MapWindow.Interfaces.SelectInfo SelectInfo)
        {
        }
        public void Terminate()
        {
            // This depends on Initialize having created g_MWMenus.
            mPublics.g_MWMenus.DestroyMenus();
        }
        public string Version
        {
            get
            {
                string lstrSubRevision;
                string lstrMainRevision = FileVersionInfo.GetVersionInfo((System.Reflection.Assembly.GetExecutingAssembly().Location)).FileMajorPart.ToString();
                string lstrMinorRevision = FileVersionInfo.GetVersionInfo((System.Reflection.Assembly.GetExecutingAssembly().Location)).FileMinorPart.ToString();
                lstrSubRevision = FileVersionInfo.GetVersionInfo((System.Reflection.Assembly.GetExecutingAssembly().Location)).FileBuildPart.ToString();
                return lstrMainRevision + "." + lstrMinorRevision + "." + lstrSubRevision;
            }
        }

        #endregion
    }
}
