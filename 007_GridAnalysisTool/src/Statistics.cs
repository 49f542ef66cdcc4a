/*
 * Computes class counts, summary values and cumulative frequencies from double arrays, and copies
 * grid values onto point shapes. Each array routine sorts the caller's array in place first, so
 * later loops can stop early or group equal values.
 */
using System;
using MapWinGIS;

namespace GridAnalysisTool
{
    class Statistics
    {
        /*Counts the number of values inside each range defined in the array freq[].
         Idealize to be used for classification of raster files*/
        public bool CountByClass(ref double[] values, ref double[] minVal, ref double[] maxVal, ref double[] freq)
        {
            // `values` is passed by reference, so the caller's array comes back sorted. Each class
            // loop below can therefore stop at the first value above its maximum.
            Array.Sort(values);
            double minV = minVal[0];
            double maxV = maxVal[0];
            int idx = 0;

            // Starting from class 0, this moves to any class whose minimum is not higher and whose
            // maximum is strictly lower. For example, classes [10,20] and [0,5] give idx 1.
            for(int i = 1;i < minVal.GetLength(0);i++)
            {
                if (minVal[i] <= minV && maxVal[i] < maxV)
                {
                    minV = minVal[i];
                    maxV = maxVal[i];
                    idx = i;
                }
            }

            // Index of the strictly smallest minimum, with ties keeping the earlier class.
            double minBig = minVal[0];
            int idxMin = 0;

            for( int i = 1; i < minVal.GetLength(0);i++)
            {
                if (minVal[i] < minBig)
                {
                    minBig = minVal[i];
                    idxMin = i;
                }
            }

            // When the two picks disagree in this direction, the user is asked, and Yes switches
            // the inclusive-minimum class to the one with the smallest minimum.
            if (idx > idxMin)
            {
                System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show("Lowest class is not the first." + Environment.NewLine + "Would you like to force to use the legend order instead?" + Environment.NewLine + "Note that it can induce some error in the map representation.", "Attention!", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
                if (result == System.Windows.Forms.DialogResult.Yes)
                {
                    idx = idxMin;
                }
            }

            for (int i = 0; i < minVal.GetLength(0); i++)
            {
                // Only the idx class includes its lower bound. Other classes exclude it so a value
                // on a shared boundary is counted once, except single-value classes where min
                // equals max.
                if (i == idx)
                {
                    foreach (double v in values)
                    {
                        if (v >= minVal[i] && v <= maxVal[i])
                        {
                            // Counts are added to whatever `freq` already holds, and `freq` needs
                            // at least as many entries as `minVal`.
                            freq[i] = freq[i] + 1;
                        }
                        else if (v > maxVal[i])
                        {
                            break;
                        }
                    }
                }
                else {
                    foreach (double v in values)
                    {
                        if (minVal[i] != maxVal[i])
                        {
                            if (v > minVal[i] && v <= maxVal[i])
                            {
                                freq[i] = freq[i] + 1;
                            }
                            else if (v > maxVal[i])
                            {
                                break;
                            }

                        }
                        else {
                            if (v >= minVal[i] && v <= maxVal[i])
                            {
                                freq[i] = freq[i] + 1;
                            }
                            else if (v > maxVal[i])
                            {
                                break;
                            }
                        }
                    }
                
                }
            }
            // The result is true on every path.
            return true;
        }

        //Return some statistical parameters from the values
        public bool SomeStat(ref double[] values, ref int numOfValues, ref double minValue, ref double maxValue, ref double meanValue, ref double sumOfValues)
        {
            // An empty array returns false and leaves the min, max, mean and sum outputs
            // unchanged.
            numOfValues = values.GetLength(0);
            if (numOfValues < 1)
                return false;
            Array.Sort(values);
            minValue = values[0];
            maxValue = values[numOfValues - 1];
            double s = 0.0;
            int n = 0;
            foreach (double v in values)
            {
                s = s + v;
                n++;
            }
            numOfValues = n;
            meanValue = s/n;
            sumOfValues = s;
            return true;
        }

        //Return the cumulative number of occurrences for each value
        public bool Frequency(ref double[] data, ref double[] value, ref double[] count)
        {
            // Empty `data` throws at `data[0]`. `value` and `count` must already hold at least as
            // many slots as there are distinct values.
            Array.Sort(data);

            int j = 0;
            value[j] = data[0];
            count[j] = 0;

            for (int i = 0; i < data.Length; i++)
            {
                if (value[j] == data[i])
                {
                    count[j] = count[j] + 1;
                }
                else
                {
                    j++;
                    value[j] = data[i];
                    // Counts are cumulative. For example, {3,1,3,2} sorts to {1,2,3,3} and yields
                    // values {1,2,3} with counts {1,2,4}.
                    count[j] = count[j-1] + 1;
                }
            }
            // Both arrays are trimmed to the distinct count, and `ref` hands the resized arrays
            // back to the caller.
            Array.Resize<double>(ref value, j+1);
            Array.Resize<double>(ref count, j+1);
           
            return true;
        }

        //Bring a pixel value for each point
        public void pixelByPoint(Shapefile SF, Grid GRD, string fldName)
        {
            double xp = -1;
            double yp = -1;
            object vl;
            int r;
            int c;

            Utils u = new Utils();
            // Reuses the field if one with this name exists, otherwise creates a double field.
            int f = u.addNewDFld(ref SF, fldName, FieldType.DOUBLE_FIELD);

            SF.StartEditingShapes(true, null);
            for ( int i = 0 ; i < SF.NumShapes ; i++ )
            {
                // Only each shape's first point is sampled. Its projected coordinates are
                // converted to a row and column, and that cell's value is written to the shape's
                // record.
                xp = SF.get_Shape(i).get_Point(0).x;
                yp = SF.get_Shape(i).get_Point(0).y;
                GRD.ProjToCell(xp, yp, out r, out c);
                vl = GRD.get_Value(r, c);
                SF.EditCellValue(f,i,vl);
            }
            SF.StopEditingShapes(true, true, null);
        }

    }
}
