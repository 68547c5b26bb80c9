// Part of the stand-in for SQL Server Compact (System.Data.SqlServerCe): puts the SQL Server Compact forms that the
// project's SQL uses, and that SQLite lacks, into SQLite's dialect before System.Data.SQLite runs them:
//   SELECT [DISTINCT] TOP (n) / TOP n ...      ->  SELECT [DISTINCT] ... LIMIT n   (at the end of that SELECT)
//   N'text'                                    ->  'text'
//   DELETE table ... / INSERT table ...        ->  DELETE FROM table ... / INSERT INTO table ...
//   INFORMATION_SCHEMA.TABLES / .COLUMNS       ->  the same rows read from sqlite_master (names compared without case)
//   ALTER TABLE t ALTER COLUMN c type          ->  the column's declared type changed in the schema
//   ALTER TABLE t ADD CONSTRAINT k DEFAULT v FOR c  ->  the column's default set in the schema
//   c type ... IDENTITY [(seed, step)] (a column) ->  c INTEGER ... PRIMARY KEY AUTOINCREMENT (SQLite numbers only
//                                                   such a column; the column's own PRIMARY KEY words fall away)
// The two ALTER forms edit the table's CREATE text the way SQLite documents for changes that leave the stored rows as
// they are (PRAGMA writable_schema, then schema_version + 1). SQLite keeps values as given, whatever a column's
// declared type; rows older than a column read its default. [brackets], "@name" parameters, ADD [COLUMN] and the
// SQL Server type names run in SQLite as written.
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Text;

namespace System.Data.SqlServerCe
{
    internal static partial class SqlCeDialect
    {
        private const string TablesView =
            "(SELECT name COLLATE NOCASE AS TABLE_NAME, 'TABLE' AS TABLE_TYPE FROM sqlite_master " +
            "WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!')";

        private const string ColumnsView =
            "(SELECT m.name COLLATE NOCASE AS TABLE_NAME, p.name COLLATE NOCASE AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, " +
            "p.type AS DATA_TYPE FROM sqlite_master AS m JOIN pragma_table_info(m.name) AS p " +
            "WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite!_%' ESCAPE '!')";

        private static readonly HashSet<string> ConstraintWords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
            { "CONSTRAINT", "PRIMARY", "NOT", "NULL", "UNIQUE", "CHECK", "DEFAULT", "COLLATE", "REFERENCES", "GENERATED", "AS", "FOREIGN" };

        internal static string Translate(string sql)
        {
            var t = Lex(sql);
            var edits = new List<(int At, int Remove, string Insert)>();
            for (int i = 0; i < t.Count; i++)
            {
                Token k = t[i];
                // N'...'
                if (k.IsWord("N") && i + 1 < t.Count && t[i + 1].Kind == Kind.String && t[i + 1].Start == k.End)
                    edits.Add((k.Start, 1, ""));
                // DELETE table / INSERT table at the start of a statement
                if ((i == 0 || t[i - 1].IsPunct(";")) && i + 1 < t.Count)
                {
                    if (k.IsWord("DELETE") && !t[i + 1].IsWord("FROM")) edits.Add((t[i + 1].Start, 0, "FROM "));
                    if (k.IsWord("INSERT") && !t[i + 1].IsWord("INTO")) edits.Add((t[i + 1].Start, 0, "INTO "));
                }
                // SELECT [DISTINCT|ALL] TOP n
                if (k.IsWord("SELECT"))
                {
                    int top = i + 1;
                    if (top < t.Count && (t[top].IsWord("DISTINCT") || t[top].IsWord("ALL"))) top++;
                    if (top + 1 < t.Count && t[top].IsWord("TOP"))
                    {
                        int last = t[top + 1].IsPunct("(") ? Closing(t, top + 1) : top + 1;
                        if (last < 0 || last + 1 >= t.Count) continue;
                        string count = sql.Substring(t[top + 1].Start, t[last].End - t[top + 1].Start);
                        edits.Add((t[top].Start, t[last + 1].Start - t[top].Start, ""));
                        int end = EndOfSelect(t, last + 1, sql.Length);
                        while (end > 0 && char.IsWhiteSpace(sql[end - 1])) end--;
                        edits.Add((end, 0, " LIMIT " + count));
                    }
                }
                // c type ... IDENTITY [(seed, step)]
                if (k.IsWord("IDENTITY")) Identity(t, i, edits);
                // INFORMATION_SCHEMA.TABLES / COLUMNS
                if (k.IsWord("INFORMATION_SCHEMA") && i + 2 < t.Count && t[i + 1].IsPunct("."))
                {
                    if (t[i + 2].IsWord("TABLES")) edits.Add((k.Start, t[i + 2].End - k.Start, TablesView));
                    if (t[i + 2].IsWord("COLUMNS")) edits.Add((k.Start, t[i + 2].End - k.Start, ColumnsView));
                }
            }
            var sb = new StringBuilder(sql);
            foreach (var e in edits.OrderByDescending(e => e.At).ThenByDescending(e => e.Remove))
            {
                sb.Remove(e.At, e.Remove);
                sb.Insert(e.At, e.Insert);
            }
            return sb.ToString();
        }

