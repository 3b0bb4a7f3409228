// Stand-in for SQL Server Compact's ADO.NET provider (System.Data.SqlServerCe), which cannot be had
// here: the members that OLEDB2SQLCE calls, over a SQLite file (Mono.Data.Sqlite on the system's
// libsqlite3). The Compact database named by Data Source is a SQLite file.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public class SqlCeConnection : IDisposable
    {
        internal readonly SqliteConnection Sqlite;

        public SqlCeConnection(string connectionString)
        {
            Sqlite = new SqliteConnection(SqliteConnectionString(connectionString));
        }

        /// <summary>
        /// Keeps only the Data Source, the file that both providers open; no ambient transaction
        /// is joined.
        /// </summary>
        internal static string SqliteConnectionString(string connectionString)
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            // Only Data Source is kept, so any other keyword of the connection string, such as
            // Password, is dropped here, whereas SQL Server Compact applies it.
            return "Data Source=" + builder["Data Source"] + ";FailIfMissing=True;Enlist=N";
        }

        public void Open() { Sqlite.Open(); }

        public void Close() { Sqlite.Close(); }

        public void Dispose() { Sqlite.Dispose(); }

        public SqlCeCommand CreateCommand() { return new SqlCeCommand(this); }
    }

    public class SqlCeCommand : IDisposable
    {
        private readonly SqliteCommand command;

        internal SqlCeCommand(SqlCeConnection connection)
        {
            command = connection.Sqlite.CreateCommand();
            Parameters = new SqlCeParameterCollection();
        }

        public string CommandText
        {
            get { return command.CommandText; }
            set { command.CommandText = value; }
        }

        public SqlCeParameterCollection Parameters { get; private set; }

        public void Prepare() { command.Prepare(); }

        /// <summary>Binds each parameter's current value, then runs the command.</summary>
        public int ExecuteNonQuery()
        {
            command.Parameters.Clear();
            foreach (SqlCeParameter parameter in Parameters)
            {
                // Only the name, value and source version reach SQLite, so SqlDbType goes unused
                // and SQLite stores the value with its own typing; SQL Server Compact converts the
                // value to the parameter's declared type.
                command.Parameters.Add(new SqliteParameter(parameter.ParameterName, parameter.BoundValue()) { SourceVersion = parameter.SourceVersion });
            }
            return command.ExecuteNonQuery();
        }

        public void Dispose() { command.Dispose(); }
    }

    public class SqlCeParameterCollection : List<SqlCeParameter>
    {
        public SqlCeParameter Add(string parameterName, SqlDbType type)
        {
            return Add(parameterName, type, 0);
        }

        public SqlCeParameter Add(string parameterName, SqlDbType type, int size)
        {
            var parameter = new SqlCeParameter(parameterName, type, size);
            Add(parameter);
            return parameter;
        }

        public SqlCeParameter this[string parameterName]
        {
            get
            {
                SqlCeParameter parameter = Find(p => p.ParameterName == parameterName);
                if (parameter == null)
                    throw new IndexOutOfRangeException("No parameter named " + parameterName);
                return parameter;
            }
        }
    }

    public class SqlCeParameter
    {
        public SqlCeParameter(string parameterName, SqlDbType type, int size)
        {
            ParameterName = parameterName;
            SqlDbType = type;
            Size = size;
        }

        public string ParameterName { get; private set; }
        public SqlDbType SqlDbType { get; private set; }
        public int Size { get; private set; }
        public DataRowVersion SourceVersion { get; set; }
        public object Value { get; set; }

        /// <summary>The value as the column receives it: text longer than a sized parameter is cut to its size.</summary>
        internal object BoundValue()
        {
            string text = Value as string;
            if (text != null && Size > 0 && text.Length > Size)
                return text.Substring(0, Size);
            return Value ?? DBNull.Value;
        }
    }

    public class SqlCeDataAdapter : IDisposable
    {
        private readonly SqliteDataAdapter adapter;

        public SqlCeDataAdapter(string selectCommandText, SqlCeConnection connection)
        {
            adapter = new SqliteDataAdapter(selectCommandText, connection.Sqlite);
        }

        public int Fill(DataSet dataSet) { return adapter.Fill(dataSet); }

        public void Dispose() { adapter.Dispose(); }
    }
}
