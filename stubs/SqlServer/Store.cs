// Part of the SQL Server stand-in: runs procedures and SQL text on the SQLite store and writes the
// answers as TDS tokens. The rules a procedure's SQL follows are at the top of procedures.sql.
using System.Data;
using System.Globalization;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using SQLitePCL;

namespace SqlServerStandIn
{
    class SqlError : Exception
    {
        public readonly int Number;
        public SqlError(int number, string message) : base(message) { Number = number; }
    }

    class Store
    {
        static readonly Regex ProcHeader = new Regex(@"^--\s*PROCEDURE\s+(\S+)\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase);
        static readonly Regex TableDeclaration = new Regex(@"^--\s*TABLE\s+@(\w+)\s*\(([^)]*)\)", RegexOptions.Multiline | RegexOptions.IgnoreCase);
        static readonly Regex CatalogPrefix = new Regex(@"(\[?\w+\]?)\.(\[?dbo\]?)?\.(?=\[?\w)", RegexOptions.IgnoreCase);
        readonly SqliteConnection connection;
        readonly sqlite3 db;
        readonly Dictionary<string, string> procedures = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public int ProcedureCount => procedures.Count;

        public Store(string file, string procFolder)
        {
            connection = new SqliteConnection("Data Source=" + file);
            connection.Open();
            db = connection.Handle;
            // Waits for a lock that another process (e.g. the sqlite3 command line) holds.
            raw.sqlite3_busy_timeout(db, 10000);
            foreach (string path in Directory.GetFiles(procFolder, "*.sql").OrderBy(p => p, StringComparer.Ordinal))
            {
                string text = File.ReadAllText(path);
                MatchCollection headers = ProcHeader.Matches(text);
                string schema = headers.Count > 0 ? text.Substring(0, headers[0].Index) : text;
                Run(schema, new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase), null);
                for (int i = 0; i < headers.Count; i++)
                {
                    int start = headers[i].Index + headers[i].Length;
                    int end = i + 1 < headers.Count ? headers[i + 1].Index : text.Length;
                    procedures[headers[i].Groups[1].Value] = text.Substring(start, end - start);
                }
            }
            RoundDecimalColumns();
        }

        /// <summary>
        /// A DECIMAL(p,s) column keeps its values exact to s places, as in SQL Server: every table
        /// with such columns gets triggers that round a real stored there to its scale.
        /// </summary>
        void RoundDecimalColumns()
        {
            var columns = new List<(string Table, string Column, int Scale)>();
            using (SqliteCommand cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT m.name, c.name, c.type FROM sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type = 'table'";
                using (SqliteDataReader r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        if (KindOf(r.GetString(2), null, out int scale) == Kind.Decimal && scale >= 0)
                            columns.Add((r.GetString(0), r.GetString(1), scale));
                    }
            }
            foreach (var table in columns.GroupBy(c => c.Table))
            {
                string set = string.Join(", ", table.Select(c => "[" + c.Column + "] = CASE WHEN typeof([" + c.Column + "]) = 'real' THEN round([" + c.Column + "], " + c.Scale + ") ELSE [" + c.Column + "] END"));
                string names = string.Join(", ", table.Select(c => "[" + c.Column + "]"));
                string body = " ON [" + table.Key + "] BEGIN UPDATE [" + table.Key + "] SET " + set + " WHERE rowid = NEW.rowid; END;";
                Run("CREATE TRIGGER IF NOT EXISTS [" + table.Key + "_decimal_insert] AFTER INSERT" + body
                    + "CREATE TRIGGER IF NOT EXISTS [" + table.Key + "_decimal_update] AFTER UPDATE OF " + names + body,
                    new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase), null);
            }
        }

