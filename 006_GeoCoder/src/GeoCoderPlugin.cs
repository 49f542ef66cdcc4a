/*
 * Adds one host menu item that asks for an address, passes it to a GoogleGeoCode object and shows
 * the locations it returns in a message box. Initialize must run before Terminate or a click,
 * because both use the stored host. A result of exactly one location may stand for a failure,
 * which is read from its accuracy. Any other result, including an empty one, is listed field by
 * field.
 */
using System.Text;
using System.Windows.Forms;
using MapWindow.Interfaces;
using Microsoft.VisualBasic;

namespace GeoCoder
{
    /// <summary>
    /// The host's entry to the part: one menu item that asks for an address, geocodes it and shows
    /// each location's fields under their names, or the failure it reports.
    /// </summary>
    public class GeoCoderPlugin : IPlugin
    {
        private const string MenuName = "mnuGeoCodeAddress";
        private IMapWin mapWin;

        public string Author => "";
        /// <summary>
        /// The assembly file's last write time, in the current culture's format.
        /// </summary>
        public string BuildDate => System.IO.File.GetLastWriteTime(GetType().Assembly.Location).ToString();
        public string Description => "Geocodes an address through the web geocoder.";
        public string Name => "GeoCoder";
        public string SerialNumber => "";
        public string Version => GetType().Assembly.GetName().Version.ToString();

        public void Initialize(IMapWin MapWin, int ParentHandle)
        {
            mapWin = MapWin;
            // The item is added at top level with no icon, and Terminate removes it by the same
            // name.
            mapWin.Menus.AddMenu(MenuName, "", null, "Geocode Address...");
        }

        public void Terminate() => mapWin.Menus.Remove(MenuName);

        public void ItemClicked(string ItemName, ref bool Handled)
        {
            // Clicks on other plugins' items return with Handled left untouched.
            if (ItemName != MenuName) return;
            Handled = true;
            var address = Interaction.InputBox("Address to geocode:", "GeoCoder");
            // InputBox gives an empty string on Cancel as well as on empty input, so both end here
            // without calling the geocoder.
            if (address.Length == 0) return;
            var geoCode = new GoogleGeoCode();
            geoCode.SetAddress(address);
            var locations = geoCode.GeoCodeAddress();
            // A single location whose accuracy is -1 or above 200 carries the failure.
            var failure = locations.Length == 1 ? locations[0].accuracy : 0;
            // With no locations the loop below adds nothing, so this text is the whole message.
            var text = new StringBuilder(locations.Length == 0 ? "No location found." : "");
            if (failure == -1)
                text.Append("The geocoder could not be reached, or its reply could not be read.");
            else if (failure > 200)
                text.Append("The geocoder failed with status code " + failure + ".");
            else
                foreach (var local in locations)
                {
                    // Each field index from 0 to count() - 1 gives one "name: value" line, and a
                    // blank line separates locations.
                    for (var i = 0; i < local.count(); i++)
                        text.AppendLine(local.get_FieldName(i) + ": " + local[i]);
                    text.AppendLine();
                }
            MessageBox.Show(text.ToString(), "GeoCoder");
        }

        public void LayerRemoved(int Handle) { }
        public void LayersAdded(Layer[] Layers) { }
        public void LayersCleared() { }
        public void LayerSelected(int Handle) { }
        public void LegendDoubleClick(int Handle, ClickLocation Location, ref bool Handled) { }
        public void LegendMouseDown(int Handle, int Button, ClickLocation Location, ref bool Handled) { }
        public void LegendMouseUp(int Handle, int Button, ClickLocation Location, ref bool Handled) { }
        public void MapDragFinished(System.Drawing.Rectangle Bounds, ref bool Handled) { }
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
