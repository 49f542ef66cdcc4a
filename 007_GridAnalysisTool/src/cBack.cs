using System;
using System.Drawing;
using System.Windows.Forms;
using MapWinGIS;

namespace GridAnalysisTool
{
    /// <summary>
    /// Small progress window of the grid jobs: Progress shows the percent and the message,
    /// Error shows the error message.
    /// </summary>
    class cBack : Form, ICallback
    {
        private readonly ProgressBar bar = new ProgressBar { Dock = DockStyle.Top };
        private readonly Label msg = new Label { Dock = DockStyle.Fill };

        public cBack()
        {
            Text = "Grid Analysis";
            ClientSize = new Size(300, 50);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(msg);
            Controls.Add(bar);
        }

        public void Progress(string KeyOfSender, int Percent, string Message)
        {
            bar.Value = Math.Max(0, Math.Min(100, Percent));
            msg.Text = Percent + "% " + Message;
            Update();
        }

        public void Error(string KeyOfSender, string ErrorMsg)
        {
            msg.Text = ErrorMsg;
            Update();
        }
    }
}
