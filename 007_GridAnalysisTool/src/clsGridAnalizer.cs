using System;
using System.Text;

using MapWindow;
using MapWindow.Interfaces;

using MapWinGIS;
using MapWinUtility;

namespace GridAnalysisTool
{
    public class clsGridAnalizer
    {
        public double xllcenter;
        public double yllcenter;
        public int numOfCol;
        public int numOfRow;
        public double dx;
        public double dy;
        public double nodata;
        public string proj;
        public string note;
        public double xmin;
        public double xmax;
        public double ymin;
        public double ymax;
        public int numOfClasses;
        public double[] minVal;
        public double[] maxVal;
        public double[] minColor;
        public double[] maxColor;
        public string[] istLabel;

        private Layer lay;
        private double[] data;
        private int numOfValues;
        public double minValue;
        public double maxValue;
        public double meanValue;
        public double sum;
        public double[] istVal;
        public double[] ipsoX;
        public double[] ipsoY;

        /// <summary>
        /// Save all informations about grid layer and its grid header
        /// then make a class for calculating number of cell per class
        /// </summary>
        /// <param name="_lay">grid layer</param>
        public void AnalizeGrd(ref Layer _lay)
        {
            lay = _lay;

            Grid g = lay.GetGridObject;   //get grid object
            // first information
            xllcenter = g.Header.XllCenter;
            yllcenter = g.Header.YllCenter;
            numOfCol = g.Header.NumberCols;
            numOfRow = g.Header.NumberRows;
            dx = g.Header.dX;
            dy = g.Header.dY;
            nodata = g.Header.NodataValue;
            proj = g.Header.Projection;
            note = g.Header.Notes;

            //informations
            xmin = lay.Extents.xMin;
            xmax = lay.Extents.xMax;
            ymin = lay.Extents.yMin;
            ymax = lay.Extents.yMax;

            // grid colorScheme
            GridColorScheme col = (GridColorScheme)lay.ColoringScheme;
            numOfClasses = col.NumBreaks;
            minVal = new double[numOfClasses];
            maxVal = new double[numOfClasses];
            minColor = new double[numOfClasses];
            maxColor = new double[numOfClasses];
            istVal = new double[numOfClasses];
            // Every element is already 0 after allocation; with zero breaks there is no index 0.
            if (numOfClasses > 0)
                istVal.SetValue(0, 0);
            istLabel = new string[numOfClasses];
            int n;
            for (n = 0; n < numOfClasses; n++)
            {
                minVal[n] = col.get_Break(n).LowValue;
                maxVal[n] = col.get_Break(n).HighValue;
                minColor[n] = col.get_Break(n).LowColor;
                maxColor[n] = col.get_Break(n).HighColor;
                if (col.get_Break(n).Caption != "")
                {
                    istLabel[n] = col.get_Break(n).Caption;
                }
                else
                {
                    // A break without a caption is labelled by its range, e.g. 10 and 20 give "10
                    // - 20".
                    istLabel[n] = minVal[n] + " - " + maxVal[n];
                }
            }

            #region extraction grid data
            float[] tmpArr;
            int e = -1;

            data = new double[numOfCol * numOfRow];
            tmpArr = new float[numOfCol * numOfRow];
            // The window covers every row and column, so tmpArr receives all numOfCol * numOfRow
            // cells; passing tmpArr[0] by ref lets the call fill the array starting at its first
            // element.
            g.GetFloatWindow(0, numOfRow - 1, 0, numOfCol - 1, ref tmpArr[0]);
            foreach (float V in tmpArr)
            {
                // Cells equal to the header's no-data value, as a float like the cells, are dropped,
                // so data holds only valid cells packed from index 0; e ends as the index of the
                // last kept value, or -1 when every cell is no-data.
                if (V != Convert.ToSingle(nodata))
                {
                    e++;
                    data[e] = V;
                }
            }
            // Trims data to the e + 1 values kept; with 100 cells of which 12 are no-data, data
            // ends with 88 elements.
            Array.Resize(ref data, e + 1);
            #endregion

            Statistics s = new Statistics();
            // ipsoX and ipsoY are sized to the count of valid values before Frequency fills them,
            // so they must be created after the trim above.
            ipsoX = new double[e + 1];
            if (e >= 0)
                ipsoX[0] = 0;
            ipsoY = new double[e + 1];
            if (e >= 0)
                ipsoY[0] = 0;
            // SomeStat receives the trimmed array, so numOfValues, minimum, maximum, mean and sum
            // cover valid cells only.
            s.SomeStat(ref data, ref numOfValues, ref minValue, ref maxValue, ref meanValue, ref sum);
            // CountByClass needs one class at least, and Frequency one value at least.
            if (numOfClasses > 0)
                s.CountByClass(ref data, ref minVal, ref maxVal, ref istVal);
            if (e >= 0)
                s.Frequency(ref data, ref ipsoX, ref ipsoY);
        }

