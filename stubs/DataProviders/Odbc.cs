// Stand-in for System.Data.Odbc (no dBASE ODBC driver exists here): the members that the parts call,
// for the dBASE driver's folders of .dbf files. A part compiles this file into its own assembly,
// where these types win over the framework's; TableStore.cs does the work.
using System;
using System.Data;
using System.Data.Common;
using DataProviders;

namespace System.Data.Odbc
{
    internal sealed class OdbcConnection : StoreConnection
    {
        public OdbcConnection(string connectionString) { ConnectionString = connectionString; }

        protected override bool Odbc => true;
        protected override Exception ProviderError(string message) => new OdbcException(message);

        public OdbcCommand CreateCommand() => new OdbcCommand { Connection = this };
    }

    internal sealed class OdbcCommand
    {
        public OdbcConnection Connection { get; set; }
        public string CommandText { get; set; }

        public DbDataReader ExecuteReader() => Connection.Run(() => Connection.OpenStore().Query(CommandText).CreateDataReader());
    }

    internal sealed class OdbcException : DbException
    {
        internal OdbcException(string message) : base(message) { }
    }
}