        /// <summary>
        /// Runs a procedure (by name) or SQL text, and writes its result sets, row counts, output
        /// parameters and errors; token is DONE (0xFD) for a batch and DONEPROC (0xFE) for an RPC.
        /// </summary>
        public void Execute(string procName, string sql, List<Parameter> parameters, TdsWriter w, byte token)
        {
            var vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            var tables = new List<string>();
            lock (this)
            {
                try
                {
                    if (procName != null)
                    {
                        // Everything before the last dot is dropped, so a schema or database in
                        // the name is ignored and every name is looked up in the one set of
                        // procedures; SQL Server resolves the schema and database as given.
                        string name = procName.Split('.').Last().Trim('[', ']');
                        if (!procedures.TryGetValue(name, out sql))
                            throw new SqlError(2812, "Could not find stored procedure '" + procName + "'.");
                    }
                    else
                    {
                        // Database and dbo prefixes are removed from batch text so that every
                        // query runs against the one SQLite file, where SQL Server would use the
                        // named database.
                        sql = CatalogPrefix.Replace(sql, "");
                    }
                    foreach (Parameter p in parameters)
                    {
                        if (p.Value is DataTable table)
                        {
                            string tableName = p.Name.TrimStart('@');
                            Match declared = TableDeclaration.Matches(sql).FirstOrDefault(m => m.Groups[1].Value.Equals(tableName, StringComparison.OrdinalIgnoreCase));
                            if (declared != null)
                            {
                                string[] names = declared.Groups[2].Value.Split(',').Select(n => n.Trim()).ToArray();
                                for (int i = 0; i < names.Length && i < table.Columns.Count; i++) table.Columns[i].ColumnName = names[i];
                            }
                            LoadTable(tableName, table);
                            tables.Add(tableName);
                        }
                        else
                        {
                            vars[p.Name.TrimStart('@').Trim()] = p.Value;
                        }
                    }
                    Run(sql, vars, w);
                    if (token == 0xFE)
                    {
                        // The return status is always 0 here; SQL Server sends the value from the
                        // procedure's RETURN statement.
                        w.Byte(0x79); w.Int(0);
                        int ordinal = 0;
                        foreach (Parameter p in parameters)
                        {
                            if (p.IsOutput)
                            {
                                // A varchar output parameter is sent back as nvarchar, unlike SQL
                                // Server, which returns the declared type.
                                Kind kind = p.Kind == Kind.VarChar ? Kind.NVarChar : p.Kind;
                                w.Byte(0xAC); w.UShort(ordinal); w.BVarChar(p.Name); w.Byte(0x01); w.Int(0); w.UShort(0x0001);
                                w.TypeInfo(kind, p.Scale);
                                vars.TryGetValue(p.Name.TrimStart('@'), out object value);
                                w.Value(kind, p.Scale, Convert(value, kind));
                            }
                            ordinal++;
                        }
                    }
                    w.Done(token, 0, 0, 0);
                }
                catch (Exception ex) when (ex is SqlError || ex is FormatException || ex is InvalidCastException || ex is OverflowException)
                {
                    // Every conversion failure reports number 245, whatever its kind; SQL Server
                    // uses other numbers for some of these, such as 8115 for arithmetic overflow.
                    w.Error(ex is SqlError e ? e.Number : 245, ex.Message, procName);
                    w.Done(token, 0x02, 0, 0);
                }
                finally
                {
                    foreach (string t in tables) Run("DROP TABLE IF EXISTS temp.[" + t + "]", vars, null);
                }
            }
        }

        void LoadTable(string name, DataTable table)
        {
            var cols = table.Columns.Cast<DataColumn>().Select(c => "[" + c.ColumnName + "]").ToList();
            var vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            Run("DROP TABLE IF EXISTS temp.[" + name + "]; CREATE TEMP TABLE [" + name + "] (" + string.Join(", ", cols) + ")", vars, null);
            string insert = "INSERT INTO temp.[" + name + "] VALUES (" + string.Join(", ", cols.Select((c, i) => "@c" + i)) + ")";
            foreach (DataRow row in table.Rows)
            {
                for (int i = 0; i < cols.Count; i++) vars["c" + i] = row[i] == DBNull.Value ? null : row[i];
                Run(insert, vars, null);
            }
        }

        /// <summary>
        /// Runs each statement of sql in turn. A statement whose columns are all named @name sets
        /// those variables from its first row; one whose only column is RAISERROR raises that text
        /// as an error when it yields a row; any other statement with columns is a result set; the
        /// rest report their row counts.
        /// </summary>
        void Run(string sql, Dictionary<string, object> vars, TdsWriter w)
        {
            string rest = sql;
            while (!string.IsNullOrWhiteSpace(rest))
            {
                int rc = raw.sqlite3_prepare_v2(db, rest, out sqlite3_stmt stmt, out string tail);
                if (rc != raw.SQLITE_OK)
                    throw new SqlError(50000, raw.sqlite3_errmsg(db).utf8_to_string());
                rest = tail;
                if (stmt == null || stmt.IsInvalid) continue;
                try
                {
                    RunStatement(stmt, vars, w);
                }
                finally
                {
                    stmt.Dispose();
                }
            }
        }

