/*
 * Base form for shapefile exports: Browse fills InputTextbox with a chosen .shp path, and Export
 * calls RequestResultFileLocation and then StartExport. Both are virtual hooks that a derived form
 * overrides. The base hooks do nothing, so on its own Export stops at once. The form owns
 * FrmProgress and disposes it along with itself.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using MapWinGIS;
using Field = MapWinGIS.Field;

namespace SpatialConverter.Forms
{
    /// <summary>
    /// Base form of the exports: the user picks a shapefile, and Export asks for the result file and
    /// then runs the export.
    /// </summary>
    public class ReadShapeFileTemplate : Form
    {
        #region Variables
        protected Label DescriptionLabel;
        protected Label InputLabel;
        protected TextBox InputTextbox;
        protected Button BrowseButton;
        protected Button ExportButton;
        protected Label StatusLabel;

        /// <summary>The input shapefile, opened by StartExport.</summary>
        protected Shapefile NewSf;

        /// <summary>The field being read while the header is built.</summary>
        protected Field IDFld;

        /// <summary>The result file that RequestResultFileLocation asks for.</summary>
        protected string ExportLocation;

        /// <summary>Shows the export's progress, one step per shape.</summary>
        protected ProgressForm FrmProgress = new ProgressForm();
        #endregion

        public ReadShapeFileTemplate()
        {
            InitializeComponent();
        }

        /// <summary>Exports NewSf, read from InputTextbox, to ExportLocation.</summary>
        protected virtual void StartExport()
        {
        }

        /// <summary>Asks for ExportLocation; false when the user cancels.</summary>
        protected virtual bool RequestResultFileLocation()
        {
            // Returning false makes ExportButton_Click stop before StartExport.
            return false;
        }

        private void BrowseButton_Click(object sender, EventArgs e)
        {
            using (var fileDialog = new OpenFileDialog { Filter = @"Shapefile (*.shp)|*.shp" })
            {
                // Cancel leaves the path already typed.
                if (fileDialog.ShowDialog() == DialogResult.OK) InputTextbox.Text = fileDialog.FileName;
            }
        }

        private void ExportButton_Click(object sender, EventArgs e)
        {
            // The order matters: no export runs without a result location, and the status is set
            // only after StartExport returns.
            if (!RequestResultFileLocation()) return;
            StartExport();
            StatusLabel.Text = "Exported to " + ExportLocation;
        }

        protected override void Dispose(bool disposing)
        {
            // FrmProgress is created with this form, so it is disposed here, and only on an
            // explicit Dispose, not from a finalizer.
            if (disposing) FrmProgress.Dispose();
            base.Dispose(disposing);
        }

        #region Designer Code
        private void InitializeComponent()
        {
            this.DescriptionLabel = new Label();
            this.InputLabel = new Label();
            this.InputTextbox = new TextBox();
            this.BrowseButton = new Button();
            this.ExportButton = new Button();
            this.StatusLabel = new Label();
            this.SuspendLayout();
            // 
            // DescriptionLabel
            // 
            this.DescriptionLabel.AutoSize = true;
            this.DescriptionLabel.Location = new System.Drawing.Point(12, 9);
            this.DescriptionLabel.Name = "DescriptionLabel";
            // 
            // InputLabel
            // 
            this.InputLabel.AutoSize = true;
            this.InputLabel.Location = new System.Drawing.Point(12, 40);
            this.InputLabel.Name = "InputLabel";
            this.InputLabel.Text = "Shapefile:";
            // 
            // InputTextbox
            // 
            this.InputTextbox.Location = new System.Drawing.Point(12, 58);
            this.InputTextbox.Name = "InputTextbox";
            this.InputTextbox.Size = new System.Drawing.Size(280, 20);
            // 
            // BrowseButton
            // 
            this.BrowseButton.Location = new System.Drawing.Point(298, 56);
            this.BrowseButton.Name = "BrowseButton";
            this.BrowseButton.Size = new System.Drawing.Size(32, 23);
            this.BrowseButton.Text = "...";
            this.BrowseButton.Click += new EventHandler(this.BrowseButton_Click);
            // 
            // ExportButton
            // 
            this.ExportButton.Location = new System.Drawing.Point(255, 95);
            this.ExportButton.Name = "ExportButton";
            this.ExportButton.Size = new System.Drawing.Size(75, 23);
            this.ExportButton.Text = "Export";
            this.ExportButton.Click += new EventHandler(this.ExportButton_Click);
            // 
            // StatusLabel
            // 
            this.StatusLabel.AutoSize = true;
            this.StatusLabel.Location = new System.Drawing.Point(12, 135);
            this.StatusLabel.Name = "StatusLabel";
            // 
            // ReadShapeFileTemplate
            // 
            this.ClientSize = new System.Drawing.Size(342, 168);
            this.Controls.AddRange(new Control[] { this.DescriptionLabel, this.InputLabel, this.InputTextbox, this.BrowseButton, this.ExportButton, this.StatusLabel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Name = "ReadShapeFileTemplate";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
