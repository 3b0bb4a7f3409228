// Stand-in for the Jet side of System.Data.OleDb (the Microsoft.Jet.OLEDB.4.0 provider), which
// cannot be had here: the members that OLEDB2SQLCE calls, over a SQLite file (Mono.Data.Sqlite on
// the system's libsqlite3). The Access file named by Data Source is a SQLite file. Compiled into
// the program, these types are the ones it uses rather than the framework's.
using System;
using System.Data;
using System.Data.SqlServerCe;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbConnection : IDisposable
    {
        internal readonly SqliteConnection Sqlite;

        public OleDbConnection(string connectionString)
        {
            Sqlite = new SqliteConnection(SqlCeConnection.SqliteConnectionString(connectionString));
        }

        public void Open() { Sqlite.Open(); }

        public void Close() { Sqlite.Close(); }

        public void Dispose() { Sqlite.Dispose(); }
    }

    public class OleDbDataAdapter : IDisposable
    {
        private readonly SqliteDataAdapter adapter;

        public OleDbDataAdapter(string selectCommandText, OleDbConnection connection)
        {
            adapter = new SqliteDataAdapter(selectCommandText, connection.Sqlite);
        }

        public int Fill(DataSet dataSet) { return adapter.Fill(dataSet); }

        public void Dispose() { adapter.Dispose(); }
    }
}
