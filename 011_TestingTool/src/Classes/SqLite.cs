using System;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace TestingTool.Classes
{
    public class SqLite
    {
        private readonly string connectionstring;
        /// <summary>
        /// Settings rows are keyed by the executing module's file name, so programs sharing one
        /// database keep separate settings.
        /// </summary>
        private readonly string applicationName = Assembly.GetExecutingAssembly().ManifestModule.Name;
        private ListView listview;
        private SQLiteConnection connection;

        /// <summary>
        /// Opens at once, so a bad path fails here rather than on the first query. For example,
        /// C:\t\tool.db gives "Data Source=C:\t\tool.db".
        /// </summary>
        public SqLite(string databaseLocation)
        {
            if (null == databaseLocation) throw new ArgumentNullException("databaseLocation");
            connectionstring = "Data Source=" + databaseLocation;
            OpenConnection();
        }

        /// <summary>
        ///     Destructor
        /// </summary>
        ~SqLite()
        {
            // The finalizer also runs when the constructor threw before connection was assigned,
            // hence the null check.
            if (connection == null) return;
            if (connection.State != ConnectionState.Closed)
            {
                connection.Close();
            }
            connection.Dispose();
        }

        /// <summary>
        /// Must be set before RefreshScriptFiles. When it is null, Directory.Exists returns false
        /// and the folder message shows an empty name.
        /// </summary>
        public string WorkingFolder { get; set; }

        /// <summary>
        ///     Reads all script files and adds the ones that aren't already in the list to the list. It also removes
        ///     scripts that don't exist anymore or begin with an underscore from the list and the database.
        /// </summary>
        /// <param name="listview1">The available scripts container.</param>
        public string RefreshScriptFiles(ListView listview1)
        {
            // Kept in a field because AddFileToDatabase and RemoveMissingScripts take no list
            // argument.
            listview = listview1;
            if (!Directory.Exists(WorkingFolder))
            {
                MessageBox.Show("The folder " + WorkingFolder + " does not exists.");
                return "The working folder does not exists";
            }

            // Only top-level .cs and .vb files count, matched case-insensitively, so Test.CS is
            // included; names starting with "_" are left out. Subfolders are not scanned.
            int scriptsAdded = Directory.GetFiles(WorkingFolder)
                .Where(file => (string.Compare(Path.GetExtension(file), ".cs", true) == 0 ||
                                string.Compare(Path.GetExtension(file), ".vb", true) == 0) &&
                               !Path.GetFileName(file).StartsWith("_"))
                .Sum(file => AddFileToDatabase(file));

            int scriptsRemoved = RemoveMissingScripts();
            string addedMessage = "No scripts added";
            string removedMessage = "No scripts removed";
            if (scriptsAdded > 0)
            {
                addedMessage = scriptsAdded + " new scripts added.";
            }
            if (scriptsRemoved > 0)
            {
                removedMessage = scriptsRemoved + " scripts removed.";
            }

            // The two messages are joined with "|", e.g. "3 new scripts added.|No scripts
            // removed".
            return addedMessage + "|" + removedMessage;
        }

        /// <summary>
        ///     Reads a DataTable from the database.
        /// </summary>
        /// <param name="sql">The SQL query</param>
        /// <returns>The DataTable.</returns>
        public DataTable GetDataTable(string sql)
        {
            var dataTable = new DataTable();
            try
            {
                // OpenConnection returns true or throws, so a failed open surfaces through the
                // catch blocks below.
                if (connection.State != ConnectionState.Open && !OpenConnection())
                    throw new SQLiteException("Cannot open SQLite db for this query: " + sql);

                using (var mycommand = new SQLiteCommand(connection))
                {
                    mycommand.CommandText = sql;
                    var reader = mycommand.ExecuteReader();
                    dataTable.Load(reader);
                    reader.Close();
                }
            }
            catch (SQLiteException sqlite)
            {
                MessageBox.Show(string.Format("SQLite throws an exception with this sql statement: {0}\r\n{1}",
                    sql, sqlite));
            }
            catch (Exception ex)
            {
                MessageBox.Show("Something went wrong in GetDataTable: " + ex);
            }
            // Errors are shown to the user and the empty table is still returned, so callers can't
            // tell a failure from no rows.
            return dataTable;
        }

        /// <summary>
        ///     Run anything against the database as long as it's not a select sql.
        /// </summary>
        /// <param name="sql">The SQL string.</param>
        /// <returns>The number of affected rows.</returns>
        public int RunDbQuery(string sql)
        {
            return RunDbQuery(sql, new SQLiteParameter[0]);
        }

        /// <summary>
        ///     Writes a setting to the database.
        /// </summary>
        /// <param name="name">The setting name.</param>
        /// <param name="value">The setting value.</param>
        public void WriteSetting(string name, string value)
        {
            if (string.IsNullOrEmpty(name))
            {
                return;
            }
            // An empty value is never stored, so a setting can't be cleared to empty through this
            // method.
            if (string.IsNullOrEmpty(value))
            {
                return;
            }

            string sql = "select Value from Settings where Name=@name and Application=@application";
            try
            {
                object single = ExecuteScalar(sql, new SQLiteParameter("@name", name),
                    new SQLiteParameter("@application", applicationName));
                // ExecuteScalar yields null when no row matches, so the first write inserts and
                // later writes update.
                if (single == null)
                {
                    sql = "insert into Settings (Application, Name, Value) values (@application, @name, @value)";
                }
                else
                {
                    sql = "update Settings set Value=@value where Application=@application and Name=@name";
                }
                if (connection.State != ConnectionState.Open && !OpenConnection())
                    throw new SQLiteException("Cannot open SQLite db for this query: " + sql);

                using (var mycommand = new SQLiteCommand(connection))
                {
                    mycommand.CommandText = sql;
                    // Both statements are bound with the same three parameter names.
                    mycommand.Parameters.AddWithValue("@application", applicationName);
                    mycommand.Parameters.AddWithValue("@name", name);
                    mycommand.Parameters.AddWithValue("@value", value);
                    mycommand.ExecuteNonQuery();
                }
            }
            catch (SQLiteException sqlite)
            {
                MessageBox.Show(string.Format("SQLite throws an exception with this sql statement: {0}\r\n{1}",
                    sql, sqlite));
            }
            catch (Exception ex)
            {
                MessageBox.Show("Something went wrong in WriteSetting: " + ex);
            }
        }

        /// <summary>
        ///     Reads a setting from the database.
        /// </summary>
        /// <param name="name">The setting name.</param>
        /// <param name="defaultValue">A default value in case the setting could not be found.</param>
        /// <returns>The setting value or defaultValue if the setting wasn't found.</returns>
        public string ReadSetting(string name, string defaultValue)
        {
            // An empty name returns null, not defaultValue.
            if (string.IsNullOrEmpty(name)) return null;

            string sql = "select Value from Settings where Name=@name and Application=@application";
            try
            {
                object value = ExecuteScalar(sql, new SQLiteParameter("@name", name),
                    new SQLiteParameter("@application", applicationName));
                // A stored NULL comes back as DBNull rather than null, so it does not fall back to
                // defaultValue.
                return null == value ? defaultValue : value.ToString();
            }
            catch (SQLiteException sqlite)
            {
                MessageBox.Show(string.Format("SQLite throws an exception with this sql statement: {0}\r\n{1}",
                    sql, sqlite));
            }
            catch (Exception ex)
            {
                MessageBox.Show("Something went wrong in ReadSetting: " + ex);
            }
            // ExecuteScalar shows its own errors and returns null, which yields defaultValue. Null
            // is returned only for failures caught here.
            return null;
        }

        /// <summary>
        ///     Run anything against the database as long as it's not a select sql, with the given parameters.
        /// </summary>
        /// <param name="sql">The SQL string.</param>
        /// <param name="parameters">The values referenced by the SQL string.</param>
        /// <returns>The number of affected rows.</returns>
        private int RunDbQuery(string sql, params SQLiteParameter[] parameters)
        {
            // -1 marks a failed statement, distinct from 0 affected rows.
            int affectedRows = -1;
            try
            {
                if (connection.State != ConnectionState.Open && !OpenConnection())
                    throw new SQLiteException("Cannot open SQLite db for this query: " + sql);

                using (var mycommand = new SQLiteCommand(connection))
                {
                    mycommand.CommandText = sql;
                    mycommand.Parameters.AddRange(parameters);
                    affectedRows = mycommand.ExecuteNonQuery();
                }
            }
            catch (SQLiteException sqlite)
            {
                MessageBox.Show(string.Format("SQLite throws an exception with this sql statement: {0}\r\n{1}",
                    sql, sqlite));
            }
            catch (Exception ex)
            {
                MessageBox.Show("Something went wrong in RunDBQuery: " + ex);
            }
            return affectedRows;
        }

        /// <summary>
        ///     Open a connection to the connectionstring.
        /// </summary>
        /// <returns>True on success, false if not.</returns>
        private bool OpenConnection()
        {
            // A new connection object replaces the field each time the current one isn't open.
            connection = new SQLiteConnection(connectionstring);
            connection.Open();
            if (connection.State != ConnectionState.Open)
            {
                throw new SQLiteException("Cannot open database: " + connectionstring);
            }
            return true;
        }

        /// <summary>
        ///     Adds a script file name to the list and stores it in the database if it's not already in the list.
        /// </summary>
        /// <param name="fullFilePath">The file name to add.</param>
        /// <returns>1 if the script file name is a new one, otherwise 0.</returns>
        private int AddFileToDatabase(string fullFilePath)
        {
            // A file deleted between the directory listing and this check is skipped.
            if (!File.Exists(fullFilePath)) return 0;

            string filename = Path.GetFileName(fullFilePath);
            // Duplicates in the list are detected from its items.
            if (listview.Items.ContainsKey(filename)) return 0;

            // Column 0 stays blank. The file name is the item's key and goes in column 1, which
            // RemoveMissingScripts reads back, and columns 2 and 3 start empty. The item is added
            // whole, since a sorted list compares it on Add.
            listview.Items.Add(new ListViewItem(new[] { string.Empty, filename, string.Empty, string.Empty }) { Name = filename });
            // Visible is stored as the text '1'. The list starts empty on each start, so a file
            // the table already holds is not inserted again.
            RunDbQuery("insert into Files (Filename, Visible) select @filename, '1' where not exists (select 1 from Files where Filename = @filename)",
                new SQLiteParameter("@filename", filename));
            return 1;
        }

        /// <summary>
        ///     Removes scripts from the scripts list and the database if the scripts don't exist anymore or if the script
        ///     file name begins with an underscore.
        /// </summary>
        /// <returns>The number of removed scripts.</returns>
        private int RemoveMissingScripts()
        {
            int removed = 0;
            // Iterates backwards so removing item i doesn't shift the indexes still to be visited.
            for (int i = listview.Items.Count - 1; i >= 0; i--)
            {
                string filename = listview.Items[i].SubItems[1].Text;
                // Names starting with "_" are dropped even when the file exists, which hides a
                // script without deleting it.
                if (!File.Exists(Path.Combine(WorkingFolder, filename)) || filename.StartsWith("_"))
                {
                    listview.Items[i].Remove();
                    ++removed;
                    RunDbQuery("delete from Files where Filename = @filename",
                        new SQLiteParameter("@filename", filename));
                }
            }
            return removed;
        }

        /// <summary>
        ///     Read a single value using the provided sql.
        /// </summary>
        /// <param name="sql">A SQL statement.</param>
        /// <param name="parameters">The values referenced by the SQL statement.</param>
        /// <returns>The value, or null if nothing was found or something went wrong.</returns>
        private object ExecuteScalar(string sql, params SQLiteParameter[] parameters)
        {
            // Empty SQL returns null, the same as a query with no matching row.
            if (string.IsNullOrEmpty(sql)) return null;

            object value = null;
            try
            {
                if (connection.State != ConnectionState.Open && !OpenConnection())
                    throw new SQLiteException("Cannot open SQLite db for this query: " + sql);

                using (var mycommand = new SQLiteCommand(connection))
                {
                    mycommand.CommandText = sql;
                    mycommand.Parameters.AddRange(parameters);
                    // Returns the first column of the first row, or null when there are no rows.
                    value = mycommand.ExecuteScalar();
                }
            }
            catch (SQLiteException sqlite)
            {
                MessageBox.Show(string.Format("SQLite throws an exception with this sql statement: {0}\r\n{1}",
                    sql, sqlite));
            }
            catch (Exception ex)
            {
                MessageBox.Show("Something went wrong in ReadSetting: " + ex);
            }
            return value;
        }
    }
}
