/*
 * Tests that export shapefile attributes to DBF and XLS through the converter's export form, then
 * read the results back with the import classes. The export form is opened from a host window's
 * menu item, and the tests reach into its private fields and methods by reflection. WithForm owns
 * the form's lifetime. Export sets the output path and calls StartExport directly. ExportButton
 * instead clicks the real button and answers its modal dialogs from a timer. Each test instance
 * works in its own temp folder of sample files, and Dispose deletes it with everything exported
 * into it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SpatialConverter;
using SpatialConverter.Classes;
using SpatialConverter.Forms;
using Xunit;

public class SpatialConverterTests : IDisposable
{
    // Copies of data/samples.shp (points; fields MWShapeID, ID, Name, Count, Depth) and data/polygons.shp
    // (a square, and two triangles as one shape; fields MWShapeID, Name, GROUP) in a folder of their own.
    readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

    /// <summary>
    /// xUnit makes a new instance for each test, so every test starts from fresh copies of every
    /// file in the data folder beside the test binaries.
    /// </summary>
    public SpatialConverterTests()
    {
        Directory.CreateDirectory(dir);
        foreach (string f in Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)));
    }

    /// <summary>
    /// Recursive delete, so exported files and subfolders made by a test go too.
    /// </summary>
    public void Dispose() => Directory.Delete(dir, true);

    /// <summary>
    /// Looks the field up on ReadShapeFileTemplate itself, not on the runtime type; a misspelt name
    /// makes GetField return null and GetValue throw.
    /// </summary>
    static object Member(object form, string name) =>
        typeof(ReadShapeFileTemplate).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);

    /// <summary>Opens the export form with the host's menu item, fills in the input shapefile and hands
    /// the form to Run.</summary>
    void WithForm(string menuItem, string input, Action<ReadShapeFileTemplate> run)
    {
        // The plugin must be started on the host before ItemClicked can route the menu item to it.
        var host = new Host.MainForm();
        host.StartPlugin(new SpatialConverterPlugin());
        host.ItemClicked(menuItem);
        // Single throws if the click opened no form, or if a form from an earlier test is still
        // open.
        var form = Application.OpenForms.OfType<ReadShapeFileTemplate>().Single();
        try
        {
            ((TextBox)Member(form, "InputTextbox")).Text = Path.Combine(dir, input);
            run(form);
        }
        finally
        {
            // Closing in finally keeps a failed assertion from leaving a form open, which would
            // break Single in the next test.
            form.Close();
            host.Close();
        }
    }

    /// <summary>Runs the export form as its Export button does, with the result file that the file
    /// dialog would give.</summary>
    void Export(string menuItem, string input, string output) => WithForm(menuItem, input, form =>
    {
        // Sets ExportLocation, the path the save dialog would otherwise supply, so StartExport
        // runs without any dialog.
        typeof(ReadShapeFileTemplate).GetField("ExportLocation", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, Path.Combine(dir, output));
        form.GetType().GetMethod("StartExport", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
        // The progress form is expected to be hidden again when StartExport returns, that is, the
        // export has finished by then.
        Assert.False(((Form)Member(form, "FrmProgress")).Visible);
    });

    /// <summary>
    /// Convert.ToString turns DBNull into "" and formats numbers in the current culture, so
    /// expected values like "10.5" rely on '.' as decimal separator.
    /// </summary>
    static string[][] Rows(DataTable t) =>
        t.Rows.Cast<DataRow>().Select(r => r.ItemArray.Select(v => Convert.ToString(v)).ToArray()).ToArray();

    [Fact]
    public void PointShapefileExportedToDbfReadsBackWithCoordinatesAndAttributes()
    {
        Export("mnuExportDBF", "samples.shp", "points.dbf");
        // The expected arrays put the field names in the table's first row, with x and y leading
        // and MWShapeID left out.
        Assert.Equal(new[] {
            new[] { "x", "y", "ID", "Name", "Count", "Depth" },
            new[] { "10.5", "20.25", "1", "north well", "3", "12.5" },
            new[] { "11", "21", "2", "south well", "7", "4.125" } },
            Rows(ClsImportDBF.GetDBFData(Path.Combine(dir, "points.dbf"))));
    }

    [Fact]
    public void PolygonExportedToDbfGivesOneRowPerVertexWithIdAndPartId()
    {
        Export("mnuExportDBF", "polygons.shp", "rings.dbf");
        string[][] rows = Rows(ClsImportDBF.GetDBFData(Path.Combine(dir, "rings.dbf")));
        // GROUP is renamed, and the attributes stand on each shape's first vertex only.
        Assert.Equal(new[] { "x", "y", "Id", "PartId", "Name", "GROUP1" }, rows[0]);
        // One name row, five vertices for the closed square (four corners plus the first again),
        // and four for each closed triangle.
        Assert.Equal(1 + 5 + 8, rows.Length);
        // The apostrophe in "it's" must survive the export and the read-back.
        Assert.Equal(new[] { "0", "0", "0", "0", "it's", "a" }, rows[1]);
        Assert.Equal(new[] { "0", "10", "0", "0", "", "" }, rows[2]);
        // Rows 6 to 9 are the first triangle (PartId 0) and rows 10 to 13 the second (PartId 1),
        // both under shape Id 1.
        Assert.Equal(new[] { "20", "0", "1", "0", "two", "b" }, rows[6]);
        Assert.Equal(new[] { "25", "0", "1", "0", "", "" }, rows[8]);
        Assert.Equal(new[] { "30", "0", "1", "1", "", "" }, rows[10]);
        // Row 13 closes the second triangle, so it repeats row 10.
        Assert.Equal(new[] { "30", "0", "1", "1", "", "" }, rows[13]);
    }

    [Fact]
    public void XlsExportReadsBackWithGetWorkbooksAndGetWorkbookData()
    {
        Export("mnuExportXLS", "samples.shp", "points.xls");
        string xls = Path.Combine(dir, "points.xls");
        // The sheet list for the exported workbook holds a single entry named after the file.
        Assert.Equal(new object[] { "points.xls" }, ClsImportXLS.GetWorkbooks(xls).ToArray());
        Assert.Equal(new[] {
            new[] { "x", "y", "ID", "Name", "Count", "Depth" },
            new[] { "10.5", "20.25", "1", "north well", "3", "12.5" },
            new[] { "11", "21", "2", "south well", "7", "4.125" } },
            Rows(ClsImportXLS.GetWorkbookData(xls, "points.xls")));
    }

    [Fact]
    public void XlsExportKeepsAFieldNamedLikeAnSqlKeyword()
    {
        // Adds a field named Date to the copied samples.shp, with a value in the first row only,
        // before exporting it.
        var sf = new MapWinGIS.ShapefileClass();
        sf.Open(Path.Combine(dir, "samples.shp"));
        sf.StartEditingTable();
        int field = sf.NumFields;
        sf.EditInsertField(new MapWinGIS.Field { Name = "Date" }, ref field);
        sf.EditCellValue(field, 0, "2024-05-01");
        sf.StopEditingTable();
        sf.Close();

        Export("mnuExportXLS", "samples.shp", "dated.xls");
        string[][] rows = Rows(ClsImportXLS.GetWorkbookData(Path.Combine(dir, "dated.xls"), "dated.xls"));
        // The last column must hold the header, the first row's value and an empty cell for the
        // second row.
        Assert.Equal(new[] { "Date", "2024-05-01", "" }, rows.Select(r => r.Last()).ToArray());
    }

    [Fact]
    public void ImportsRejectMissingFilesUnsafeNamesAndUnknownSheets()
    {
        Assert.Throws<FileNotFoundException>(() => ClsImportDBF.GetDBFData(Path.Combine(dir, "missing.dbf")));
        Directory.CreateDirectory(Path.Combine(dir, "a b"));
        File.Copy(Path.Combine(dir, "samples.dbf"), Path.Combine(dir, "a b", "samples.dbf"));
        // A folder name with a space, and below a file name with brackets, are both expected to be
        // rejected with FileLoadException.
        Assert.Throws<FileLoadException>(() => ClsImportDBF.GetDBFData(Path.Combine(dir, "a b", "samples.dbf")));
        File.Copy(Path.Combine(dir, "samples.dbf"), Path.Combine(dir, "s[1].dbf"));
        Assert.Throws<FileLoadException>(() => ClsImportDBF.GetDBFData(Path.Combine(dir, "s[1].dbf")));

        Assert.Throws<FileNotFoundException>(() => ClsImportXLS.GetWorkbooks(Path.Combine(dir, "missing.xls")));
        Export("mnuExportXLS", "samples.shp", "points.xls");
        // Assert.Throws matches the exact type, so GetWorkbookData must throw a plain Exception
        // whose message names the OleDbException.
        var e = Assert.Throws<Exception>(() => ClsImportXLS.GetWorkbookData(Path.Combine(dir, "points.xls"), "Sheet9"));
        Assert.StartsWith("OleDbException: ", e.Message);
    }

    /// <summary>Clicks the form's Export button and answers its save dialog with Typed, a file name
    /// typed into the dialog's name box, and OK to the dialog's question whether to overwrite.</summary>
    static void ExportButton(Form form, string typed)
    {
        // A dialog is answered only on the first tick that sees it, because HashSet.Add returns
        // false for repeats.
        var seen = new HashSet<Form>();
        // The WinForms timer ticks on the UI thread, inside the message loop that runs while
        // ExportButton_Click shows a modal dialog.
        var t = new Timer { Interval = 50 };
        t.Tick += (o, e) =>
        {
            foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Modal && seen.Add(f)).ToList())
            {
                var all = All(dialog).ToList();
                // A dialog with a visible drop-down combo box is treated as the save dialog and
                // gets the typed name; any other modal dialog gets OK.
                ComboBox name = all.OfType<ComboBox>().FirstOrDefault(c => c.Visible && c.DropDownStyle == ComboBoxStyle.DropDown);
                if (name != null) name.Text = typed;
                Button answer = all.OfType<Button>().First(b => b.Text == (name != null ? "Save" : "OK"));
                // BeginInvoke posts the click, so the tick handler returns before the dialog
                // closes.
                dialog.BeginInvoke((Action)answer.PerformClick);
            }
        };
        t.Start();
        try
        {
            typeof(ReadShapeFileTemplate).GetMethod("ExportButton_Click", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(form, new object[] { null, EventArgs.Empty });
        }
        finally
        {
            // Stopped in finally so a throwing handler leaves no timer ticking into later tests.
            t.Stop();
        }
    }

    /// <summary>
    /// Depth-first walk of the control tree, each control listed before its children.
    /// </summary>
    static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(All(k)));

    [Fact]
    public void ExportingAgainToTheSameDbfReplacesItsRows()
    {
        WithForm("mnuExportDBF", "samples.shp", form =>
        {
            // The name is typed without an extension; the check below reads pts.dbf.
            ExportButton(form, Path.Combine(dir, "pts"));
            ExportButton(form, Path.Combine(dir, "pts"));
        });
        // The second export answers OK to overwrite, and three rows (names plus two points) show
        // the file was replaced rather than appended to.
        Assert.Equal(3, Rows(ClsImportDBF.GetDBFData(Path.Combine(dir, "pts.dbf"))).Length);
    }
}
