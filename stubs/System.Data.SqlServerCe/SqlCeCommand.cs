// Stands in for SQL Server Compact's SqlCeCommand (System.Data.SqlServerCe). Its SQL is put into SQLite's dialect
// (SqlCeDialect) and run by System.Data.SQLite on the connection's SQLite file, inside the connection's open
// transaction (see SqlCeConnection), with the parameters bound by name. Readers are SQLite's own.
using System.Data.Common;
using System.Data.SQLite;

namespace System.Data.SqlServerCe
{
    public sealed partial class SqlCeCommand : DbCommand
    {
        private readonly SqlCeParameterCollection _parameters = new SqlCeParameterCollection();
        private SQLiteCommand _sqlite;

        public SqlCeCommand() { }

        public SqlCeCommand(string commandText, SqlCeConnection connection)
        {
            CommandText = commandText;
            Connection = connection;
        }

        public override string CommandText { get; set; } = "";
        public override int CommandTimeout { get; set; }
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }

        public new SqlCeConnection Connection { get; set; }

        public new SqlCeTransaction Transaction { get; set; }

        public new SqlCeParameterCollection Parameters => _parameters;

        protected override DbConnection DbConnection
        {
            get => Connection;
            set => Connection = (SqlCeConnection)value;
        }

        protected override DbTransaction DbTransaction
        {
            get => Transaction;
            set => Transaction = (SqlCeTransaction)value;
        }

        protected override DbParameterCollection DbParameterCollection => _parameters;

        public override int ExecuteNonQuery()
        {
            if (SqlCeDialect.IsColumnChange(CommandText, out var change))
            {
                change.Apply(Connection.Sqlite, Connection.TransactionFor(writes: true));
                return -1;
            }
            return Prepared().ExecuteNonQuery();
        }

        public override object ExecuteScalar() => Prepared().ExecuteScalar();

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => Prepared().ExecuteReader(behavior);

        public override void Prepare() { }

        public override void Cancel() => _sqlite?.Cancel();

        protected override DbParameter CreateDbParameter() => throw new NotSupportedException();

        protected override void Dispose(bool disposing)
        {
            if (disposing) _sqlite?.Dispose();
            _sqlite = null;
            base.Dispose(disposing);
        }

        /// <summary>The SQLite command for this statement, in the dialect and with the parameters of now.</summary>
        private SQLiteCommand Prepared()
        {
            if (Connection == null) throw new InvalidOperationException("The command has no connection.");
            if (CommandType != CommandType.Text) throw new NotSupportedException("SQL Server Compact runs text commands only.");
            string sql = SqlCeDialect.Translate(CommandText);
            if (_sqlite == null) _sqlite = new SQLiteCommand();
            _sqlite.Connection = Connection.Sqlite;
            _sqlite.Transaction = Connection.TransactionFor(SqlCeDialect.Writes(sql));
            _sqlite.CommandText = sql;
            _sqlite.Parameters.Clear();
            foreach (SqlCeParameter p in _parameters)
            {
                string name = p.ParameterName.StartsWith("@") ? p.ParameterName : "@" + p.ParameterName;
                _sqlite.Parameters.AddWithValue(name, p.Value ?? DBNull.Value);
            }
            return _sqlite;
        }
    }
}
