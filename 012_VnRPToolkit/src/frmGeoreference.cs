using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

namespace VnRPToolkit
{
    /// <summary>
    /// Georeferences a raster image: each control point has a raster position (column, row) that
    /// the user types and a map position (x, y) taken from a click on the map. With three or more
    /// points the affine transform is fitted and written as the image's world file.
    /// </summary>
    public class frmGeoreference : Form
    {
        private TextBox txtImage;
        private Button btnBrowse;
        private DataGridView dgvPoints;
        private DataGridViewTextBoxColumn colColumn, colRow, colX, colY;
        private Button btnSave;
        private Button btnClose;
        private Label lblStatus;

        public frmGeoreference()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            Label lblImage = new Label { Text = "Raster image:", Location = new System.Drawing.Point(8, 11), AutoSize = true };
            txtImage = new TextBox { Name = "txtImage", Location = new System.Drawing.Point(95, 8), Width = 300, Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right };
            btnBrowse = new Button { Name = "btnBrowse", Text = "...", Location = new System.Drawing.Point(400, 7), Width = 32, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Label lblHelp = new Label { Text = "Type column and row on the image, then click the place on the map.", Location = new System.Drawing.Point(8, 38), AutoSize = true };
            colColumn = new DataGridViewTextBoxColumn { HeaderText = "Column" };
            colRow = new DataGridViewTextBoxColumn { HeaderText = "Row" };
            colX = new DataGridViewTextBoxColumn { HeaderText = "Map X", ReadOnly = true };
            colY = new DataGridViewTextBoxColumn { HeaderText = "Map Y", ReadOnly = true };
            dgvPoints = new DataGridView { Name = "dgvPoints", Location = new System.Drawing.Point(8, 60), Size = new System.Drawing.Size(424, 200), Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill };
            dgvPoints.Columns.AddRange(new DataGridViewColumn[] { colColumn, colRow, colX, colY });
            lblStatus = new Label { Name = "lblStatus", Location = new System.Drawing.Point(8, 270), Size = new System.Drawing.Size(250, 40), Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right };
            btnSave = new Button { Name = "btnSave", Text = "Write world file", Location = new System.Drawing.Point(262, 268), Width = 100, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnClose = new Button { Name = "btnClose", Text = "Close", Location = new System.Drawing.Point(367, 268), Width = 65, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnBrowse.Click += new EventHandler(btnBrowse_Click);
            btnSave.Click += new EventHandler(btnSave_Click);
            btnClose.Click += new EventHandler(btnClose_Click);
            ClientSize = new System.Drawing.Size(440, 310);
            Controls.AddRange(new Control[] { lblImage, txtImage, btnBrowse, lblHelp, dgvPoints, lblStatus, btnSave, btnClose });
            Text = "Georeference raster";
            ShowInTaskbar = false;
        }

        /// <summary>
        /// A click on the map: its position fills the first point that has none, else a new point.
        /// </summary>
        public void NotifyMapClick(double x, double y)
        {
            DataGridViewRow row = null;
            foreach (DataGridViewRow r in dgvPoints.Rows)
            {
                if (!r.IsNewRow && r.Cells[colX.Index].Value == null)
                {
                    row = r;
                    break;
                }
            }
            if (row == null)
                row = dgvPoints.Rows[dgvPoints.Rows.Add()];
            row.Cells[colX.Index].Value = x;
            row.Cells[colY.Index].Value = y;
            lblStatus.Text = "Point " + (row.Index + 1) + " placed on the map.";
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = "Raster images|*.tif;*.tiff;*.jpg;*.jpeg;*.png;*.bmp;*.gif|All files|*.*";
                if (dlg.ShowDialog(this) == DialogResult.OK)
                    txtImage.Text = dlg.FileName;
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            if (!File.Exists(txtImage.Text))
            {
                lblStatus.Text = "Choose the raster image first.";
                return;
            }
            // Each point: column, row, map x, map y.
            List<double[]> points = new List<double[]>();
            foreach (DataGridViewRow r in dgvPoints.Rows)
            {
                if (r.IsNewRow)
                    continue;
                double[] p = new double[4];
                for (int i = 0; i < 4; i++)
                {
                    if (!double.TryParse(Convert.ToString(r.Cells[i].Value), NumberStyles.Float, CultureInfo.CurrentCulture, out p[i]))
                    {
                        lblStatus.Text = "Point " + (r.Index + 1) + " needs a column, a row and a map click.";
                        return;
                    }
                }
                points.Add(p);
            }
            if (points.Count < 3)
            {
                lblStatus.Text = "Three or more control points are needed.";
                return;
            }
            // x = a0 * column + a1 * row + a2, and y likewise with b.
            double[] a = FitAffine(points, 2), b = FitAffine(points, 3);
            if (a == null)
            {
                lblStatus.Text = "The control points lie on one line.";
                return;
            }
            string ext = Path.GetExtension(txtImage.Text);
            string worldFile = Path.ChangeExtension(txtImage.Text, ext.Length > 2 ? "" + ext[1] + ext[ext.Length - 1] + "w" : "wld");
            double[] values = { a[0], b[0], a[1], b[1], a[2], b[2] };
            File.WriteAllLines(worldFile, Array.ConvertAll(values, v => v.ToString("R", CultureInfo.InvariantCulture)));
            lblStatus.Text = "Wrote " + worldFile;
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Least-squares fit of points' value at index target as c0 * column + c1 * row + c2;
        /// null when the points lie on one line.
        /// </summary>
        private static double[] FitAffine(List<double[]> points, int target)
        {
            double[,] m = new double[3, 3];
            double[] v = new double[3];
            foreach (double[] p in points)
            {
                double[] u = { p[0], p[1], 1 };
                for (int i = 0; i < 3; i++)
                {
                    v[i] += u[i] * p[target];
                    for (int j = 0; j < 3; j++)
                        m[i, j] += u[i] * u[j];
                }
            }
            double det = Det3(m);
            if (Math.Abs(det) < 1e-9)
                return null;
            double[] c = new double[3];
            for (int k = 0; k < 3; k++)
            {
                double[,] mk = (double[,])m.Clone();
                for (int i = 0; i < 3; i++)
                    mk[i, k] = v[i];
                c[k] = Det3(mk) / det;
            }
            return c;
        }

        private static double Det3(double[,] m)
        {
            return m[0, 0] * (m[1, 1] * m[2, 2] - m[1, 2] * m[2, 1])
                 - m[0, 1] * (m[1, 0] * m[2, 2] - m[1, 2] * m[2, 0])
                 + m[0, 2] * (m[1, 0] * m[2, 1] - m[1, 1] * m[2, 0]);
        }
    }
}