        /// <summary>Whether a statement (in SQLite's dialect) changes the database, i.e. is not a query.</summary>
        internal static bool Writes(string sql)
        {
            Token first = Lex(sql).FirstOrDefault(k => k.Kind == Kind.Word);
            return first == null || !(first.IsWord("SELECT") || first.IsWord("WITH") || first.IsWord("PRAGMA") || first.IsWord("EXPLAIN") || first.IsWord("VALUES"));
        }

        /// <summary>ALTER TABLE t ALTER COLUMN c type, or ALTER TABLE t ADD CONSTRAINT k DEFAULT v FOR c.</summary>
        internal static bool IsColumnChange(string sql, out ColumnChange change)
        {
            change = null;
            var t = Lex(sql);
            int n = t.Count;
            while (n > 0 && t[n - 1].IsPunct(";")) n--;
            if (n < 7 || !t[0].IsWord("ALTER") || !t[1].IsWord("TABLE") || !t[2].IsName) return false;
            if (t[3].IsWord("ALTER") && t[4].IsWord("COLUMN") && t[5].IsName)
                change = new ColumnChange(t[2].Name, t[5].Name, sql.Substring(t[6].Start, t[n - 1].End - t[6].Start), null);
            else if (t[3].IsWord("ADD") && t[4].IsWord("CONSTRAINT") && t[5].IsName && t[6].IsWord("DEFAULT")
                     && n >= 10 && t[n - 2].IsWord("FOR") && t[n - 1].IsName)
            {
                string value = sql.Substring(t[7].Start, t[n - 3].End - t[7].Start);
                bool literal = n == 10 && (t[7].Kind == Kind.String || t[7].Kind == Kind.Number || t[7].IsWord("NULL"));
                change = new ColumnChange(t[2].Name, t[n - 1].Name, null, literal ? value : "(" + value + ")");
            }
            return change != null;
        }

        internal sealed partial class ColumnChange
        {
            private readonly string _table, _column, _type, _default;

            internal ColumnChange(string table, string column, string type, string defaultValue)
            {
                _table = table;
                _column = column;
                _type = type;
                _default = defaultValue;
            }

