using System.Windows.Forms;

namespace VnRPToolkit
{
    /// <summary>
    /// State the plug-in shares between its classes: the host, its main form, the menus and the
    /// georeferencing form while it is open.
    /// </summary>
    public static class mPublics
    {
        public static MapWindow.Interfaces.IMapWin g_MW;
        public static Form g_MapWindowForm;
        public static clsMenus g_MWMenus;
        public static frmGeoreference g_georef_form;
    }
}
