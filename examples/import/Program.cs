/*
 * Picks the reader by the path's extension. A path ending in .xls, in any case, is read one sheet
 * at a time through ClsImportXLS, each sheet's rows after a line with its name in brackets. Any
 * other path goes to ClsImportDBF. The exit code is 2 when the argument count is wrong.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using SpatialConverter.Classes;

// Prints the rows of a dBASE file, or of every sheet of an Excel workbook, one line a row.
class Program
{
    static int Main(string[] args)
    {
        if (args.Length != 1)
        {
            Console.Error.WriteLine("usage: import FILE.dbf | FILE.xls");
            return 2;
        }
        string file = Path.GetFullPath(args[0]);
        if (file.EndsWith(".xls", StringComparison.OrdinalIgnoreCase))
        {
            foreach (string sheet in ClsImportXLS.GetWorkbooks(file))
            {
                Console.WriteLine("[" + sheet + "]");
                Print(ClsImportXLS.GetWorkbookData(file, sheet));
            }
        }
        else
        {
            Print(ClsImportDBF.GetDBFData(file));
        }
        return 0;
    }

    static void Print(DataTable table)
    {
        // Convert.ToString gives an empty string for DBNull, so an empty cell prints as nothing
        // between two tabs.
        foreach (DataRow row in table.Rows)
            Console.WriteLine(string.Join("\t", row.ItemArray.Select(v => Convert.ToString(v).Trim())));
    }
}