            internal void Apply(SQLiteConnection cn, SQLiteTransaction inTransaction)
            {
                SQLiteTransaction own = inTransaction == null ? cn.BeginTransaction() : null;
                using (var cmd = new SQLiteCommand(cn) { Transaction = inTransaction ?? own })
                {
                    cmd.CommandText = "SELECT name, sql FROM sqlite_master WHERE type = 'table' AND name = @n COLLATE NOCASE";
                    cmd.Parameters.AddWithValue("@n", _table);
                    string name, create;
                    using (var r = cmd.ExecuteReader())
                    {
                        if (!r.Read()) throw new SQLiteException(SQLiteErrorCode.Error, "no such table: " + _table);
                        name = r.GetString(0);
                        create = r.GetString(1);
                    }
                    cmd.CommandText = "PRAGMA schema_version";
                    long version = Convert.ToInt64(cmd.ExecuteScalar());
                    cmd.CommandText = "PRAGMA writable_schema = ON";
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "UPDATE sqlite_master SET sql = @sql WHERE type = 'table' AND name = @n";
                    cmd.Parameters.Clear();
                    cmd.Parameters.AddWithValue("@sql", ChangedCreate(create));
                    cmd.Parameters.AddWithValue("@n", name);
                    cmd.ExecuteNonQuery();
                    cmd.Parameters.Clear();
                    cmd.CommandText = "PRAGMA schema_version = " + (version + 1);
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "PRAGMA writable_schema = OFF";
                    cmd.ExecuteNonQuery();
                }
                own?.Commit();
            }

            /// <summary>The CREATE TABLE text with this column's definition changed.</summary>
            private string ChangedCreate(string create)
            {
                var t = Lex(create);
                int open = t.FindIndex(k => k.IsPunct("("));
                int close = open < 0 ? -1 : Closing(t, open);
                int from = open + 1, depth = 0;
                for (int i = open + 1; i <= close && close > 0; i++)
                {
                    if (t[i].IsPunct("(")) depth++;
                    if (t[i].IsPunct(")") && i < close) depth--;
                    if (i < close && !(t[i].IsPunct(",") && depth == 0)) continue;
                    // t[from .. i-1] is one column or table-constraint definition
                    if (from < i && t[from].IsName && !ConstraintWords.Contains(t[from].Text) && string.Equals(t[from].Name, _column, StringComparison.OrdinalIgnoreCase))
                    {
                        int start = t[from].Start, end = t[i - 1].End;
                        string def;
                        if (_type != null)
                        {
                            // the name, the new type, then the old definition's constraints (from its first constraint word)
                            int tail = from + 1;
                            while (tail < i && !(t[tail].Kind == Kind.Word && ConstraintWords.Contains(t[tail].Text)))
                                tail = t[tail].IsPunct("(") ? Closing(t, tail) + 1 : tail + 1;
                            def = t[from].Text + " " + _type + (tail < i ? " " + create.Substring(t[tail].Start, end - t[tail].Start) : "");
                        }
                        else
                            def = create.Substring(start, end - start) + " DEFAULT " + _default;
                        return create.Substring(0, start) + def + create.Substring(end);
                    }
                    from = i + 1;
                }
                throw new SQLiteException(SQLiteErrorCode.Error, "no such column: " + _table + "." + _column);
            }
        }

        /// <summary>The column definition holding IDENTITY at t[at]: its type becomes INTEGER, its own PRIMARY KEY words
        /// fall away, and IDENTITY [(seed, step)] becomes PRIMARY KEY AUTOINCREMENT.</summary>
        private static void Identity(List<Token> t, int at, List<(int At, int Remove, string Insert)> edits)
        {
            // the definition runs from after the "(" or "," before it to the "," or ")" after it, at the same depth
            int from = at, depth = 0;
            while (from > 0)
            {
                Token p = t[from - 1];
                if (p.IsPunct(")")) depth++;
                else if (p.IsPunct("(") && depth-- == 0) break;
                else if (p.IsPunct(",") && depth == 0) break;
                from--;
            }
            int to = at + 1;
            depth = 0;
            for (; to < t.Count; to++)
            {
                if (t[to].IsPunct("(")) depth++;
                else if (t[to].IsPunct(")") && depth-- == 0) break;
                else if (t[to].IsPunct(",") && depth == 0) break;
            }
            if (from >= at || !t[from].IsName) return;
            // the type: from after the name to the first constraint word (or IDENTITY)
            int typeEnd = from + 1;
            while (typeEnd < at && !(t[typeEnd].Kind == Kind.Word && ConstraintWords.Contains(t[typeEnd].Text)))
                typeEnd = t[typeEnd].IsPunct("(") ? Closing(t, typeEnd) + 1 : typeEnd + 1;
            if (typeEnd > from + 1) edits.Add((t[from + 1].Start, t[typeEnd - 1].End - t[from + 1].Start, "INTEGER"));
            else edits.Add((t[from].End, 0, " INTEGER"));
            for (int i = from + 1; i + 1 < to; i++)
                if (t[i].IsWord("PRIMARY") && t[i + 1].IsWord("KEY")) edits.Add((t[i].Start, t[i + 1].End - t[i].Start, ""));
            int last = at + 1 < to && t[at + 1].IsPunct("(") ? Closing(t, at + 1) : at;
            edits.Add((t[at].Start, t[last].End - t[at].Start, "PRIMARY KEY AUTOINCREMENT"));
        }

