/*
 * Finds the boundary cells of each region in a region grid and, for each boundary cell, sums the
 * scores of nearby cells that belong to a different region. `run` reads both grids into float
 * arrays, then makes three passes over interior cells. The first marks cells whose 3x3
 * neighbourhood is not uniform, the second keeps the region value only on those cells, and the
 * third sums the scores of other-region cells in a square window. Per-region totals are then
 * collected into a semicolon-separated report. The marker, edge and result arrays are written to
 * new grids whose names are not empty.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using MapWinGIS;


namespace GridAnalysisTool
{
    /// <summary>
    /// All arrays are indexed [row, col] and sized from the region grid's header, and each `run`
    /// call allocates them afresh.
    /// </summary>
    class EvaluateEdge
    {
        /// <summary>
        /// Region values, compared by exact float equality to tell regions apart.
        /// </summary>
        private float[,] reg;
        private float[,] scr;
        /// <summary>
        /// Marker grid: 1 where a cell's 3x3 neighbourhood holds more than one value, 0 where all
        /// nine match, and the region no-data value elsewhere.
        /// </summary>
        private float[,] cun;
        /// <summary>
        /// Region value on marker cells equal to 1, and the region no-data value on every other
        /// cell.
        /// </summary>
        private float[,] edg;
        /// <summary>
        /// Summed score of other-region cells around each edge cell, and no-data elsewhere.
        /// </summary>
        private float[,] res;
        private int nx;
        private int ny;
        private float ndvReg;
        private float ndvScr;

/*         compute the edge of each region and sum the scores of pixels of other regions located close
        to region border. Writes grids of Cunningham's algorithm, edges and results.
        Given parameters:
            Name of region file
            Name of score file
            name of Cunningham grid. if empty, it won't be saved
            name of edge grid. if empty, it won't be saved
            name of result grid. if empty, it won't be saved
            sMtx, half the size of window (the window side is sMtx * 2 + 1)
        */
        public void run(string regionName, string scoreName, string cunningName, string edgeName, string resultName, int sMtx)
        {
            // The same object is passed as the last argument of every grid open, create and save
            // call, and it is closed at the end of `run`.
            cBack c = new cBack();
            c.Show();

            //Read region and score
            Grid GRDreg = new Grid();
            GRDreg.Open(regionName, GridDataType.FloatDataType, true, GridFileType.UseExtension, c);
            Grid GRDscr = new Grid();
            GRDscr.Open(scoreName, GridDataType.FloatDataType, true, GridFileType.UseExtension, c);

            // No-data values are converted to float so they compare directly with the float
            // arrays.
            ndvReg = Convert.ToSingle(GRDreg.Header.NodataValue);
            ndvScr = Convert.ToSingle(GRDscr.Header.NodataValue);

            // Dimensions come only from the region grid, so the score grid must have at least as
            // many rows and columns for the window read below.
            nx = GRDreg.Header.NumberCols;
            ny = GRDreg.Header.NumberRows;
            reg = new float[ny, nx];
            scr = new float[ny, nx];
            cun = new float[ny, nx];
            edg = new float[ny, nx];
            res = new float[ny, nx];
            // Passing the first element by reference lets the whole contiguous row-major array be
            // filled in one call.
            GRDreg.GetFloatWindow(0, ny - 1, 0, nx - 1, ref reg[0, 0]);
            GRDscr.GetFloatWindow(0, ny - 1, 0, nx - 1, ref scr[0, 0]);

            float[] win = new float[9];
            //Cunningham's computation

            for (int r = 0; r < ny; r++)
            {
                // Cells in the outer row and column ring lack a full 3x3 neighbourhood, so they
                // are preset to no-data and the interior loops run from 1 to n-2.
                cun[r, 0] = ndvReg;
                edg[r, 0] = ndvReg;
                res[r, 0] = ndvReg;
                cun[r, nx - 1] = ndvReg;
                edg[r, nx - 1] = ndvReg;
                res[r, nx - 1] = ndvReg;
            }

            for (int col = 0; col < nx; col++)
            {
                cun[0, col] = ndvReg;
                edg[0, col] = ndvReg;
                res[0, col] = ndvReg;
                cun[ny-1, col] = ndvReg;
                edg[ny-1, col] = ndvReg;
                res[ny-1, col] = ndvReg;
            }
            bool same = false;
            for (int col = 1; col < nx - 1; col++)
            {
                for (int row = 1; row < ny - 1; row++)
                {
                    if (reg[row, col] != ndvReg)
                    {
                        // Slot 0 is the centre cell and slots 1 to 8 are its neighbours. Only
                        // equality is tested, so the order of the slots does not matter.
                        win[0] = reg[row, col];
                        win[1] = reg[row + 1, col];
                        win[2] = reg[row + 1, col + 1];
                        win[3] = reg[row, col + 1];
                        win[4] = reg[row - 1, col + 1];
                        win[5] = reg[row - 1, col];
                        win[6] = reg[row - 1, col - 1];
                        win[7] = reg[row, col - 1];
                        win[8] = reg[row + 1, col - 1];

                        // A no-data neighbour also counts as a different value. For example, a
                        // region-3 cell next to a region-5 cell or a no-data cell gets 1.
                        same = sameValues(win, 9);
                        if (same == false)
                        {
                            cun[row, col] = 1;
                        }
                        else
                        {
                            cun[row, col] = 0;
                        }
                    }
                    else
                    {
                        cun[row, col] = ndvReg;
                    }
                }
            }

            //Discover edge of each region
            for (int col = 1; col < nx - 1; col++)
            {
                for (int row = 1; row < ny - 1; row++)
                {
                    if (cun[row, col] == 1)
                    {
                        edg[row, col] = reg[row, col];
                    }
                    else
                    {
                        edg[row, col] = ndvReg;
                    }
                }
            }

            //Edge statistics computed here

            int e = sMtx;
            // `e` keeps the half-width and `sMtx` becomes the window side. For example, 2 gives e
            // = 2 and a 5x5 window with 25 slots.
            sMtx = sMtx * 2 + 1;
            for (int col = 1; col < nx - 1; col++)
            {
                for (int row = 1; row < ny - 1; row++)
                {
                    // A fresh zero-filled buffer per cell lets `sumValues` add all sMtx*sMtx
                    // slots, because unfilled slots contribute 0.
                    win = new float[sMtx * sMtx];
                    if (edg[row, col] != ndvReg)
                    {
                        int n = 0;
                        int t0 = row - e;
                        int l0 = col - e;
                        int b0 = row + e;
                        // The window spans columns col-e to col+e and rows row-e to row+e, and the
                        // bound checks drop cells outside the grid.
                        for (int cc = col + e, cl = l0; cl <= cc; cl++)
                        {
                            if (cl >= 0 && cl < nx)
                                for (int r = t0; r <= b0; r++)
                                {
                                    if (r >= 0 && r < ny)
                                    {
                                        // A cell is counted only if its score is valid and its
                                        // region differs from the edge cell's region. Region
                                        // no-data cells differ too, so they count when their score
                                        // is valid.
                                        if (scr[r, cl] != ndvScr && reg[r, cl] != edg[row, col])
                                        {
                                            win[n] = scr[r, cl];
                                            n = n + 1;
                                        }
                                    }
                                }
                        }
                        res[row, col] = sumValues(win, sMtx * sMtx);
                    }
                    else
                    {
                        res[row, col] = ndvReg;
                    }
                }
            }          

            // Slot i of `total` holds region i, so region values must be non-negative and no
            // larger than the grid maximum. Row 0 stays no-data until the region is seen, and row
            // 1 accumulates its edge sums.
            float nv = Convert.ToSingle(GRDreg.Maximum) + 1;
            float[,] total = new float[2, (int)nv];

            for (int i = 0; i < nv; i++)
            {
                total[0, i] = ndvReg;
                total[1, i] = 0;
            }

            for (int col = 1; col < nx - 1; col++)
            {
                for (int row = 1; row < ny - 1; row++)
                {
                    if (edg[row, col] != ndvReg)
                    {
                        // The cast truncates, so a region value of 2.7 would accumulate into slot
                        // 2.
                        int r = (int)edg[row, col];
                        total[0, r] = edg[row, col];
                        total[1, r] = total[1, r] + res[row, col];
                    }
                }
            }

            string report = "Region;Score" + Environment.NewLine;

            for (int i = 0; i < nv ; i++)
            {
                // Only regions that have at least one edge cell are listed.
                if (total[0, i] != ndvReg)
                    report = report + total[0, i] + ";" + total[1, i] + Environment.NewLine;
            }
            //grids with each region edge
            Grid GRDcun = new Grid();
            Grid GRDedg = new Grid();
            Grid GRDres = new Grid();
            
            // Each output copies the region header, so it shares its size, georeference and
            // no-data value.
            if(cunningName != "")
                GRDcun.CreateNew(cunningName,GRDreg.Header,GridDataType.FloatDataType,ndvReg,true,GridFileType.UseExtension,c);
            
            if(edgeName != "")
                GRDedg.CreateNew(edgeName, GRDreg.Header, GridDataType.FloatDataType, ndvReg, true, GridFileType.UseExtension, c);
            
            if(resultName != "")
                GRDres.CreateNew(resultName, GRDreg.Header, GridDataType.FloatDataType, ndvReg, true, GridFileType.UseExtension, c);
           
            GRDcun.PutFloatWindow(0, ny - 1, 0, nx - 1, ref cun[0,0]);
            GRDedg.PutFloatWindow(0, ny - 1, 0, nx - 1, ref edg[0,0]);
            GRDres.PutFloatWindow(0, ny - 1, 0, nx - 1, ref res[0,0]);

            if(cunningName != "")
                GRDcun.Save(cunningName, GridFileType.UseExtension, c);
            
            if(edgeName != "")
                GRDedg.Save(edgeName, GridFileType.UseExtension, c);
            
            if(resultName != "")
                GRDres.Save(resultName, GridFileType.UseExtension, c);
           
            GRDreg.Close();
            GRDscr.Close();
            GRDcun.Close();
            GRDedg.Close();
            GRDres.Close();
            
            c.Close();
        }

        /// <summary>
        /// Returns true when every one of the first `num` entries exactly equals `data[0]`,
        /// including when `num` is 1.
        /// </summary>
        private bool sameValues(float[] data, int num)
        {
            bool same = true;
            float test = data[0];
            for (int i = 1; i < num; i++)
            {
                if (data[i] != test)
                {
                    same = false;
                    break;
                }
            }
            return same;
        }

        /// <summary>
        /// Adds the first `num` entries of `data`.
        /// </summary>
        private float sumValues(float[] data, int num)
        {
            float sum = 0;
            for (int i = 0; i < num; i++)
            {
                sum = sum + data[i];
            }
            return sum;
        }
    }
}
