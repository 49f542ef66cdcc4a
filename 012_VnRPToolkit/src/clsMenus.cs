namespace VnRPToolkit
{
    /// <summary>
    /// The plug-in's menus in the host: a top menu with the georeferencing item.
    /// </summary>
    public class clsMenus
    {
        private const string MNU_TOOLKIT = "mnuVnRPToolkit";
        private const string MNU_GEOREFERENCE = "mnuVnRPGeoreference";

        private MapWindow.Interfaces.IMapWin m_MapWin;

        public clsMenus(ref MapWindow.Interfaces.IMapWin MapWin)
        {
            m_MapWin = MapWin;
        }

        public void LoadMenus()
        {
            m_MapWin.Menus.AddMenu(MNU_TOOLKIT).Text = "VnRP Toolkit";
            m_MapWin.Menus.AddMenu(MNU_GEOREFERENCE, MNU_TOOLKIT, null, "Georeference raster...");
        }

        public void HandleMenuEvent(string ItemName, ref bool Handled)
        {
            if (ItemName != MNU_GEOREFERENCE)
                return;
            if (mPublics.g_georef_form == null || mPublics.g_georef_form.IsDisposed)
            {
                mPublics.g_georef_form = new frmGeoreference();
                mPublics.g_georef_form.Show(mPublics.g_MapWindowForm);
            }
            else
                mPublics.g_georef_form.Activate();
            Handled = true;
        }

        public void DestroyMenus()
        {
            m_MapWin.Menus.Remove(MNU_GEOREFERENCE);
            m_MapWin.Menus.Remove(MNU_TOOLKIT);
        }
    }
}
