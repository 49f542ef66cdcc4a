/*
 * Builds a Grid Analysis menu with four items and runs the chosen job from ItemClicked. Each job
 * gathers its inputs through chained prompts, where a cancel stops the chain before later prompts
 * appear. The inputs then go to the analysis classes: grids and shapefiles come from the host's
 * layers, and the edge evaluation takes ASCII grid files. Text results go to
 * clsUtils.saveText2File, and the edge outputs the user named are added to the map. AskLayer and
 * Ask are the shared pickers, and Ask builds a small modal dialog each time.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using MapWindow.Interfaces;
using MapWinGIS;

namespace GridAnalysisTool
{
    /// <summary>
    /// The part's start in the host: a Grid Analysis menu whose items run each job on the host's layers.
    /// </summary>
    public class GridAnalysisPlugin : IPlugin
    {
        private IMapWin m_MapWin;
        /// <summary>
        /// The array holds the parent item as well as the four jobs, so Terminate removes all five,
        /// and a click on the parent is marked Handled but matches no branch.
        /// </summary>
        private static readonly string[] menus = { "mnuGridStatistics", "mnuEvaluateEdge", "mnuGridToPoints", "mnuScatterGrids", "mnuGridAnalysis" };

        public string Author { get { return ""; } }
        public string BuildDate { get { return ""; } }
        public string Description { get { return "Grid statistics, edge evaluation, grid values at points and scatter of two grids"; } }
        public string Name { get { return "Grid Analysis Tool"; } }
        public string SerialNumber { get { return ""; } }
        public string Version { get { return "1.0"; } }

        public void Initialize(IMapWin MapWin, int ParentHandle)
        {
            m_MapWin = MapWin;
            m_MapWin.Menus.AddMenu("mnuGridAnalysis", "", null, "Grid Analysis");
            m_MapWin.Menus.AddMenu("mnuGridStatistics", "mnuGridAnalysis", null, "Grid statistics");
            m_MapWin.Menus.AddMenu("mnuEvaluateEdge", "mnuGridAnalysis", null, "Evaluate edge");
            m_MapWin.Menus.AddMenu("mnuGridToPoints", "mnuGridAnalysis", null, "Grid values to points");
            m_MapWin.Menus.AddMenu("mnuScatterGrids", "mnuGridAnalysis", null, "Scatter two grids");
        }

        public void Terminate()
        {
            foreach (string m in menus)
                m_MapWin.Menus.Remove(m);
        }

        public void ItemClicked(string ItemName, ref bool Handled)
        {
            if (Array.IndexOf(menus, ItemName) < 0)
                return;
            Handled = true;
            clsUtils u = new clsUtils();
            if (ItemName == "mnuGridStatistics")
            {
                // Layers is indexed by handle, and CurrentLayer is a handle; a null here is
                // rejected with the message below.
                Layer lay = m_MapWin.Layers[m_MapWin.Layers.CurrentLayer];
                if (lay == null || lay.LayerType != eLayerType.Grid)
                {
                    MessageBox.Show("Select a grid layer first.", Name);
                    return;
                }
                clsGridAnalizer a = new clsGridAnalizer();
                a.AnalizeGrd(ref lay);
                u.saveText2File(a.makeReport());
            }
            else if (ItemName == "mnuEvaluateEdge")
            {
                string reg = AskFile(new OpenFileDialog(), "Region grid");
                // The score dialog opens only after a region file was picked, so an empty scr
                // means that either dialog was cancelled.
                string scr = reg == "" ? "" : AskFile(new OpenFileDialog(), "Score grid");
                if (scr == "")
                    return;
                // A cancelled output dialog leaves its name empty, and that grid is not saved.
                string[] outs = { AskFile(new SaveFileDialog(), "Cunningham grid"), AskFile(new SaveFileDialog(), "Edge grid"), AskFile(new SaveFileDialog(), "Result grid") };
                int half;
                // Ask gives null on cancel, and TryParse fails on null or non-numeric text, so
                // both end the job; the default value is 1.
                if (!int.TryParse(Ask("Half size of the window", new string[0], "1"), out half))
                    return;
                new EvaluateEdge().run(reg, scr, outs[0], outs[1], outs[2], half);
                // Only the outputs the user named are added as layers, and only after the run.
                foreach (string f in outs)
                    if (f != "")
                        m_MapWin.Layers.Add(f);
            }
            else if (ItemName == "mnuGridToPoints")
            {
                Layer pts = AskLayer("Point layer", eLayerType.PointShapefile);
                Layer grd = pts == null ? null : AskLayer("Grid layer", eLayerType.Grid);
                // fld is null when either layer prompt gave nothing or the field dialog was
                // cancelled, and it is empty when the user cleared the name; both cases stop here.
                string fld = grd == null ? null : Ask("Field name", new string[0], "GRIDVALUE");
                if (string.IsNullOrEmpty(fld))
                    return;
                new Statistics().pixelByPoint((Shapefile)pts.GetObject(), grd.GetGridObject, fld);
            }
            else if (ItemName == "mnuScatterGrids")
            {
                Layer g1 = AskLayer("First grid", eLayerType.Grid);
                Layer g2 = g1 == null ? null : AskLayer("Second grid", eLayerType.Grid);
                if (g2 == null)
                    return;
                // Both arrays start empty and are filled through ref, so an empty x after the call
                // is reported below instead of saving an empty file.
                double[] x = new double[0], y = new double[0];
                new clsGridAnalizer().scatterSerie(g1.GetGridObject, g2.GetGridObject, ref x, ref y);
                if (x.Length == 0)
                {
                    MessageBox.Show("The two grids differ in their headers or share no data cells.", Name);
                    return;
                }
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < x.Length; i++)
                    sb.AppendLine(x[i] + "\t" + y[i]);
                u.saveText2File(sb.ToString());
            }
        }

        /// <summary>
        /// Shared by the open and save prompts; the empty string on cancel is what the callers test
        /// for.
        /// </summary>
        private static string AskFile(FileDialog d, string title)
        {
            d.Title = title;
            d.Filter = "ASCII grid (*.asc)|*.asc|All files (*.*)|*.*";
            return d.ShowDialog() == DialogResult.OK ? d.FileName : "";
        }

        /// <summary>Picks a layer of the given type by name, the current layer first; null when there is none or the user cancels.</summary>
        private Layer AskLayer(string prompt, eLayerType type)
        {
            List<Layer> found = new List<Layer>();
            // Walks the layers by position; GetHandle turns each position into the handle that the
            // indexer takes.
            for (int i = 0; i < m_MapWin.Layers.NumLayers; i++)
            {
                Layer l = m_MapWin.Layers[m_MapWin.Layers.GetHandle(i)];
                if (l.LayerType == type)
                    found.Insert(l.Handle == m_MapWin.Layers.CurrentLayer ? 0 : found.Count, l);
            }
            if (found.Count == 0)
            {
                MessageBox.Show("Add a layer of type " + type + " first.", Name);
                return null;
            }
            // The user may pick or type any name, so the result is looked up again by name.
            string name = Ask(prompt, found.ConvertAll(l => l.Name).ToArray(), found[0].Name);
            // A name that matches no listed layer gives null, and with duplicate names the first
            // one in found wins.
            return found.Find(l => l.Name == name);
        }

        /// <summary>Asks for one value, typed or picked from the choices; null when cancelled.</summary>
        private string Ask(string prompt, string[] choices, string value)
        {
            // Disposing the form also disposes the controls added to it.
            using (Form f = new Form())
            {
                f.Text = Name;
                f.FormBorderStyle = FormBorderStyle.FixedDialog;
                f.StartPosition = FormStartPosition.CenterParent;
                f.ClientSize = new Size(300, 90);
                ComboBox c = new ComboBox { Left = 8, Top = 30, Width = 284 };
                c.Items.AddRange(choices);
                c.Text = value;
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 136, Top = 60 };
                Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 217, Top = 60 };
                f.Controls.AddRange(new Control[] { new Label { Text = prompt, Left = 8, Top = 8, Width = 284 }, c, ok, cancel });
                f.AcceptButton = ok;
                f.CancelButton = cancel;
                // OK or Enter returns the combo text as typed or picked; Cancel, Esc or closing
                // the window returns null.
                return f.ShowDialog() == DialogResult.OK ? c.Text : null;
            }
        }

        public void LayerRemoved(int Handle) { }
        public void LayersAdded(Layer[] Layers) { }
        public void LayersCleared() { }
        public void LayerSelected(int Handle) { }
        public void LegendDoubleClick(int Handle, ClickLocation Location, ref bool Handled) { }
        public void LegendMouseDown(int Handle, int Button, ClickLocation Location, ref bool Handled) { }
        public void LegendMouseUp(int Handle, int Button, ClickLocation Location, ref bool Handled) { }
        public void MapDragFinished(Rectangle Bounds, ref bool Handled) { }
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
