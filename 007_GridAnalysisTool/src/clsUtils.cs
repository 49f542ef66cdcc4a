using System.Windows.Forms;

using MapWindow;
using MapWindow.Interfaces;

using MapWinGIS;
using MapWinUtility;
using System.IO;

namespace GridAnalysisTool
{
    class clsUtils
    {
        /// <summary>
        /// Creates a save as dialog and save the content as a text file
        /// </summary>
        /// <param name="content">the content that needs to be saved</param>
        public void saveText2File(string content)
        {
            // Define the dialogo box.
            SaveFileDialog saveFileDialogCVS = new SaveFileDialog();
            saveFileDialogCVS.Filter = "text file (*.txt)|*.txt |All files (*.*)|*.*";
            saveFileDialogCVS.FilterIndex = 1;
            saveFileDialogCVS.Title = "Export as text file";
            saveFileDialogCVS.ShowDialog();
            // open the save diaogo box.
            string filepath = saveFileDialogCVS.FileName;

            // Cancelling the dialog leaves FileName empty, so nothing is written.
            if (filepath != "")
            {
                // StreamWriter replaces an existing file at that path.
                StreamWriter sw = new StreamWriter(filepath);
                sw.WriteLine(content);
                sw.Close();
            }
        }

        /// <summary>
        /// check if the properites for two grid are equal (header)
        /// </summary>
        public bool compareHeader(GridHeader first, GridHeader second)
        {
            // Any differing property makes the grids incompatible; the order of checks does not
            // change the result.
            if (first.NumberCols != second.NumberCols)
            {
                return false;
            }
            if (first.NumberRows != second.NumberRows)
            {
                return false;
            }
            if (first.Projection != second.Projection)
            {
                return false;
            }
            // Origin and cell size are compared as exact doubles, so tiny rounding differences
            // count as a mismatch.
            if (first.XllCenter != second.XllCenter)
            {
                return false;
            }
            if (first.YllCenter != second.YllCenter)
            {
                return false;
            }
            if (first.dX != second.dX)
            {
                return false;
            }
            if (first.dY != second.dY)
            {
                return false;
            }
            return true;
        }
    }
}
