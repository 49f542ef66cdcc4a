/*
 * Exercises the grid analysis code against small ESRI ASCII grids written into a temporary folder.
 * The folder is unique to each test instance and deleted recursively in Dispose. The tests cover
 * statistics and the report for a layer added through Host.MainForm, a fractional nodata value,
 * counting at class bounds, edges between two regions, sampling grid values into a shapefile
 * field, and pairing the cells of two grids.
 */
using System;
using System.IO;
using System.Linq;
using GridAnalysisTool;
using MapWindow.Interfaces;
using MapWinGIS;
using Xunit;

public class GridAnalysisTests : IDisposable
{
    /// <summary>
    /// xUnit builds a new instance for every test, so each test gets its own folder from a fresh
    /// GUID.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

    public GridAnalysisTests() => Directory.CreateDirectory(dir);

    public void Dispose() => Directory.Delete(dir, true);

    /// <summary>Writes an ESRI ASCII grid (nodata -9999) whose rows are given top first.</summary>
    string Asc(string name, double cellSize, params string[] rows)
    {
        // The column count comes from the first row alone, so every row must hold that many
        // single-space-separated values. The lower-left corner is fixed at (100, 200).
        string path = Path.Combine(dir, name + ".asc");
        File.WriteAllText(path, "ncols " + rows[0].Split(' ').Length + "\nnrows " + rows.Length + "\nxllcorner 100\nyllcorner 200\ncellsize " + cellSize
            + "\nNODATA_value -9999\n" + string.Join("\n", rows) + "\n");
        return path;
    }

    static Grid Open(string path)
    {
        Grid g = new Grid();
        // Asserting the open here keeps a bad grid from showing up later as a confusing value
        // mismatch.
        Assert.True(g.Open(path));
        return g;
    }

    /// <summary>The column where the second field of a line starts, tabs stopping every 8 characters.</summary>
    static int SecondColumn(string line)
    {
        // Worked example: for "label\tlower", col reaches 5 at the tab, and the tab moves it to
        // (5/8+1)*8 = 8. With two tabs after "ab", col goes 2, 8, 16. The line must contain a tab.
        int col = 0, i = 0;
        for (; line[i] != '\t'; i++)
            col++;
        for (; line[i] == '\t'; i++)
            col = (col / 8 + 1) * 8;
        return col;
    }

    [Fact]
    public void GridLayerStatisticsAndReport()
    {
        var host = new Host.MainForm();
        // A 4 by 3 grid of cell size 10 with two nodata cells, leaving ten data cells.
        Layer lay = host.Layers.Add(Asc("dem", 10, "1 2 3 4", "5 -9999 7 8", "9 10 -9999 10"));
        var a = new clsGridAnalizer();
        a.AnalizeGrd(ref lay);
        host.Close();

        // Worked extent: xmax = 100 + 4*10 = 140 and ymax = 200 + 3*10 = 230. Cell centres sit
        // half a cell (5) inside the corner.
        Assert.Equal(new[] { 100.0, 140, 200, 230 }, new[] { a.xmin, a.xmax, a.ymin, a.ymax });
        Assert.Equal(new[] { 105.0, 205, 10, 10, -9999 }, new[] { a.xllcenter, a.yllcenter, a.dx, a.dy, a.nodata });
        // The ten data cells sum to 59, giving a mean of 5.9. Five classes of width (10-1)/5 = 1.8
        // then hold 1,2 | 3,4 | 5 | 7,8 | 9,10,10.
        Assert.Equal(new[] { 1.0, 10, 5.9, 59 }, new[] { a.minValue, a.maxValue, a.meanValue, a.sum });
        // Five equal classes from 1 to 10: the first holds its lower bound, the others only their upper one.
        Assert.Equal(new double[] { 2, 2, 1, 2, 3 }, a.istVal);
        // X holds the distinct values in ascending order. Y holds, for each of them, the count of
        // data cells at or below it: 10 appears twice, so Y jumps from 8 to 10.
        Assert.Equal(new double[] { 1, 2, 3, 4, 5, 7, 8, 9, 10 }, a.ipsoX);
        Assert.Equal(new double[] { 1, 2, 3, 4, 5, 6, 7, 8, 10 }, a.ipsoY);

        string[] report = a.makeReport().Split(new[] { Environment.NewLine }, StringSplitOptions.None);
        Assert.Contains("Layer name: \tdem", report);
        Assert.Contains("# of data: \t10", report);
        Assert.Contains("# of NoData: \t2", report);
        Assert.Contains("mean: \t\t5.9", report);
        // Each class row follows this header line, one per class.
        int head = Array.FindIndex(report, l => l.StartsWith("label\t"));
        // This is the column at which the header's second field starts after tab expansion.
        int lower = SecondColumn(report[head]);
        for (int n = 0; n < 5; n++)
        {
            // Empty fields from runs of alignment tabs are dropped, so each row reduces to its
            // label followed by its values.
            string[] row = report[head + 1 + n].Split('\t').Where(f => f != "").ToArray();
            Assert.Equal(a.istLabel[n], row[0]);
            Assert.Equal(new[] { a.istVal[n].ToString(), (a.istVal[n] * 100).ToString(), (a.istVal[n] * 10).ToString() }, row.Skip(3).Take(3));
            // Every label, the longest too, ends before the column of the lower bounds.
            Assert.Equal(lower, SecondColumn(report[head + 1 + n]));
        }
    }

