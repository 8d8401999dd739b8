// Stand-in for SQL Server's System.Data.SqlClient (connection, command, reader, parameters,
// transaction, connection-string builder) and System.Data.ConnectionState. SQL Server can't be had
// here: the SQL is handed to SQLite through Mono's Mono.Data.Sqlite, which does the real work.
// A server ("Data Source") is a folder; each database ("Initial Catalog") is the file <catalog>.db in it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data
{
    public enum ConnectionState { Closed = 0, Open = 1, Connecting = 2, Executing = 4, Fetching = 8, Broken = 16 }
}

namespace System.Data.SqlClient
{
    public sealed class SqlConnectionStringBuilder
    {
        readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public SqlConnectionStringBuilder() { }

        public SqlConnectionStringBuilder(string connectionString) { ConnectionString = connectionString; }

        string Get(string key) { string v; return values.TryGetValue(key, out v) ? v : ""; }

        void Set(string key, string value) { values[key] = value ?? ""; }

        public string ApplicationName { get { return Get("Application Name"); } set { Set("Application Name", value); } }
        public int ConnectTimeout { get { int t; return int.TryParse(Get("Connect Timeout"), out t) ? t : 15; } set { Set("Connect Timeout", value.ToString()); } }
        public string DataSource { get { return Get("Data Source"); } set { Set("Data Source", value); } }
        public string InitialCatalog { get { return Get("Initial Catalog"); } set { Set("Initial Catalog", value); } }
        public bool IntegratedSecurity { get { return string.Equals(Get("Integrated Security"), "True", StringComparison.OrdinalIgnoreCase); } set { Set("Integrated Security", value ? "True" : "False"); } }
        public string UserID { get { return Get("User ID"); } set { Set("User ID", value); } }
        public string Password { get { return Get("Password"); } set { Set("Password", value); } }

        public string ConnectionString
        {
            get
            {
                var parts = new List<string>();
                foreach (var kv in values) parts.Add(kv.Key + "=" + kv.Value);
                return string.Join(";", parts);
            }
            set
            {
                // Text without "=" is dropped and any key is kept, unlike SqlClient's builder,
                // which throws on unknown keywords and malformed text.
                values.Clear();
                foreach (var part in (value ?? "").Split(';'))
                {
                    int eq = part.IndexOf('=');
                    if (eq > 0) values[part.Substring(0, eq).Trim()] = part.Substring(eq + 1).Trim();
                }
            }
        }
    }

    public class SqlException : Exception
    {
        /// <summary>
        /// User code can build this SqlException, which has no Number or Errors; SqlClient's has no
        /// public constructor.
        /// </summary>
        public SqlException(string message, Exception inner) : base(message, inner) { }
    }

    public sealed class SqlConnection : IDisposable
    {
        internal SqliteConnection Inner;
        string database = "";

        public SqlConnection() { }

        public SqlConnection(string connectionString) { ConnectionString = connectionString; }

        public string ConnectionString { get; set; }

        public string Database { get { return database; } }

        public ConnectionState State
        {
            get { return Inner != null && (int)Inner.State == (int)ConnectionState.Open ? ConnectionState.Open : ConnectionState.Closed; }
        }

        public void Open()
        {
            var b = new SqlConnectionStringBuilder(ConnectionString);
            database = b.InitialCatalog;
            // Opening reads a SQLite file and needs no login, unlike SqlClient, which connects to
            // a server and checks credentials.
            string file = Path.Combine(b.DataSource, b.InitialCatalog + ".db");
            if (!File.Exists(file))
                throw new SqlException("Cannot open database \"" + b.InitialCatalog + "\" requested by the login (no file " + file + ")", null);
            Inner = new SqliteConnection("Data Source=" + file + ";FailIfMissing=True;Default Timeout=" + Math.Max(b.ConnectTimeout, 30));
            Inner.Open();
        }

        public void Close() { if (Inner != null) Inner.Close(); }

        public void Dispose() { if (Inner != null) { Inner.Dispose(); Inner = null; } }

        public SqlCommand CreateCommand() { return new SqlCommand(null, this); }

        /// <summary>
        /// On a connection that is not open this throws NullReferenceException, unlike SqlClient,
        /// which throws InvalidOperationException.
        /// </summary>
        public SqlTransaction BeginTransaction() { return new SqlTransaction(this, Inner.BeginTransaction()); }

        /// <summary>
        /// The name is ignored here, unlike SqlClient, which passes it to the server.
        /// </summary>
        public SqlTransaction BeginTransaction(string transactionName) { return BeginTransaction(); }
    }

    public sealed class SqlTransaction : IDisposable
    {
        internal readonly SqliteTransaction Inner;

        internal SqlTransaction(SqlConnection connection, SqliteTransaction inner) { Connection = connection; Inner = inner; }

        public SqlConnection Connection { get; private set; }

