// Stands in for SQL Server Compact's SqlCeTransaction (System.Data.SqlServerCe): one of the transactions that share
// the connection's SQLite transaction (see SqlCeConnection). Commit or Rollback ends that SQLite transaction; a
// transaction whose shared one was already ended by another has nothing left to end.
using System.Data.Common;

namespace System.Data.SqlServerCe
{
    public sealed partial class SqlCeTransaction : DbTransaction
    {
        private readonly SqlCeConnection _connection;
        private readonly SharedTransaction _shared;
        private readonly IsolationLevel _isolationLevel;
        private bool _completed;

        internal SqlCeTransaction(SqlCeConnection connection, SharedTransaction shared, IsolationLevel isolationLevel)
        {
            _connection = connection;
            _shared = shared;
            _isolationLevel = isolationLevel;
        }

        protected override DbConnection DbConnection => _completed ? null : _connection;

        public override IsolationLevel IsolationLevel => _isolationLevel;

        public override void Commit() => End(commit: true);

        public override void Rollback() => End(commit: false);

        private void End(bool commit)
        {
            if (_completed) throw new InvalidOperationException("This SqlCeTransaction has completed; it is no longer usable.");
            _completed = true;
            if (_shared.Ended) return;
            _shared.Ended = true;
            if (_shared.Sqlite == null) return;   // nothing was written in it
            if (commit) _shared.Sqlite.Commit(); else _shared.Sqlite.Rollback();
            _shared.Sqlite.Dispose();
        }
    }
}