    [Fact]
    public void FractionalNoDataCellsAreLeftOut()
    {
        string path = Path.Combine(dir, "frac.asc");
        // The nodata value -3.3 is fractional. The four data cells 1, 2, 4 and 6 sum to 13, giving
        // a mean of 3.25.
        File.WriteAllText(path, "ncols 3\nnrows 2\nxllcorner 0\nyllcorner 0\ncellsize 1\nNODATA_value -3.3\n1 2 -3.3\n4 -3.3 6\n");
        var host = new Host.MainForm();
        Layer lay = host.Layers.Add(path);
        var a = new clsGridAnalizer();
        a.AnalizeGrd(ref lay);
        host.Close();

        Assert.Equal(new[] { 1.0, 6, 3.25, 13 }, new[] { a.minValue, a.maxValue, a.meanValue, a.sum });
        Assert.Contains("# of NoData: \t2", a.makeReport().Split(new[] { Environment.NewLine }, StringSplitOptions.None));
    }

    [Fact]
    public void CountByClassAtClassBoundaries()
    {
        // -1 and 31 fall outside every class and are not counted; 40 fills the one-value class
        // [40, 40].
        double[] values = { 31, 10, 0, 20, 10.5, 30, -1, 40 };
        double[] min = { 0, 10, 20, 40 }, max = { 10, 20, 30, 40 }, freq = new double[4];
        Assert.True(new Statistics().CountByClass(ref values, ref min, ref max, ref freq));
        // [0, 10] holds 0 and 10; (10, 20] 10.5 and 20; (20, 30] 30; a one-value class its value.
        Assert.Equal(new double[] { 2, 2, 1, 1 }, freq);
    }

    [Fact]
    public void EvaluateEdgeOfTwoRegions()
    {
        // Columns 0 to 2 are region 1 and columns 3 and 4 are region 2. Each score equals its
        // column plus one, except one nodata cell at the top of column 3.
        string reg = Asc("reg", 1, "1 1 1 2 2", "1 1 1 2 2", "1 1 1 2 2", "1 1 1 2 2", "1 1 1 2 2");
        string scr = Asc("scr", 1, "1 2 3 -9999 5", "1 2 3 4 5", "1 2 3 4 5", "1 2 3 4 5", "1 2 3 4 5");
        string cun = Path.Combine(dir, "cun.asc"), edg = Path.Combine(dir, "edg.asc"), res = Path.Combine(dir, "res.asc");
        new EvaluateEdge().run(reg, scr, cun, edg, res, 1);

        Grid c = Open(cun), e = Open(edg), r = Open(res);
        const double nd = -9999;
        for (int row = 0; row < 5; row++)
            for (int col = 0; col < 5; col++)
            {
                bool inner = row > 0 && row < 4 && col > 0 && col < 4;
                // Inner cells next to the other region are edges (1); the outer ring is nodata.
                Assert.Equal(!inner ? nd : col == 1 ? 0 : 1, c.get_Value(col, row));
                Assert.Equal(!inner || col == 1 ? nd : col == 2 ? 1 : 2, e.get_Value(col, row));
            }
        // Region 1's edge sums the scores of region 2 around it (4 each, one nodata skipped), and the reverse.
        Assert.Equal(new double[] { 8, 12, 12 }, new[] { 1, 2, 3 }.Select(row => r.get_Value(2, row)));
        Assert.Equal(new double[] { 9, 9, 9 }, new[] { 1, 2, 3 }.Select(row => r.get_Value(3, row)));
        // Column 1 is not an edge, so its result is nodata.
        Assert.Equal(nd, r.get_Value(1, 2));
    }