        private static int EndOfSelect(List<Token> t, int from, int length)
        {
            int depth = 0;
            for (int i = from; i < t.Count; i++)
            {
                if (t[i].IsPunct("(")) depth++;
                else if (t[i].IsPunct(")") && depth-- == 0) return t[i].Start;
                else if (t[i].IsPunct(";") && depth == 0) return t[i].Start;
            }
            return length;
        }

        private static int Closing(List<Token> t, int open)
        {
            int depth = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].IsPunct("(")) depth++;
                else if (t[i].IsPunct(")") && --depth == 0) return i;
            }
            return -1;
        }

        private enum Kind { Word, QuotedName, String, Number, Parameter, Punct }

        private sealed class Token
        {
            internal Kind Kind;
            internal int Start, End;
            internal string Text;
            internal bool IsWord(string w) => Kind == Kind.Word && string.Equals(Text, w, StringComparison.OrdinalIgnoreCase);
            internal bool IsPunct(string p) => Kind == Kind.Punct && Text == p;
            internal bool IsName => Kind == Kind.Word || Kind == Kind.QuotedName;
            internal string Name => Kind == Kind.QuotedName ? Text.Substring(1, Text.Length - 2) : Text;
        }

        /// <summary>Splits SQL into words, quoted names ([x], "x", `x`), strings, numbers, @parameters and
        /// punctuation; white space and comments fall away.</summary>
        private static List<Token> Lex(string s)
        {
            var list = new List<Token>();
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                int start = i;
                Kind kind;
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < s.Length && s[i + 1] == '-')
                {
                    while (i < s.Length && s[i] != '\n') i++;
                    continue;
                }
                if (c == '/' && i + 1 < s.Length && s[i + 1] == '*')
                {
                    int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = e < 0 ? s.Length : e + 2;
                    continue;
                }
                if (c == '\'' || c == '"' || c == '`' || c == '[')
                {
                    char close = c == '[' ? ']' : c;
                    for (i++; i < s.Length; i++)
                    {
                        if (s[i] != close) continue;
                        if (i + 1 < s.Length && s[i + 1] == close) { i++; continue; }   // a doubled quote stands for one
                        i++;
                        break;
                    }
                    kind = c == '\'' ? Kind.String : Kind.QuotedName;
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '$')) i++;
                    kind = Kind.Word;
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '.')) i++;
                    kind = Kind.Number;
                }
                else if ((c == '@' || c == ':' || c == '$') && i + 1 < s.Length && (char.IsLetterOrDigit(s[i + 1]) || s[i + 1] == '_'))
                {
                    i++;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_')) i++;
                    kind = Kind.Parameter;
                }
                else
                {
                    i++;
                    kind = Kind.Punct;
                }
                list.Add(new Token { Kind = kind, Start = start, End = i, Text = s.Substring(start, i - start) });
            }
            return list;
        }
    }
}
