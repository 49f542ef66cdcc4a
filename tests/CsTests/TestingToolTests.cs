/*
 * Tests the testing tool's SQLite-backed script list, its settings store, and its select-tests
 * form running C# and VB scripts. Each instance gets a folder whose scripts subfolder holds a
 * passing and a throwing script, and Dispose removes the folder. OpenDatabase calls CheckResources
 * on a results folder and opens the database file there with the scripts folder as working folder.
 * OpenForm points a shown SelectTestsForm at the same results and scripts folders, and the form
 * tests then drive its refresh and run buttons.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using TestingTool.Classes;
using TestingTool.Forms;
using Xunit;

public class TestingToolTests : IDisposable
{
    /// <summary>
    /// A GUID in the name keeps concurrent or leftover test folders apart.
    /// </summary>
    private readonly string folder = Path.Combine(Path.GetTempPath(), "TestingToolTests-" + Guid.NewGuid().ToString("N"));
    private readonly string scripts;

    public TestingToolTests()
    {
        scripts = Path.Combine(folder, "scripts");
        Directory.CreateDirectory(scripts);
        // Each script declares class T with a static Go; Fail.cs throws "boom", which the run test
        // expects in the message column.
        File.WriteAllText(Path.Combine(scripts, "Pass.cs"), "public class T { public static void Go() { } }");
        File.WriteAllText(Path.Combine(scripts, "Fail.cs"),
            "public class T { public static void Go() { throw new System.Exception(\"boom\"); } }");
    }

    public void Dispose()
    {
        Directory.Delete(folder, true);
    }

    private SqLite OpenDatabase()
    {
        string results = Path.Combine(folder, "results");
        Directory.CreateDirectory(results);
        // Called before the SqLite is made, on the results folder and the database file name it
        // then opens.
        TestingTool.Classes.Resources.CheckResources(results, "TestingTool.db3");
        return new SqLite(Path.Combine(results, "TestingTool.db3")) { WorkingFolder = scripts };
    }

    [Fact]
    public void RefreshListsNewScriptsOnceAndDropsDeletedOnes()
    {
        SqLite sqLite = OpenDatabase();
        var list = new ListView();
        // The result joins an "added" part and a "removed" part with '|'; the second refresh of
        // the same list finds nothing new.
        Assert.Equal("2 new scripts added.|No scripts removed", sqLite.RefreshScriptFiles(list));
        Assert.Equal("No scripts added|No scripts removed", sqLite.RefreshScriptFiles(list));
        Assert.Equal(2, list.Items.Count);
        // The tool started again lists the scripts anew, and the table keeps one row each.
        Assert.Equal("2 new scripts added.|No scripts removed", OpenDatabase().RefreshScriptFiles(new ListView()));
        // SQLite's count comes back as a long, hence 2L.
        Assert.Equal(2L, sqLite.GetDataTable("select count(*) from Files").Rows[0][0]);

        File.Delete(Path.Combine(scripts, "Fail.cs"));
        // After Fail.cs is deleted, the refresh reports one removal and the list keeps only
        // Pass.cs in its name column.
        Assert.Equal("No scripts added|1 scripts removed.", sqLite.RefreshScriptFiles(list));
        Assert.Equal("Pass.cs", list.Items.Cast<ListViewItem>().Single().SubItems[1].Text);
    }

    [Fact]
    public void SettingsAreWrittenThenUpdatedAndReadBack()
    {
        SqLite sqLite = OpenDatabase();
        // The second argument is returned when the key has no stored value.
        Assert.Equal("none", sqLite.ReadSetting("WorkingFolder", "none"));
        sqLite.WriteSetting("WorkingFolder", "/a");
        // A second write to the same key must replace the value, so the read gives "/b".
        sqLite.WriteSetting("WorkingFolder", "/b");
        Assert.Equal("/b", sqLite.ReadSetting("WorkingFolder", "none"));
    }

    [Fact]
    public void RunRecordsPassAndFailInRowsAndResultsFile()
    {
        string results = Path.Combine(folder, "results");
        using (SelectTestsForm form = OpenForm())
        {
            // Refresh fills the list, every item is checked, then Run executes the checked
            // scripts.
            Find<Button>(form, "btnRefresh").PerformClick();
            var list = Find<ListView>(form, "lvScripts");
            foreach (ListViewItem item in list.Items) item.Checked = true;
            Find<Button>(form, "btnRun").PerformClick();

            // Sub-item 1 is the script name, 2 the result and 3 the message.
            var rows = list.Items.Cast<ListViewItem>().ToDictionary(i => i.SubItems[1].Text);
            Assert.StartsWith("Passed", rows["Pass.cs"].SubItems[2].Text);
            Assert.StartsWith("Failed", rows["Fail.cs"].SubItems[2].Text);
            Assert.Equal("boom", rows["Fail.cs"].SubItems[3].Text);
        }
        // Exactly one testresults-*.xml is expected, with one test element per script carrying
        // script and result attributes.
        string resultsFile = Directory.GetFiles(results, "testresults-*.xml").Single();
        var tests = XDocument.Load(resultsFile).Root.Elements("test").ToDictionary(t => (string) t.Attribute("script"));
        Assert.Equal("Passed", (string) tests["Pass.cs"].Attribute("result"));
        Assert.Equal("Failed", (string) tests["Fail.cs"].Attribute("result"));
        // The run also leaves the stylesheet and logo beside the results file.
        Assert.True(File.Exists(Path.Combine(results, "testresults.xsl")));
        Assert.True(File.Exists(Path.Combine(results, "mwLogo.png")));
    }

    private static T Find<T>(Form form, string name) where T : Control
    {
        // Searches all nested controls; a missing name makes [0] throw IndexOutOfRangeException.
        return (T) form.Controls.Find(name, true)[0];
    }

    private SelectTestsForm OpenForm()
    {
        var form = new SelectTestsForm(Path.Combine(folder, "results"));
        // Shown so its controls are created before the tests set text and click buttons.
        form.Show();
        Find<TextBox>(form, "txtWorkingFolder").Text = scripts;
        return form;
    }

    [Fact]
    public void RefreshAfterAColumnSortListsTheNewScript()
    {
        using (SelectTestsForm form = OpenForm())
        {
            var list = Find<ListView>(form, "lvScripts");
            Find<Button>(form, "btnRefresh").PerformClick();
            // OnColumnClick is protected, so reflection raises a click on the name column's header
            // to sort the list.
            typeof(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(list, new object[] { new ColumnClickEventArgs(1) });
            File.WriteAllText(Path.Combine(scripts, "Added.cs"), "public class T { public static void Go() { } }");
            Find<Button>(form, "btnRefresh").PerformClick();

            // The status label joins the two parts with a space instead of the '|' in the SqLite
            // result.
            Assert.Equal("1 new scripts added. No scripts removed", Find<Label>(form, "lblStatus").Text);
            // The new script lands in name order, not at the end of the list.
            Assert.Equal(new[] { "Added.cs", "Fail.cs", "Pass.cs" }, list.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text));
        }
    }

    [Fact]
    public void ScriptsStartingWithAnUnderscoreAreNotCounted()
    {
        // The underscore-prefixed script is expected to be neither counted nor listed, so the
        // count stays at 2 over both refreshes.
        File.WriteAllText(Path.Combine(scripts, "_Skipped.cs"), "public class T { public static void Go() { } }");
        using (SelectTestsForm form = OpenForm())
        {
            Find<Button>(form, "btnRefresh").PerformClick();
            Assert.Equal("2 new scripts added. No scripts removed", Find<Label>(form, "lblStatus").Text);
            Find<Button>(form, "btnRefresh").PerformClick();
            Assert.Equal("No scripts added No scripts removed", Find<Label>(form, "lblStatus").Text);
            Assert.Equal(2, Find<ListView>(form, "lvScripts").Items.Count);
        }
    }

    [Fact]
    public void VbScriptsAreRunAndTheirCompileErrorsRecordedWithoutWarnings()
    {
        File.Delete(Path.Combine(scripts, "Fail.cs"));
        // Broken.vb has an unused local, a warning, and a call to an undefined Missing, an error.
        File.WriteAllText(Path.Combine(scripts, "Pass.vb"),
            "Public Class T\n    Public Shared Sub Go()\n    End Sub\nEnd Class\n");
        File.WriteAllText(Path.Combine(scripts, "Broken.vb"),
            "Public Class T\n    Public Shared Sub Go()\n        Dim unused As Integer\n        Missing()\n    End Sub\nEnd Class\n");
        using (SelectTestsForm form = OpenForm())
        {
            Find<Button>(form, "btnRefresh").PerformClick();
            var rows = Find<ListView>(form, "lvScripts").Items.Cast<ListViewItem>().ToDictionary(i => i.SubItems[1].Text);
            rows["Pass.vb"].Checked = rows["Broken.vb"].Checked = true;
            Find<Button>(form, "btnRun").PerformClick();

            // The message column is passed as the assertion text, so a failing Pass.vb shows why.
            Assert.True(rows["Pass.vb"].SubItems[2].Text.StartsWith("Passed"), rows["Pass.vb"].SubItems[3].Text);
            string message = rows["Broken.vb"].SubItems[3].Text;
            Assert.Contains(": error BC30451: ", message);
            // The recorded message must hold the BC30451 error but not the BC42024 warning for the
            // unused local.
            Assert.DoesNotContain("BC42024", message);
        }
    }
}