        public void Commit() { Inner.Commit(); }

        public void Rollback() { Inner.Rollback(); }

        public void Dispose() { Inner.Dispose(); }
    }

    public sealed class SqlParameter
    {
        public SqlParameter() { }

        public SqlParameter(string parameterName, object value) { ParameterName = parameterName; Value = value; }

        public string ParameterName { get; set; }
        public object Value { get; set; }
        public int Size { get; set; }
        public bool IsNullable { get; set; }

        // As SQL Server's client does, a string longer than Size is cut to Size when sent, and a
        // parameter whose Value is null (not DBNull) counts as not supplied, so the query fails.
        internal object BoundValue
        {
            get
            {
                if (Value == null) throw new SqlException("The parameterized query expects the parameter '" + ParameterName + "', which was not supplied.", null);
                var s = Value as string;
                if (s != null && Size > 0 && s.Length > Size) return s.Substring(0, Size);
                return Value;
            }
        }
    }

    public sealed class SqlParameterCollection : IEnumerable
    {
        readonly List<SqlParameter> list = new List<SqlParameter>();

        public SqlParameter Add(SqlParameter value) { list.Add(value); return value; }

        public SqlParameter AddWithValue(string parameterName, object value) { return Add(new SqlParameter(parameterName, value)); }

        public void Clear() { list.Clear(); }

        public int Count { get { return list.Count; } }

        /// <summary>
        /// A name not found gives null and names match case-sensitively, unlike SqlClient, which
        /// matches without case and throws IndexOutOfRangeException.
        /// </summary>
        public SqlParameter this[string parameterName] { get { return list.Find(p => p.ParameterName == parameterName); } }

        public SqlParameter this[int index] { get { return list[index]; } }

        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public sealed class SqlCommand : IDisposable
    {
        // SQL Server's default schema qualifier; SQLite has one schema per database file.
        static readonly Regex DboPrefix = new Regex(@"(\[dbo\]|\bdbo)\.", RegexOptions.IgnoreCase);

        public SqlCommand() : this(null, null) { }

        public SqlCommand(string commandText) : this(commandText, null) { }

        public SqlCommand(string commandText, SqlConnection connection) { CommandText = commandText; Connection = connection; Parameters = new SqlParameterCollection(); }

        public SqlCommand(string commandText, SqlConnection connection, SqlTransaction transaction) : this(commandText, connection) { Transaction = transaction; }

        public string CommandText { get; set; }
        public SqlConnection Connection { get; set; }
        public SqlTransaction Transaction { get; set; }
        public SqlParameterCollection Parameters { get; private set; }
        /// <summary>
        /// CommandTimeout is never applied here, unlike SqlClient, which aborts a command running
        /// past it (default 30 seconds).
        /// </summary>
        public int CommandTimeout { get; set; }

        SqliteCommand Build()
        {
            if (Connection == null || Connection.Inner == null) throw new InvalidOperationException("ExecuteReader requires an open and available Connection.");
            var cmd = Connection.Inner.CreateCommand();
            cmd.CommandText = DboPrefix.Replace(CommandText ?? "", "");
            // Unlike SqlClient, nothing checks that Transaction is set when the connection has a
            // pending one, or that it belongs to this connection.
            if (Transaction != null) cmd.Transaction = Transaction.Inner;
            foreach (SqlParameter p in Parameters)
                cmd.Parameters.Add(new SqliteParameter(p.ParameterName, p.BoundValue));
            return cmd;
        }

        public int ExecuteNonQuery() { using (var cmd = Build()) return cmd.ExecuteNonQuery(); }

        public object ExecuteScalar() { using (var cmd = Build()) return cmd.ExecuteScalar(); }

        public SqlDataReader ExecuteReader() { var cmd = Build(); return new SqlDataReader(cmd, cmd.ExecuteReader()); }

        public void Dispose() { }
    }

    public sealed class SqlDataReader : IDisposable
    {
        readonly SqliteCommand cmd;
        readonly SqliteDataReader inner;

        internal SqlDataReader(SqliteCommand cmd, SqliteDataReader inner) { this.cmd = cmd; this.inner = inner; }

        bool onRow;

        public bool Read() { return onRow = inner.Read(); }

        public bool HasRows { get { return inner.HasRows; } }

        public int FieldCount { get { return inner.FieldCount; } }

        // As SQL Server's reader does, reading a column before Read() or after it returned false throws.
        SqliteDataReader Row { get { if (!onRow) throw new InvalidOperationException("Invalid attempt to read when no data is present."); return inner; } }

        public object this[string name] { get { return Row[name]; } }

        public object this[int i] { get { return Row[i]; } }

        public bool IsDBNull(int i) { return Row.IsDBNull(i); }

        public void Close() { inner.Close(); }

        public void Dispose() { inner.Dispose(); cmd.Dispose(); }
    }
}