        public string makeReport()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("Grid Analisys Tool for MapWindow (v.1.0)");
            sb.AppendLine("");
            sb.AppendLine("*** GENERAL INFORMATIONS ***");
            sb.AppendLine(addTab("Layer name: ", 1) + lay.Name);//add layername
            sb.AppendLine(addTab("Layer file name: ", 1) + lay.FileName);
            sb.AppendLine(addTab("x min: ", 2) + xmin);//add xmin
            sb.AppendLine(addTab("x max: ", 2) + xmax);//add xmax
            sb.AppendLine(addTab("y min: ", 2) + ymin);//add ymin
            sb.AppendLine(addTab("y max: ", 2) + ymax);//add ymax
            sb.AppendLine("");
            sb.AppendLine("*** HEADER ***");
            sb.AppendLine(addTab("xllcenter: ", 2) + xllcenter);//add xllcenter
            sb.AppendLine(addTab("yllcenter: ", 2) + yllcenter);//add yllcenter
            sb.AppendLine(addTab("# of columns: ", 1) + numOfCol);//add numOfCol
            sb.AppendLine(addTab("# of rows: ", 1) + numOfRow);//add numOfRow
            sb.AppendLine(addTab("dx: ", 2) + dx);//add dx value
            sb.AppendLine(addTab("dy: ", 2) + dy);//add dy value
            sb.AppendLine(addTab("no data value: ", 1) + nodata);//add no data value
            sb.AppendLine(addTab("projection: ", 1) + proj);//add projection
            sb.AppendLine(addTab("annotation: ", 1) + note);//add notes
            sb.AppendLine("");
            sb.AppendLine("*** STATISTICS ***");
            sb.AppendLine(addTab("# of data: ", 1) + numOfValues);
            // No-data count is the total cell count minus the valid values; a 10 x 10 grid with 88
            // values reports 12.
            sb.AppendLine(addTab("# of NoData: ", 1) + (numOfCol * numOfRow - numOfValues));
            sb.AppendLine(addTab("minimum: ", 2) + minValue);
            sb.AppendLine(addTab("maximum: ", 1) + maxValue);
            sb.AppendLine(addTab("mean: ", 2) + meanValue);
            sb.AppendLine(addTab("sum: ", 2) + sum);
            sb.AppendLine("");
            sb.AppendLine("*** CLASSIFICATION ***");
            //add label
            double istArea;
            double istPerc;
            int maxLenght = 0;
            int lenght = 0;
            int j;
            for (j = 0; j < numOfClasses; j++)
            {
                // Label width is counted in 8-character tab stops: a 13-character label needs 13 /
                // 8 + 1 = 2 tabs.
                lenght = (istLabel[j].Length / 8) + 1;
                if (lenght > maxLenght)
                {
                    maxLenght = lenght;
                }
            }
            // The header label gets the widest label's tab count so the following columns line up.
            sb.AppendLine(addTab("label", maxLenght) + addTab("lower", 1) + addTab("upper", 1) + addTab("# of cells", 1) + addTab("area (S.M.U.)", 1) + addTab("% on total", 1));
            int n;
            for (n = 0; n < numOfClasses; n++)
            {
                // Class area is cell count times cell size: 50 cells of 30 x 30 give 45000 in map
                // units squared.
                istArea = istVal[n] * dx * dy;
                // Percentage is of valid cells only, rounded to a whole number; if numOfValues is
                // 0 the division yields NaN or infinity rather than throwing.
                istPerc = Math.Round((istVal[n] / Convert.ToDouble(numOfValues)) * 100);
                lenght = (istLabel[n].Length / 8) + 1;
                // Each label gets one tab to its next tab stop, then the stops it lacks against the
                // widest label, so every row's columns line up with the header's.
                lenght = maxLenght - lenght + 1;
                sb.AppendLine(addTab(istLabel[n], lenght) + addTab(minVal[n].ToString(), 1) + addTab(maxVal[n].ToString(), 1) + addTab(istVal[n].ToString(), 1) + addTab(istArea.ToString(), 1) + addTab(istPerc.ToString(), 1));//add classification
            }
            return sb.ToString();
        }

        /// <summary>
        /// Add tabs to the string
        /// </summary>
        /// <param name="text">input string</param>
        /// <param name="nTab">number of tabs on the string</param>
        /// <returns></returns>
        private string addTab(string text, int nTab)
        {
            string r = text;
            int n;
            for (n = 0; n < nTab; n++)
            {
                r = r + "\t";
            }
            return r;
        }

        /// <summary>
        /// Save scatterplot values of two grid
        /// </summary>
        /// <param name="grd1">first grid</param>
        /// <param name="grd2">second grid</param>
        /// <param name="x">out x values</param>
        /// <param name="y">out y values</param>
        public void scatterSerie(Grid grd1, Grid grd2, ref double[] x, ref double[] y)
        {
            clsUtils u = new clsUtils();
            // for compatibility both grid must be equals
            if (!u.compareHeader(grd1.Header, grd2.Header))
            {
                return;
            }
            numOfCol = grd1.Header.NumberCols;
            numOfRow = grd1.Header.NumberRows;
            float[] tmp1;
            tmp1 = new float[numOfCol * numOfRow];
            float[] tmp2;
            tmp2 = new float[numOfCol * numOfRow];
            x = new double[numOfCol * numOfRow];
            y = new double[numOfCol * numOfRow];
            grd1.GetFloatWindow(0, numOfRow - 1, 0, numOfCol - 1, ref tmp1[0]); //get data
            grd2.GetFloatWindow(0, numOfRow - 1, 0, numOfCol - 1, ref tmp2[0]); //get data
            // No-data values are converted to float so they compare exactly with the float cell
            // values read above.
            float nd1 = Convert.ToSingle(grd1.Header.NodataValue);
            float nd2 = Convert.ToSingle(grd2.Header.NodataValue);
            int n;
            int c = 0;
            for (n = 0; n < (numOfCol * numOfRow) ; n++)
            {
                // A pair is kept only when both grids hold data in that cell, so x[c] and y[c]
                // always come from the same cell.
                if (tmp1[n] != nd1 && tmp2[n] != nd2)
                {
                    x[c] = tmp1[n];
                    y[c] = tmp2[n];
                    c++;
                }
            }
            // Both arrays are trimmed to the c pairs kept and therefore always have equal length.
            Array.Resize(ref x, c);
            Array.Resize(ref y, c);
        }
    }
}
