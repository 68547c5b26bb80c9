// Stands in for SQL Server Compact's SqlCeDataAdapter (System.Data.SqlServerCe): ADO.NET's own DbDataAdapter over a
// SqlCeCommand, so Fill reads the rows that System.Data.SQLite returns.
using System.Data.Common;

namespace System.Data.SqlServerCe
{
    public sealed partial class SqlCeDataAdapter : DbDataAdapter
    {
        public SqlCeDataAdapter(SqlCeCommand selectCommand)
        {
            SelectCommand = selectCommand;
        }

        public SqlCeDataAdapter(string selectCommandText, SqlCeConnection selectConnection)
            : this(new SqlCeCommand(selectCommandText, selectConnection)) { }
    }
}