    [Fact]
    public void GridValuesWrittenToAFieldOfThePoints()
    {
        // The shapefile is copied because adding a field rewrites its files.
        foreach (string ext in new[] { ".shp", ".shx", ".dbf" })
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "samples" + ext), Path.Combine(dir, "samples" + ext));
        string shp = Path.Combine(dir, "samples.shp");
        // Points (10.5, 20.25) and (11, 21) fall in the bottom row's second cell and the top row's third.
        File.WriteAllText(Path.Combine(dir, "g.asc"), "ncols 3\nnrows 3\nxllcorner 9.9\nyllcorner 19.9\ncellsize 0.5\n1 2 3\n4 5 6\n7 8 9\n");
        var sf = new Shapefile();
        Assert.True(sf.Open(shp));
        int fields = sf.NumFields;
        // The grid spans x 9.9 to 11.4 and y 19.9 to 21.4. For (10.5, 20.25), the column is
        // floor(0.6/0.5) = 1 and the row from the top is floor((21.4-20.25)/0.5) = 2. For (11,
        // 21), the column is 2 and the row is 0.
        new Statistics().pixelByPoint(sf, Open(Path.Combine(dir, "g.asc")), "GRIDVAL");
        // A second run with the same field name writes into the field the first one added.
        File.WriteAllText(Path.Combine(dir, "g.asc"), "ncols 3\nnrows 3\nxllcorner 9.9\nyllcorner 19.9\ncellsize 0.5\n1 2 30.5\n4 5 6\n7 80 9\n");
        // Only the two sampled cells change, to 80 and 30.5, so the field must hold the second
        // run's values.
        new Statistics().pixelByPoint(sf, Open(Path.Combine(dir, "g.asc")), "GRIDVAL");

        // The shapefile is reopened to read what was written to disk, not the state held in the
        // open object.
        sf = new Shapefile();
        Assert.True(sf.Open(shp));
        Assert.Equal(fields + 1, sf.NumFields);
        Assert.Equal("GRIDVAL", sf.get_Field(fields).Name);
        Assert.Equal(FieldType.DOUBLE_FIELD, sf.get_Field(fields).Type);
        // The rows come in shape order, so the first point gets 80 and the second gets 30.5.
        Assert.Equal(new object[] { 80.0, 30.5 }, DbfTable.Read(Path.Combine(dir, "samples.dbf")).Rows.Select(r => r[fields]));
        Assert.Equal(2, sf.NumShapes);
    }

    [Fact]
    public void ScatterPairsCellsOfGridsWithTheSameHeader()
    {
        // g3 has a cell size of 20 where the others have 10, so its header does not match g1's.
        Grid g1 = Open(Asc("a", 10, "1 2", "-9999 4")), g2 = Open(Asc("b", 10, "5 -9999", "7 8")), g3 = Open(Asc("c", 20, "1 2", "3 4"));
        double[] x = null, y = null;
        new clsGridAnalizer().scatterSerie(g1, g2, ref x, ref y);
        // Cells where either grid is nodata are dropped, which leaves the pairs (1, 5) and (4, 8).
        Assert.Equal(new double[] { 1, 4 }, x);
        Assert.Equal(new double[] { 5, 8 }, y);

        x = y = new double[0];
        // With mismatched headers, no pairs are produced.
        new clsGridAnalizer().scatterSerie(g1, g3, ref x, ref y);
        Assert.Empty(x);
        Assert.Empty(y);
    }
}
