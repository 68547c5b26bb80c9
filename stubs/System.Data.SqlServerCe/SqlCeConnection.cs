// Stands in for SQL Server Compact's SqlCeConnection (System.Data.SqlServerCe), which is not to be had here.
// The work is handed on to System.Data.SQLite: the file that "Data Source" names (a .sdf, .cxt, ... path) is a SQLite
// database file. A backslash in the path is read as a folder separator. "Password", "Temp File Max Size" and
// "Max Database Size" are accepted and ignored: the SQLite files here are not encrypted and have no size cap.
//
// Transactions: SQL Server Compact runs transactions side by side on one connection; SQLite has one per connection.
// So every transaction begun on a connection while another is open joins it, and a command runs inside the open
// transaction whether or not its Transaction is set; the first Commit or Rollback of any of them ends it for all.
// A transaction takes its write lock only at its first statement that is not a query, so until then other
// connections to the same file can write, and queries see what they have committed (read committed).
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Linq;

namespace System.Data.SqlServerCe
{
    public sealed partial class SqlCeConnection : DbConnection
    {
        private string _connectionString = "";
        private SQLiteConnection _sqlite;
        // the transaction that the open SqlCeTransactions share; null where none is open
        private SharedTransaction _shared;

        public SqlCeConnection() { }

        public SqlCeConnection(string connectionString) { _connectionString = connectionString ?? ""; }

        /// <summary>As set; once the connection has been opened, without its password.</summary>
        public override string ConnectionString
        {
            get => _connectionString;
            set
            {
                if (State == ConnectionState.Open) throw new InvalidOperationException("The ConnectionString property cannot be set while the connection is open.");
                _connectionString = value ?? "";
            }
        }

        /// <summary>The file that "Data Source" names, as written.</summary>
        public override string DataSource => ValueOf(_connectionString, "Data Source");

        public override string Database => DataSource;

        public override string ServerVersion => _sqlite?.ServerVersion ?? "";

        public override ConnectionState State => _sqlite == null ? ConnectionState.Closed : ConnectionState.Open;

        public override void Open()
        {
            if (State == ConnectionState.Open) throw new InvalidOperationException("The connection is already open.");
            string source = DataSource;
            if (source.Length == 0) throw new ArgumentException("The connection string names no Data Source.");
            var cn = new SQLiteConnection(new SQLiteConnectionStringBuilder { DataSource = FilePath(source), FailIfMissing = true }.ToString());
            try
            {
                cn.Open();
                // SQLite reads a file lazily: read the schema now, so a file that is no database fails here, as on open
                using (var check = new SQLiteCommand("SELECT count(*) FROM sqlite_master", cn)) check.ExecuteScalar();
            }
            catch
            {
                cn.Dispose();
                throw;
            }
            _sqlite = cn;
            _connectionString = string.Join(";", _connectionString.Split(';').Where(p => !IsPasswordPart(p)));
        }

        public override void Close()
        {
            if (_sqlite == null) return;
            if (_shared != null) _shared.Ended = true;   // SQLite rolls back what was not committed
            _shared = null;
            _sqlite.Dispose();
            _sqlite = null;
        }

        public new SqlCeTransaction BeginTransaction() => (SqlCeTransaction)BeginDbTransaction(IsolationLevel.ReadCommitted);

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            if (_sqlite == null) throw new InvalidOperationException("BeginTransaction requires an open connection.");
            if (_shared == null || _shared.Ended) _shared = new SharedTransaction();
            return new SqlCeTransaction(this, _shared, isolationLevel);
        }

        protected override DbCommand CreateDbCommand() => new SqlCeCommand { Connection = this };

        public override void ChangeDatabase(string databaseName) => throw new NotSupportedException();

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        internal SQLiteConnection Sqlite => _sqlite ?? throw new InvalidOperationException("The connection is not open.");

        /// <summary>The SQLite transaction a statement runs in: begun at the first statement that writes.</summary>
        internal SQLiteTransaction TransactionFor(bool writes)
        {
            if (_shared == null || _shared.Ended) return null;
            if (_shared.Sqlite == null && writes) _shared.Sqlite = Sqlite.BeginTransaction();
            return _shared.Sqlite;
        }

        internal static string FilePath(string dataSource) =>
            Path.DirectorySeparatorChar == '/' ? dataSource.Replace('\\', '/') : dataSource;

        internal static string ValueOf(string connectionString, string key)
        {
            var b = new DbConnectionStringBuilder();
            try { b.ConnectionString = connectionString; }
            catch (ArgumentException) { return ""; }
            return b.TryGetValue(key, out object v) ? Convert.ToString(v).Trim() : "";
        }

        private static bool IsPasswordPart(string part)
        {
            int eq = part.IndexOf('=');
            string key = (eq < 0 ? part : part.Substring(0, eq)).Trim();
            return key.Equals("password", StringComparison.OrdinalIgnoreCase) || key.Equals("pwd", StringComparison.OrdinalIgnoreCase);
        }
    }

    internal sealed partial class SharedTransaction
    {
        internal SQLiteTransaction Sqlite;
        internal bool Ended;
    }
}
