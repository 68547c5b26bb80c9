// Stands in for SQL Server Compact's SqlCeEngine (System.Data.SqlServerCe): CreateDatabase makes the file that the
// connection string's "Data Source" names as an empty SQLite database (see SqlCeConnection for the path and the
// ignored password and size settings).
using System.Data.SQLite;
using System.IO;

namespace System.Data.SqlServerCe
{
    public sealed partial class SqlCeEngine : IDisposable
    {
        private readonly string _connectionString;

        public SqlCeEngine(string connectionString)
        {
            _connectionString = connectionString ?? "";
        }

        public void CreateDatabase()
        {
            string source = SqlCeConnection.ValueOf(_connectionString, "Data Source");
            if (source.Length == 0) throw new ArgumentException("The connection string names no Data Source.");
            string path = SqlCeConnection.FilePath(source);
            if (File.Exists(path)) throw new IOException("The database file already exists: " + source);
            SQLiteConnection.CreateFile(path);
        }

        public void Dispose() { }
    }
}
