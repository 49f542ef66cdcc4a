/*
 * Tests clsShapefileTemplate, which turns a shapefile's attribute fields into dialog fields. The
 * template can be saved to an XML template file and loaded back, a ".template" file beside the
 * shapefile is preferred when asked for, and fields can be reordered. Each test works on its own
 * copy of data/samples in a fresh temporary folder removed on Dispose, since some tests write the
 * template next to the shapefile.
 */
using System;
using System.IO;
using System.Linq;
using mwSampling;
using Xunit;

public class MwSamplingTests : IDisposable
{
    // A copy of data/samples.shp (fields MWShapeID, ID, Name C, Count N 0, Depth N 3) in a folder of its own.
    readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    readonly string shp;

    public MwSamplingTests()
    {
        Directory.CreateDirectory(dir);
        // The .shx index and .dbf attribute table go with the .shp, so all three are copied.
        foreach (var ext in new[] { ".shp", ".shx", ".dbf" })
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "samples" + ext), Path.Combine(dir, "samples" + ext));
        shp = Path.Combine(dir, "samples.shp");
    }

    public void Dispose() => Directory.Delete(dir, true);

    /// <summary>
    /// Reduces each field to name|type|label so whole templates can be compared as string arrays.
    /// </summary>
    static string[] Describe(clsShapefileTemplate t) =>
        t.Fields.Select(f => f.ShapefileFieldName + "|" + f.ShapefileFieldType + "|" + f.Label).ToArray();

    [Fact]
    public void FieldsOfTheShapefileBecomeTemplateFieldsWithoutIdColumns()
    {
        var t = new clsShapefileTemplate();
        Assert.True(t.LoadFromShapefile(shp));
        // MWShapeID and ID do not appear. Each label is the field name followed by spaces, so the
        // type hints all start at the same column.
        Assert.Equal(new[] {
            "Name|String|Name                     (Text; Ex: On, Off, N/A)",
            "Count|Integer|Count                    (Integer; Ex: 1, 2, 3)",
            "Depth|Double|Depth                    (Decimal; Ex: 1.2, 2.0, 39.81)" }, Describe(t));
        Assert.True(t.HasBeenLoaded);
        Assert.Equal("Set Sample Point", t.DialogCaption);
        Assert.False(t.Fields[0].IsRequired);
        // A missing shapefile returns false rather than throwing.
        Assert.False(t.LoadFromShapefile(Path.Combine(dir, "missing.shp")));
    }

    [Fact]
    public void SavedTemplateLoadsBackWithOptionsFieldsAndPickLists()
    {
        var t = new clsShapefileTemplate();
        t.LoadFromShapefile(shp);
        t.DialogCaption = "Add well"; t.DialogHelpTitle = "Help"; t.DialogHelpText = "Fill in the well"; t.DialogWidth = 420;
        var name = t.Fields[0];
        name.IsReadOnly = true; name.DefaultVal = "n"; name.MinVal = "1"; name.MaxVal = "9";
        name.FixedValues.AddRange(new[] { "N", "S" }); name.FixedText.AddRange(new[] { "North", "South" });
        // Count is hidden here, and after the round trip only Name and Depth come back.
        t.Fields[1].ShowField = false;
        var path = Path.Combine(dir, "saved.template");
        Assert.True(t.SaveToTemplate(path));

        var back = new clsShapefileTemplate();
        Assert.True(back.LoadFromTemplate(path));
        Assert.Equal(new object[] { "Add well", "Help", "Fill in the well", 420 },
            new object[] { back.DialogCaption, back.DialogHelpTitle, back.DialogHelpText, back.DialogWidth });
        // Describe(t) is indexed 0 and 2 because the hidden field at index 1 is absent from the
        // loaded template.
        Assert.Equal(new[] { Describe(t)[0], Describe(t)[2] }, Describe(back));
        var f = back.Fields[0];
        Assert.Equal(new object[] { false, true, "n", "1", "9" }, new object[] { f.IsRequired, f.IsReadOnly, f.DefaultVal, f.MinVal, f.MaxVal });
        Assert.Equal(new[] { "N", "S" }, f.FixedValues);
        Assert.Equal(new[] { "North", "South" }, f.FixedText);
        Assert.False(back.LoadFromTemplate(Path.Combine(dir, "missing.template")));
    }

    [Fact]
    public void ShapefileTemplateIsUsedWhenPresentAndFieldsWhenItIsMalformed()
    {
        var t = new clsShapefileTemplate();
        t.LoadFromShapefile(shp);
        t.Fields[0].Label = "Well name";
        // The template is saved as the shapefile's path plus ".template", which
        // LoadFromShapefile(shp, true) looks for.
        t.SaveToTemplate(shp + ".template");

        var used = new clsShapefileTemplate();
        Assert.True(used.LoadFromShapefile(shp, true));
        Assert.Equal("Well name", used.Fields[0].Label);

        // A template with dialog options but no fields makes loading fall back to the shapefile's
        // own fields and the default caption.
        File.WriteAllText(shp + ".template", "<shape_template_options><Dialog_Options/></shape_template_options>");
        var fallback = new clsShapefileTemplate();
        Assert.True(fallback.LoadFromShapefile(shp, true));
        Assert.Equal(3, fallback.Fields.Count);
        Assert.StartsWith("Name ", fallback.Fields[0].Label);
        Assert.Equal("Set Sample Point", fallback.DialogCaption);
    }

    [Fact]
    public void MoveFieldUpAndDownReorderFieldsKeepingTheirPickLists()
    {
        var t = new clsShapefileTemplate();
        t.LoadFromShapefile(shp);
        // The pick list goes on Depth so the move can show that it travels with its field.
        t.Fields[2].FixedValues.Add("1"); t.Fields[2].FixedText.Add("one");
        // Swaps Depth with the field above it, leaving Depth at index 1.
        t.MoveFieldUp(2);
        Assert.Equal(new[] { "Name", "Depth", "Count" }, t.Fields.Select(f => f.ShapefileFieldName));
        Assert.Equal(new[] { "one" }, t.Fields[1].FixedText);
        // Swaps index 0 with index 1, moving Depth to the top.
        t.MoveFieldDown(0);
        Assert.Equal(new[] { "Depth", "Name", "Count" }, t.Fields.Select(f => f.ShapefileFieldName));
    }
}
