using System;
using System.Windows.Forms;

namespace SpatialConverter.Forms
{
    /// <summary>
    /// The progress window of an export: a bar that moves one step per shape.
    /// </summary>
    public class ProgressForm : Form
    {
        private readonly ProgressBar progressBar = new ProgressBar { Left = 12, Top = 32, Width = 276 };
        private readonly Label stepLabel = new Label { Left = 12, Top = 9, Width = 276 };

        /// <summary>The current run; Finished ends it.</summary>
        public ProgressUpdater Updater { get; private set; }

        public ProgressForm()
        {
            Text = "Exporting";
            ClientSize = new System.Drawing.Size(300, 70);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            Controls.Add(stepLabel);
            Controls.Add(progressBar);
        }

        /// <summary>Starts a run of count steps, showing the window when show is true.</summary>
        public void SetUpdater(bool show, int count)
        {
            progressBar.Maximum = Math.Max(count, 1);
            progressBar.Value = 0;
            stepLabel.Text = "";
            Updater = new ProgressUpdater(this);
            if (show) Show();
        }

        /// <summary>Moves one step on, with step as the text of the current item.</summary>
        public void UpdateHelper(string step)
        {
            stepLabel.Text = "Shape " + step + " of " + progressBar.Maximum;
            progressBar.Value = Math.Min(progressBar.Value + 1, progressBar.Maximum);
            Refresh();
        }

        public class ProgressUpdater
        {
            private readonly ProgressForm form;

            public ProgressUpdater(ProgressForm form)
            {
                this.form = form;
            }

            /// <summary>Ends the run and hides the window.</summary>
            public void Finished()
            {
                form.Hide();
            }
        }
    }
}
