/*
 * Tests the update-measurements form, which writes polygon area and perimeter, or polyline length,
 * into DBF fields in chosen units. AddLayer writes each test's shapefile byte by byte, along with
 * its .dbf and .prj, and adds it to the host's map. The form is opened either from the plugin's
 * menu item, with a timer driving it, or directly on the host. Results are checked by reading the
 * .dbf back with DbfTable. Each test instance has its own folder and host, both disposed
 * afterwards.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using EvteRel.UpdateMeasurements;
using EvteRel.UpdateMeasurements.Forms;
using MapWinGIS;
using Xunit;

public class UpdateMeasurementsTests : IDisposable
{
    /// <summary>
    /// Projected system whose linear unit is the metre, factor 1.0.
    /// </summary>
    const string Metres = "PROJCS[\"UTM\",GEOGCS[\"WGS84\",UNIT[\"Degree\",0.0174532925199433]],UNIT[\"Meter\",1.0]]";
    readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    readonly Host.MainForm host = new Host.MainForm();

    public UpdateMeasurementsTests() => Directory.CreateDirectory(dir);

    public void Dispose()
    {
        host.Dispose();
        Directory.Delete(dir, true);
    }

    /// <summary>A rectangle's ring: clockwise (an outer ring) or counter-clockwise (a hole).</summary>
    static double[] Ring(double x0, double y0, double x1, double y1, bool clockwise = true) => clockwise
        ? new[] { x0, y0, x0, y1, x1, y1, x1, y0, x0, y0 }
        : new[] { x0, y0, x1, y0, x1, y1, x0, y1, x0, y0 };

    /// <summary>
    /// The shapefile header's file code and length and each record's number and length are
    /// big-endian, while BinaryWriter writes little-endian.
    /// </summary>
    static int BE(int v) => System.Net.IPAddress.HostToNetworkOrder(v);

    /// <summary>Writes name.shp of the type (3 polyline, 5 polygon; each shape its parts' x,y lists), a .dbf
    /// holding 1 in its one field and the .prj, and adds it to the host's map.</summary>
    void AddLayer(string name, int type, string prj, DbfField field, params double[][][] shapes)
    {
        string shp = Path.Combine(dir, name + ".shp");
        // Record content length in 16-bit words: 44 fixed bytes (type, box, part and point
        // counts), 4 per part index, 8 per double; one five-point ring gives (44 + 4 + 80) / 2 =
        // 64.
        Func<double[][], int> words = parts => (44 + 4 * parts.Length + 8 * parts.Sum(p => p.Length)) / 2;
        using (var w = new BinaryWriter(File.Create(shp)))
        {
            // File length in words is the 100-byte header (50) plus, per record, its 8-byte header
            // (4) and content.
            w.Write(BE(9994)); w.Write(new byte[20]); w.Write(BE(50 + shapes.Sum(s => 4 + words(s))));
            // Version, shape type, then 64 zero bytes for the bounding box, completing the
            // 100-byte header.
            w.Write(1000); w.Write(type); w.Write(new byte[64]);
            for (int i = 0; i < shapes.Length; i++)
            {
                double[][] parts = shapes[i];
                w.Write(BE(i + 1)); w.Write(BE(words(parts)));
                // Content: type, a zeroed 32-byte box, part count, and point count, which is half
                // the doubles since parts are flat x,y lists.
                w.Write(type); w.Write(new byte[32]); w.Write(parts.Length); w.Write(parts.Sum(p => p.Length) / 2);
                // Each part's start index is the running point count; two five-point rings give 0
                // and 5.
                for (int p = 0, first = 0; p < parts.Length; first += parts[p++].Length / 2)
                    w.Write(first);
                foreach (double d in parts.SelectMany(p => p))
                    w.Write(d);
            }
        }
        var table = new DbfTable();
        table.Fields.Add(field);
        // One row per shape, each holding 1, which a character field reads back as "1".
        table.Rows.AddRange(shapes.Select(s => new object[] { 1 }));
        table.Write(Path.ChangeExtension(shp, ".dbf"));
        File.WriteAllText(Path.ChangeExtension(shp, ".prj"), prj);
        host.Layers.Add(shp);
    }

    DbfTable Table(string name) => DbfTable.Read(Path.Combine(dir, name + ".dbf"));

    frmUpdateMeasurements Open()
    {
        var form = new frmUpdateMeasurements(host);
        form.Show();
        return form;
    }

    [Fact]
    public void MenuItemOpensTheFormThatWritesAreaAndPerimeterIntoNewFields()
    {
        // A 10 x 20 rectangle, and the same with a 2 x 5 hole.
        AddLayer("parcels", 5, Metres, new DbfField("NAME", 'C', 10, 0),
            new[] { Ring(0, 0, 10, 20) }, new[] { Ring(0, 0, 10, 20), Ring(2, 2, 4, 7, false) });
        host.StartPlugin(new UpdateMeasurementsPlugin());
        Exception error = null;
        var timer = new Timer { Interval = 50 };
        timer.Tick += (s, e) =>
        {
            var f = Application.OpenForms.OfType<frmUpdateMeasurements>().FirstOrDefault(x => x.Visible);
            if (f == null)
                return;
            // Stopped first so later ticks don't act on the form while it is closing.
            timer.Stop();
            try
            {
                Assert.Equal("Meters", f.cboShpUnits.SelectedItem);
                f.radioAreaNew.Checked = true; f.txtArea.Text = "AREA"; f.numPrecisionArea.Value = 1;
                f.radioPerimeterNew.Checked = true; f.txtPerimeter.Text = "PERIM"; f.numPrecisionPerimeter.Value = 2;
                f.btnUpdateMeasurements.PerformClick();
            }
            catch (Exception ex)
            {
                // An exception thrown in the tick handler would not reach the test, so it is kept
                // and checked after the menu call returns.
                error = ex;
            }
            f.Close();
        };
        timer.Start();
        // The timer must already be running: ItemClicked only returns after the tick handler has
        // filled in and closed the form.
        host.ItemClicked("mnuEvteRelUpdateMeasurements");
        timer.Stop();
        Assert.Null(error);

        DbfTable t = Table("parcels");
        Assert.Equal(new[] { "NAME C 0", "AREA N 1", "PERIM N 2" }, t.Fields.Select(f => f.Name + " " + f.Type + " " + f.Decimals));
        // The full rectangle is 10 x 20 = 200 with perimeter 60; the hole removes 2 x 5 = 10 of
        // area and adds its 14 of perimeter, giving 190 and 74.
        Assert.Equal(new object[] { "1", 200.0, 60.0 }, t.Rows[0]);
        Assert.Equal(new object[] { "1", 190.0, 74.0 }, t.Rows[1]);
        // The layer's open shapefile sees the two new fields as well, not just the file on disk.
        Assert.Equal(3, ((Shapefile)host.Layers[host.Layers.CurrentLayer].GetObject()).NumFields);
    }

    [Fact]
    public void ExistingFieldIsOverwrittenWithTheAreaConvertedFromTheProjectionUnits()
    {
        AddLayer("feet", 5, "PROJCS[\"StatePlane\",GEOGCS[\"NAD83\",UNIT[\"Degree\",0.0174532925199433]],UNIT[\"Foot_US\",0.3048006096012192]]",
            new DbfField("AREA", 'N', 12, 2), new[] { Ring(0, 0, 10, 20) });
        using (var f = Open())
        {
            Assert.Equal("Feet", f.cboShpUnits.SelectedItem);
            Assert.Equal("Meters", f.cboCalculatedUnits.SelectedItem);
            f.radioAreaExisting.Checked = true;
            f.btnUpdateMeasurements.PerformClick();
        }
        // Foot_US is 0.3048006096 m, so 200 square feet is 200 x 0.0929034 = 18.5807 square
        // metres, stored with the field's 2 decimals.
        Assert.Equal(new object[] { 18.58 }, Table("feet").Rows[0]);
    }

    [Fact]
    public void PolylineGetsTheLengthOfAllItsParts()
    {
        AddLayer("roads", 3, Metres, new DbfField("NAME", 'C', 10, 0), new[] { new double[] { 0, 0, 3, 4 }, new double[] { 10, 10, 10, 20 } });
        using (var f = Open())
        {
            // The area and perimeter group is hidden for a polyline layer.
            Assert.False(f.grpBoxAttributesPolygon.Visible);
            f.cboCalculatedUnits.SelectedItem = "Kilometers";
            f.radioLengthNew.Checked = true; f.txtLength.Text = "LEN_KM"; f.numPrecisionLength.Value = 3;
            f.btnUpdateMeasurements.PerformClick();
        }
        // The parts are 5 m (3-4-5) and 10 m long, 15 m in all, written as 0.015 km to three
        // decimals.
        Assert.Equal(new object[] { "1", 0.015 }, Table("roads").Rows[0]);
    }

    [Fact]
    public void DegreesAreMeasuredOnTheSphere()
    {
        AddLayer("cell", 5, "GEOGCS[\"WGS84\",DATUM[\"WGS_1984\",SPHEROID[\"WGS84\",6378137,298.257223563]],UNIT[\"Degree\",0.0174532925199433]]",
            new DbfField("NAME", 'C', 10, 0), new[] { Ring(0, 0, 1, 1) });
        using (var f = Open())
        {
            Assert.Equal("DecimalDegrees", f.cboShpUnits.SelectedItem);
            f.cboCalculatedUnits.SelectedItem = "Kilometers";
            f.radioAreaNew.Checked = true; f.txtArea.Text = "KM2"; f.numPrecisionArea.Value = 1;
            f.radioPerimeterNew.Checked = true; f.txtPerimeter.Text = "KM"; f.numPrecisionPerimeter.Value = 1;
            f.btnUpdateMeasurements.PerformClick();
        }
        // The figures fit a sphere of about 6371 km: each side of the 1-degree cell at the equator
        // is about 111.2 km, so 444.8 km around, and the area is R squared times 0.0174533 times
        // sin 1 degree, about 12363.7 square km.
        Assert.Equal(new object[] { "1", 12363.7, 444.8 }, Table("cell").Rows[0]);
    }

    [Fact]
    public void UpdateStaysDisabledWhileTheNewNameRepeatsAField()
    {
        AddLayer("named", 5, Metres, new DbfField("Area", 'N', 12, 2), new[] { Ring(0, 0, 10, 20) });
        using (var f = Open())
        {
            f.radioAreaNew.Checked = true;
            f.txtArea.Text = "AREA";
            // "AREA" repeats the existing "Area", so names are compared without regard to case.
            Assert.False(f.btnUpdateMeasurements.Enabled);
            f.txtArea.Text = "AREA2";
            Assert.True(f.btnUpdateMeasurements.Enabled);
            f.btnUpdateMeasurements.PerformClick();
            // The field just made counts as existing now.
            f.txtArea.Text = "area2";
            Assert.False(f.btnUpdateMeasurements.Enabled);
        }
    }

    [Fact]
    public void SecondUpdateWithOtherUnitsWritesIntoTheSameFields()
    {
        AddLayer("twice", 5, Metres, new DbfField("NAME", 'C', 10, 0), new[] { Ring(0, 0, 10, 20) });
        using (var f = Open())
        {
            f.radioAreaNew.Checked = true; f.txtArea.Text = "AREA"; f.numPrecisionArea.Value = 1;
            f.radioPerimeterNew.Checked = true; f.txtPerimeter.Text = "PERIM"; f.numPrecisionPerimeter.Value = 2;
            f.btnUpdateMeasurements.PerformClick();
            // The fields just made are existing ones now; entering their lists picks Existing.
            f.radioAreaExisting.Checked = true;
            f.radioPerimeterExisting.Checked = true;
            f.cboCalculatedUnits.SelectedItem = "Feet";
            f.btnUpdateMeasurements.PerformClick();
        }
        // With the existing fields' precisions kept, 200 square metres is about 2152.8 square feet
        // and 60 m is 196.85 ft.
        Assert.Equal(new object[] { "1", 2152.8, 196.85 }, Table("twice").Rows[0]);
    }
}