        void RunStatement(sqlite3_stmt stmt, Dictionary<string, object> vars, TdsWriter w)
        {
            for (int i = 1; i <= raw.sqlite3_bind_parameter_count(stmt); i++)
            {
                string name = raw.sqlite3_bind_parameter_name(stmt, i).utf8_to_string().Substring(1);
                // A parameter that the SQL uses but the call leaves out binds as NULL, and a
                // supplied parameter that the SQL never uses is ignored; SQL Server rejects both,
                // the first unless the parameter has a default.
                vars.TryGetValue(name, out object v);
                Bind(stmt, i, v);
            }
            int columnCount = raw.sqlite3_column_count(stmt);
            var rows = new List<object[]>();
            int rc;
            while ((rc = raw.sqlite3_step(stmt)) == raw.SQLITE_ROW)
            {
                object[] row = new object[columnCount];
                for (int i = 0; i < columnCount; i++) row[i] = ColumnValue(stmt, i);
                rows.Add(row);
            }
            if (rc != raw.SQLITE_DONE)
                throw new SqlError(50000, raw.sqlite3_errmsg(db).utf8_to_string());
            if (columnCount == 0)
            {
                if (raw.sqlite3_stmt_readonly(stmt) == 0 && w != null)
                    w.Done(0xFF, 0x11, 0xC3, raw.sqlite3_changes(db));
                return;
            }
            string[] names = Enumerable.Range(0, columnCount).Select(i => raw.sqlite3_column_name(stmt, i).utf8_to_string()).ToArray();
            if (names.All(n => n.StartsWith("@")))
            {
                if (rows.Count > 0)
                    for (int i = 0; i < columnCount; i++) vars[names[i].Substring(1)] = rows[0][i];
                return;
            }
            if (columnCount == 1 && names[0].Equals("RAISERROR", StringComparison.OrdinalIgnoreCase))
            {
                if (rows.Count > 0) throw new SqlError(50000, rows[0][0]?.ToString());
                return;
            }
            if (w == null) return;
            var columns = new List<Column>();
            for (int i = 0; i < columnCount; i++)
            {
                var c = new Column { Name = names[i] };
                string declared = raw.sqlite3_column_decltype(stmt, i).utf8_to_string();
                int colon = c.Name.LastIndexOf(':');
                if (colon > 0) { declared = c.Name.Substring(colon + 1); c.Name = c.Name.Substring(0, colon); }
                c.Kind = KindOf(declared, rows.Select(r => r[i]).FirstOrDefault(v => v != null), out c.Scale);
                if (c.Kind == Kind.Decimal && c.Scale < 0)
                    c.Scale = rows.Select(r => r[i] == null ? 0 : Math.Min(10, (int)((decimal.GetBits(ToDecimal(r[i]))[3] >> 16) & 0xFF))).DefaultIfEmpty(0).Max();
                columns.Add(c);
            }
            w.ColumnMetadata(columns);
            foreach (object[] row in rows)
            {
                w.Byte(0xD1);
                for (int i = 0; i < columnCount; i++) w.Value(columns[i].Kind, columns[i].Scale, Convert(row[i], columns[i].Kind));
            }
            w.Done(0xFF, 0x11, 0xC1, rows.Count);
        }

        static decimal ToDecimal(object v) => v is double d ? (decimal)d : System.Convert.ToDecimal(v, CultureInfo.InvariantCulture);

