using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Collections;
using System.Windows.Forms;

namespace SpatialConverter.Classes
{
    public   class ClsImportXLS
    {
        /// <summary>
        /// Shared static state: each public call overwrites it, so concurrent calls for different
        /// files can read each other's connection.
        /// </summary>
        static private string connectionString;

        /// <summary>
        /// create datatable with the data from the worksheet
        /// </summary>
        /// <param name="datasource">the XSL file</param>
        /// <param name="tablename">Worksheet name</param>
        /// <returns>Datatable</returns>
        public static DataTable GetWorkbookData(string datasource, string tablename)
        {
            connectionString = GetConnectionString(datasource);
            return GetData(tablename);
        }

        static private ArrayList workbooks;

        /// <summary>
        /// Get the worksheets (Tables) in the XSL file
        /// </summary>
        /// <param name="datasource">the XSL file </param>
        /// <returns>An arrayList with tablenames</returns>
        public static ArrayList GetWorkbooks(string datasource)
        {
            workbooks = new ArrayList();
            connectionString = GetConnectionString(datasource);
            using (OleDbConnection conn = new OleDbConnection(connectionString))
            {
                conn.Open();
                //Get a list of workbooks
                using (DataTable dt = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" }))
                {
                    if (dt != null)
                    {
                        for (int i = 0; i < dt.Rows.Count; i++)
                        {
                            // Schema names carry a trailing "$" and sometimes enclosing quotes (with
                            // inner ones doubled); removing only those gives the sheet name that
                            // GetData appends "$" to again.
                            string name = dt.Rows[i]["TABLE_NAME"].ToString();
                            if (name.Length > 1 && name.StartsWith("'") && name.EndsWith("'")) name = name.Substring(1, name.Length - 2).Replace("''", "'");
                            workbooks.Add(name.EndsWith("$") ? name.Substring(0, name.Length - 1) : name);
                        }
                        dt.Clear();
                    }
                }
            }
            return workbooks;
        }


        /// <summary>
        /// get the content of the worksheet
        /// </summary>
        /// <param name="tablename">worksheet name</param>
        /// <returns>Datatable with content</returns>
        static private DataTable GetData(string tablename)
        {
            if (connectionString == null)
            {
                // Only reachable if GetData is called before a connection string has been built
                // for any file.
                throw (new Exception("Error no connectionstring to file."));
            }
            using (OleDbConnection conn = new OleDbConnection(connectionString))
            {
                try
                {
                    conn.Open();

                    // Strips closing brackets so the name cannot end the bracketed identifier
                    // early; a null name gives the query "[$]".
                    string safeName = tablename == null ? null : tablename.Replace("]", string.Empty);
                    OleDbDataAdapter da = new OleDbDataAdapter("SELECT * FROM [" + safeName + "$]", conn);
                    DataTable dtcoord = new DataTable("DataSource");
                    da.Fill(dtcoord);

                    return dtcoord;

                }
                catch (OleDbException e)
                {
                    // Rewraps the provider error as a plain Exception, so callers lose the
                    // OleDbException type and its error list.
                    throw new Exception("OleDbException: " + e.Message);
                }
                finally
                {
                    conn.Close();
                }
            }

        }

        /// <summary>
        //// Get the Connectionstring to the XSL file
        /// </summary>
        /// <param name="datasource">The XSL file</param>
        /// <returns>Connectionstring</returns>
        static private string GetConnectionString(string datasource)
        {
            // Checked before building the string so a missing file fails with its path rather than
            // as a provider error on Open.
            if (!File.Exists(datasource))
            {
                throw new FileNotFoundException("File not found", datasource);
            }
            OleDbConnectionStringBuilder builder = new OleDbConnectionStringBuilder();
            builder.Provider = "Microsoft.Jet.OLEDB.4.0";
            builder.DataSource = datasource;
            // HDR=No keeps the first row as data, so columns get default names; IMEX=1 makes the
            // driver read mixed-type columns as text.
            builder["Extended Properties"] = "Excel 8.0;HDR=No;IMEX=1";
            return builder.ConnectionString;
        }
       
    }
}
