// Stand-in for System.Data.OleDb (Mono's classes throw NotImplementedException): the members that the
// parts call, for the Jet provider's dBASE folders and Excel workbooks. A part compiles this file into
// its own assembly, where these types win over the framework's; TableStore.cs does the work.
using System;
using System.Data;
using System.Data.Common;
using DataProviders;

namespace System.Data.OleDb
{
    internal sealed class OleDbConnection : StoreConnection
    {
        public OleDbConnection() { }
        public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

        protected override bool Odbc => false;
        protected override Exception ProviderError(string message) => new OleDbException(message);

        /// <summary>The tables (OleDbSchemaGuid.Tables): one row per table, its name in TABLE_NAME.</summary>
        public DataTable GetOleDbSchemaTable(Guid schema, object[] restrictions)
        {
            var t = new DataTable("Tables");
            foreach (string c in new[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE" }) t.Columns.Add(c);
            foreach (string name in OpenStore().TableNames()) t.Rows.Add(null, null, name, "TABLE");
            return t;
        }
    }

    internal sealed class OleDbCommand
    {
        public OleDbCommand() { }
        public OleDbCommand(string cmdText, OleDbConnection connection) { CommandText = cmdText; Connection = connection; }

        public OleDbConnection Connection { get; set; }
        public string CommandText { get; set; }

        public int ExecuteNonQuery() => Connection.Run(() => Connection.OpenStore().Execute(CommandText));
    }

    internal sealed class OleDbDataAdapter
    {
        readonly OleDbCommand select;

        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
        {
            select = new OleDbCommand(selectCommandText, selectConnection);
        }

        /// <summary>Adds the rows that the select command returns (and their columns) to dataTable.</summary>
        public int Fill(DataTable dataTable)
        {
            DataTable rows = select.Connection.Run(() => select.Connection.OpenStore().Query(select.CommandText));
            dataTable.Load(rows.CreateDataReader());
            return rows.Rows.Count;
        }
    }

    internal sealed class OleDbConnectionStringBuilder : DbConnectionStringBuilder
    {
        public string Provider
        {
            get => TryGetValue("Provider", out object v) ? (string)v : "";
            set => this["Provider"] = value;
        }

        public string DataSource
        {
            get => TryGetValue("Data Source", out object v) ? (string)v : "";
            set => this["Data Source"] = value;
        }
    }

    internal static class OleDbSchemaGuid
    {
        public static readonly Guid Tables = new Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d");
    }

    internal sealed class OleDbException : DbException
    {
        internal OleDbException(string message) : base(message) { }
    }
}
