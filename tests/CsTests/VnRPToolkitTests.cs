/*
 * Tests the georeferencing toolkit plugin: its menu entries, its ignoring of other plugins' menu
 * items, and the world file it writes from control points. Each instance gives the host a fixed
 * 1000 x 1000 unit map extent, so map clicks turn into known projected coordinates, and writes a
 * one-byte scan.tif whose world file is scan.tfw. Georeference drives the form from the menu: it
 * types raster positions into the grid, sends map clicks to every plugin and saves.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

public class VnRPToolkitTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    readonly string image;
    readonly Host.MainForm host = new Host.MainForm();

    public VnRPToolkitTests()
    {
        Directory.CreateDirectory(dir);
        image = Path.Combine(dir, "scan.tif");
        File.WriteAllBytes(image, new byte[] { 0 });
        var ext = new MapWinGIS.Extents();
        ext.SetBounds(500000, 4000000, 0, 501000, 4001000, 0);
        // The extent is set before the plugin starts, so pixel-to-map conversions in the tests use
        // this view.
        host.View.Extents = ext;
        host.StartPlugin(new VnRPToolkit.VnRPToolkit());
    }

    public void Dispose()
    {
        // The georeference form, if one was opened, is closed before the host.
        VnRPToolkit.mPublics.g_georef_form?.Close();
        host.Close();
        Directory.Delete(dir, true);
    }

    /// <summary>
    /// Single throws unless exactly one control has the name.
    /// </summary>
    static T Find<T>(Form f, string name) where T : Control => (T)f.Controls.Find(name, true).Single();

    /// <summary>Opens the form through the menu, types the raster positions, clicks the pixels on the map and writes the world file.</summary>
    Form Georeference(double[][] typed, int[][] clicks)
    {
        host.ItemClicked("mnuVnRPGeoreference");
        Form form = Application.OpenForms.Cast<Form>().Single(f => f is VnRPToolkit.frmGeoreference && !f.IsDisposed);
        Find<TextBox>(form, "txtImage").Text = image;
        var grid = Find<DataGridView>(form, "dgvPoints");
        foreach (var t in typed)
            grid.Rows.Add(t[0].ToString(), t[1].ToString());
        foreach (var c in clicks)
            host.ForEachPlugin((MapWindow.Interfaces.IPlugin p, ref bool h) => p.MapMouseDown(1, 0, c[0], c[1], ref h));
        Find<Button>(form, "btnSave").PerformClick();
        return form;
    }

    [Fact]
    public void LoadingAddsTheMenuAndTerminateRemovesIt()
    {
        Assert.NotNull(host.Menus["mnuVnRPToolkit"]);
        Assert.NotNull(host.Menus["mnuVnRPGeoreference"]);
        host.Close();
        // Closing the host must take both menu entries away again.
        Assert.Null(host.Menus["mnuVnRPToolkit"]);
        Assert.Null(host.Menus["mnuVnRPGeoreference"]);
    }

    [Fact]
    public void AnotherPluginsItemIsLeftUnhandled()
    {
        bool handled = false;
        // The toolkit is the only plugin started, so it is entry 0.
        host.PluginList[0].ItemClicked("mnuSomeoneElse", ref handled);
        Assert.False(handled);
        Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is VnRPToolkit.frmGeoreference);
    }

    [Fact]
    public void ThreeMapClicksGiveWorldFileMappingTypedPixelsOntoClickedPoints()
    {
        double[][] typed = { new double[] { 0, 0 }, new double[] { 200, 10 }, new double[] { 30, 150 } };
        int[][] clicks = { new[] { 40, 30 }, new[] { 400, 60 }, new[] { 90, 300 } };
        Form form = Georeference(typed, clicks);
        var grid = Find<DataGridView>(form, "dgvPoints");
        string world = Path.Combine(dir, "scan.tfw");
        // Parsed with the invariant culture, so the file's '.' decimal separator reads the same
        // under any locale.
        double[] w = File.ReadAllLines(world).Select(l => double.Parse(l, CultureInfo.InvariantCulture)).ToArray();
        Assert.Equal(6, w.Length);
        for (int i = 0; i < 3; i++)
        {
            double x = 0, y = 0;
            host.View.PixelToProj(clicks[i][0], clicks[i][1], ref x, ref y);
            Assert.Equal(x, Convert.ToDouble(grid.Rows[i].Cells[2].Value));
            Assert.Equal(y, Convert.ToDouble(grid.Rows[i].Cells[3].Value));
            // World file order A, D, B, E, C, F: x = A*col + B*row + C and y = D*col + E*row + F,
            // so each typed raster position must land on its clicked point to 6 decimals.
            Assert.Equal(x, w[0] * typed[i][0] + w[2] * typed[i][1] + w[4], 6);
            Assert.Equal(y, w[1] * typed[i][0] + w[3] * typed[i][1] + w[5], 6);
        }
    }

    [Fact]
    public void NoWorldFileFromTooFewOrCollinearPoints()
    {
        // Two control points give the status message and no world file.
        Form form = Georeference(new[] { new double[] { 0, 0 }, new double[] { 10, 10 } }, new[] { new[] { 10, 10 }, new[] { 50, 50 } });
        Assert.Equal("Three or more control points are needed.", Find<Label>(form, "lblStatus").Text);
        form.Close();
        // The raster positions (0,0), (10,10) and (20,20) lie on one line even though the clicks
        // do not, and this is enough for the form to report collinear points.
        form = Georeference(new[] { new double[] { 0, 0 }, new double[] { 10, 10 }, new double[] { 20, 20 } }, new[] { new[] { 10, 10 }, new[] { 50, 50 }, new[] { 70, 20 } });
        Assert.Equal("The control points lie on one line.", Find<Label>(form, "lblStatus").Text);
        // Neither attempt may leave a world file behind.
        Assert.False(File.Exists(Path.Combine(dir, "scan.tfw")));
    }
}
