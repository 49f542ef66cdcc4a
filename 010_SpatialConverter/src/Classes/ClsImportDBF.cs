/*
 * Reads a dBase (.dbf) file through the ODBC dBase driver and returns its contents as a DataTable
 * whose columns are all strings and whose first row holds the column names. GetDBFData resets the
 * shared static table and builds a connection string for the file's directory. GetData then
 * queries the file by name, and CreateTable copies the schema as string columns plus a header row
 * before each source row is imported. Both static fields are set in GetDBFData, so it must run
 * before the private methods.
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.IO;
using System.Linq;

namespace SpatialConverter.Classes
{
    public class ClsImportDBF
    {
        /// <summary>
        /// Replaced on every GetDBFData call, then given columns by CreateTable and rows by
        /// GetData.
        /// </summary>
        static DataTable dt;
        static string connectionString;
        #region Public Methods
        public static DataTable GetDBFData(string datasource)
        {
            //create new datatable
            dt = new DataTable();
            connectionString = GetConnectionString(datasource);
            return GetData(datasource);
        }
        #endregion
        #region Local Methods
        private static string GetConnectionString(string datasource)
        {
            //make sure the file exists..
            if (!System.IO.File.Exists(datasource))
            {
                throw new FileNotFoundException("File not found", datasource);
            }
            // The whole path is checked, so a space in any folder name also rejects the file.
            if (datasource.Contains(" "))
            {
                throw new FileLoadException("The file and/or path cannot contain spaces:" + Environment.NewLine + datasource);
            }
            //get directiry of file and its filename
            FileInfo info = new FileInfo(datasource);
            // The driver treats the directory as the database and each file in it as a table, so
            // only the directory goes into SourceDB; DELETED=YES leaves out rows flagged as
            // deleted.
            return @"Driver={Microsoft dBase Driver (*.dbf)};SourceType=DBF;SourceDB=" + info.DirectoryName +   @"\;Exclusive=No; Collate=Machine;NULL=NO;DELETED=YES;BACKGROUNDFETCH=NO;";
        }
        private static DataTable GetData(string datasource)
        {
            //check there is a connectionstring
            if (connectionString == null)
            {
                throw new System.Exception("Error no connectionstring to file.");
            }
            using (OdbcConnection conn = new OdbcConnection(connectionString))
            {
                try
                {
                    DataTable tmpTable = new DataTable();
                    FileInfo info = new FileInfo(datasource);
                    // Brackets are refused because the file name is wrapped in brackets in the
                    // SELECT below.
                    if (info.Name.IndexOfAny(new[] { '[', ']' }) >= 0)
                    {
                        throw new FileLoadException("The file name cannot contain brackets:" + Environment.NewLine + datasource);
                    }
                    conn.Open();
                    OdbcCommand cmd = conn.CreateCommand();
                    cmd.CommandText = "SELECT * FROM [" + info.Name + "]";
                    // The file is loaded into a temporary table first, so its columns are known
                    // before dt is built.
                    tmpTable.Load(cmd.ExecuteReader());
                    //call the bulder builder
                    CreateTable(tmpTable);
                    foreach (DataRow dr in tmpTable.Rows)
                    {
                        dt.ImportRow(dr);
                    }
                    return dt;
                }
                catch (OdbcException odbcex)
                {
                    // Only ODBC errors are rewrapped, keeping just the message; other exceptions
                    // pass through unchanged.
                    throw new Exception("ODBCException: " + odbcex.Message);
                }
                finally
                {
                    //close connection
                    conn.Close();
                }
            }
        }
        /// <summary>
        /// Example: source columns ID (integer) and NAME give dt two string columns and a first row
        /// "ID","NAME", ahead of the data rows.
        /// </summary>
        private static void CreateTable(DataTable tmpTable)
        {
            //use linq to recreate the table..
            foreach (DataColumn dc in tmpTable.Columns.Cast<DataColumn>().Select(dc =>
                new DataColumn()
                {
                    DataType = Type.GetType("System.String"),
                    ColumnName = dc.ColumnName
                }
                )) { dt.Columns.Add(dc); }
            //insert the column nameas
            DataRow dr = dt.NewRow();
            for (int i = 0; i < dt.Columns.Count; i++)
            {
                dr[i] = dt.Columns[i].ColumnName;
            }
            //insert row
            dt.Rows.Add(dr);
        }
        #endregion
    }
}