        static void Bind(sqlite3_stmt stmt, int i, object v)
        {
            switch (v)
            {
                case null: raw.sqlite3_bind_null(stmt, i); break;
                case bool b: raw.sqlite3_bind_int64(stmt, i, b ? 1 : 0); break;
                case int n: raw.sqlite3_bind_int64(stmt, i, n); break;
                case long n: raw.sqlite3_bind_int64(stmt, i, n); break;
                case decimal m when m == decimal.Truncate(m) && Math.Abs(m) < long.MaxValue: raw.sqlite3_bind_int64(stmt, i, (long)m); break;
                case decimal m: raw.sqlite3_bind_double(stmt, i, (double)m); break;
                case double d: raw.sqlite3_bind_double(stmt, i, d); break;
                case DateTime t: raw.sqlite3_bind_text(stmt, i, t.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)); break;
                case byte[] bytes: raw.sqlite3_bind_blob(stmt, i, bytes); break;
                default: raw.sqlite3_bind_text(stmt, i, System.Convert.ToString(v, CultureInfo.InvariantCulture)); break;
            }
        }

        static object ColumnValue(sqlite3_stmt stmt, int i)
        {
            switch (raw.sqlite3_column_type(stmt, i))
            {
                case raw.SQLITE_INTEGER: return raw.sqlite3_column_int64(stmt, i);
                case raw.SQLITE_FLOAT: return raw.sqlite3_column_double(stmt, i);
                case raw.SQLITE_TEXT: return raw.sqlite3_column_text(stmt, i).utf8_to_string();
                case raw.SQLITE_BLOB: return raw.sqlite3_column_blob(stmt, i).ToArray();
                default: return null;
            }
        }

        /// <summary>The kind of a column from its declared type, else from its first value.</summary>
        static Kind KindOf(string declared, object sample, out int scale)
        {
            scale = -1;
            if (!string.IsNullOrEmpty(declared))
            {
                string type = declared.ToLowerInvariant();
                Match ps = Regex.Match(type, @"\(\s*\d+\s*,\s*(\d+)\s*\)");
                if (ps.Success) scale = int.Parse(ps.Groups[1].Value);
                type = Regex.Replace(type, @"\(.*", "").Trim();
                switch (type)
                {
                    // smallint and tinyint come back as a 4-byte int, where SQL Server sends them
                    // as 2-byte and 1-byte integers.
                    case "int": case "integer": case "smallint": case "tinyint": return Kind.Int;
                    case "bigint": return Kind.BigInt;
                    case "bit": case "bool": case "boolean": return Kind.Bit;
                    // money and smallmoney are returned as decimal, not as the money types SQL
                    // Server sends.
                    case "decimal": case "numeric": case "money": case "smallmoney": return Kind.Decimal;
                    // real is returned as an 8-byte float, where SQL Server sends a 4-byte one.
                    case "float": case "real": case "double": return Kind.Float;
                    // date, datetime2 and smalldatetime are all returned as the 8-byte datetime
                    // type; SQL Server sends each in its own type and precision.
                    case "datetime": case "datetime2": case "date": case "smalldatetime": return Kind.DateTime;
                    case "uniqueidentifier": return Kind.Guid;
                    case "varbinary": case "binary": case "image": case "blob": return Kind.VarBinary;
                    // Any other type, varchar included, is returned as nvarchar(max); SQL Server
                    // keeps the declared type and length.
                    default: return Kind.NVarChar;
                }
            }
            switch (sample)
            {
                case long l: return l > int.MaxValue || l < int.MinValue ? Kind.BigInt : Kind.Int;
                case double _: return Kind.Decimal;
                case byte[] _: return Kind.VarBinary;
                default: return Kind.NVarChar;
            }
        }

        /// <summary>Converts a stored value to the CLR type of a kind.</summary>
        static object Convert(object v, Kind kind)
        {
            if (v == null || v is DBNull) return null;
            var inv = CultureInfo.InvariantCulture;
            switch (kind)
            {
                case Kind.Int: return v is string s1 && s1.Length == 0 ? null : System.Convert.ToInt32(v is double d1 ? Math.Round(d1) : v, inv);
                case Kind.BigInt: return v is string s2 && s2.Length == 0 ? null : System.Convert.ToInt64(v is double d2 ? Math.Round(d2) : v, inv);
                case Kind.Bit: return v is string s ? (s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase)) : System.Convert.ToInt64(v, inv) != 0;
                case Kind.Decimal: return v is string s3 && s3.Length == 0 ? null : ToDecimal(v);
                case Kind.Float: return System.Convert.ToDouble(v, inv);
                case Kind.DateTime: return v is string t ? (t.Length == 0 ? null : DateTime.Parse(t, inv)) : v is DateTime ? v : DateTime.FromOADate(System.Convert.ToDouble(v, inv));
                case Kind.Guid: return v is byte[] g ? new Guid(g) : Guid.Parse(v.ToString());
                case Kind.VarBinary: return v as byte[] ?? System.Text.Encoding.UTF8.GetBytes(v.ToString());
                default:
                    if (v is double dd) return dd.ToString(inv);
                    if (v is DateTime dt) return dt.ToString("yyyy-MM-dd HH:mm:ss.fff", inv);
                    return v is byte[] ? v : System.Convert.ToString(v, inv);
            }
        }
    }
}
