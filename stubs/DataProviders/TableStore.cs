// Helper of the OleDb and ODBC stand-ins (OleDb.cs, Odbc.cs), not a provider of the framework: the
// engine behind their connections. It runs the statements the parts send (CREATE TABLE, INSERT INTO
// ... values, SELECT * FROM [table]) on dBASE files, through the shapefile stand-in's DbfTable, and
// on Excel .xls workbooks, through NPOI. Changes are written to the files when the connection closes.
// A column named by a reserved word (Date, Order, ...) must be quoted ([Date]), as the engines ask.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using MapWinGIS;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace DataProviders
{
    /// <summary>What the OleDb and ODBC connections share: the store they open, and their exception.</summary>
    internal abstract class StoreConnection : IDisposable
    {
        internal TableStore Store;

        public string ConnectionString { get; set; }

        protected abstract bool Odbc { get; }
        protected abstract Exception ProviderError(string message);

        public void Open() => Store = Run(() => TableStore.Open(ConnectionString, Odbc));

        /// <summary>Writes the changed tables to their files.</summary>
        public void Close()
        {
            if (Store == null) return;
            // Changed tables reach their files only here, when the connection closes or is
            // disposed. The real OleDb and ODBC providers write each statement as it runs, so in
            // this stub the rows inserted on a connection that is never closed are lost.
            try { Run(() => { Store.Save(); return 0; }); }
            finally { Store = null; }
        }

        public void Dispose() => Close();

        internal TableStore OpenStore() => Store ?? throw new InvalidOperationException("The connection is not open.");

        internal T Run<T>(Func<T> f) => TableStore.Run(f, ProviderError);
    }

    internal abstract class TableStore
    {
        const string Name = @"(?<t>\[[^\]]*\]|[^\s(\[]+)";
        static readonly Regex CreateSql = new Regex(@"^\s*CREATE\s+TABLE\s+" + Name + @"\s*\((?<cols>.*)\)\s*;?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        static readonly Regex InsertSql = new Regex(@"^\s*INSERT\s+INTO\s+" + Name + @"\s*\((?<cols>[^)]*)\)\s*VALUES\s*\((?<vals>.*)\)\s*;?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        static readonly Regex SelectSql = new Regex(@"^\s*SELECT\s+\*\s+FROM\s+" + Name + @"\s*;?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        static readonly Regex ColumnDef = new Regex(@"^\s*(?<n>\[[^\]]*\]|\S+)\s+(?<type>\w+)\s*(\(\s*(?<w>\d+)\s*\))?\s*$");
        static readonly HashSet<string> Reserved = new HashSet<string>(("ADD ALL ALTER AND ANY AS ASC BETWEEN BY CHAR COLUMN CONSTRAINT CREATE " +
            "DATABASE DATE DELETE DESC DISTINCT DROP EXISTS FROM GROUP HAVING IN INDEX INNER INSERT INTO IS JOIN KEY LEFT LEVEL LIKE NOT " +
            "NULL ON OR ORDER OUTER PASSWORD PRIMARY RIGHT SELECT SET TABLE TEXT TIME TOP UNION UNIQUE UPDATE VALUE VALUES WHERE").Split(' '), StringComparer.OrdinalIgnoreCase);

        /// <summary>The store a connection string names: a dBASE folder, or an Excel workbook.</summary>
        public static TableStore Open(string connectionString, bool odbc)
        {
            var b = new DbConnectionStringBuilder(odbc) { ConnectionString = connectionString ?? "" };
            string Get(string key) => b.TryGetValue(key, out object v) ? Convert.ToString(v) : "";
            string ext = Get("Extended Properties");
            if (odbc && Get("Driver").IndexOf("dBase", StringComparison.OrdinalIgnoreCase) >= 0)
                return new DbfStore(Get("SourceDB"));
            if (!odbc && ext.StartsWith("dBASE", StringComparison.OrdinalIgnoreCase))
                return new DbfStore(Get("Data Source"));
            if (!odbc && ext.StartsWith("Excel", StringComparison.OrdinalIgnoreCase))
                return new XlsStore(Get("Data Source"), !Regex.IsMatch(ext, @"HDR\s*=\s*No", RegexOptions.IgnoreCase));
            throw new DataException("No driver serves the connection string: " + connectionString);
        }

        /// <summary>Runs f, and turns the engine's and the files' errors into the provider's exception.</summary>
        public static T Run<T>(Func<T> f, Func<string, Exception> providerError)
        {
            try { return f(); }
            catch (Exception e) when (e is DataException || e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                throw providerError(e.Message);
            }
        }

        public abstract IEnumerable<string> TableNames();
        protected abstract void Create(string table, List<KeyValuePair<string, int>> columns);
        protected abstract void Insert(string table, string[] columns, object[] values);
        protected abstract DataTable Select(string table);
        public abstract void Save();

        /// <summary>Runs CREATE TABLE or INSERT INTO; returns the number of rows it added.</summary>
        public int Execute(string sql)
        {
            // Only CREATE TABLE, and INSERT INTO with a column list and a VALUES list, are
            // understood. UPDATE, DELETE, INSERT ... SELECT and the like, which the real engines
            // run, fail here with a syntax error.
            Match m = CreateSql.Match(sql ?? "");
            if (m.Success)
            {
                var cols = new List<KeyValuePair<string, int>>();
                foreach (string def in SplitList(m.Groups["cols"].Value))
                {
                    Match c = ColumnDef.Match(def);
                    if (!c.Success) throw new DataException("Syntax error in field definition: " + def);
                    // The declared type is matched but ignored, so a column keeps only its width,
                    // 255 when none is given. The real engines create the declared type, so a
                    // dBASE column declared numeric becomes a character field in this stub.
                    cols.Add(new KeyValuePair<string, int>(Column(c.Groups["n"].Value), c.Groups["w"].Success ? int.Parse(c.Groups["w"].Value) : 255));
                }
                Create(Unquote(m.Groups["t"].Value), cols);
                return 0;
            }
            m = InsertSql.Match(sql ?? "");
            if (!m.Success) throw new DataException("Syntax error in SQL statement: " + sql);
            string[] names = m.Groups["cols"].Value.Split(',').Select(n => Column(n.Trim())).ToArray();
            object[] values = SplitList(m.Groups["vals"].Value).Select(Literal).ToArray();
            if (names.Length != values.Length) throw new DataException("Number of query values and destination fields are not the same.");
            Insert(Unquote(m.Groups["t"].Value), names, values);
            return 1;
        }

        /// <summary>Runs SELECT * FROM table.</summary>
        public DataTable Query(string sql)
        {
            Match m = SelectSql.Match(sql ?? "");
            // SELECT takes only * and one table here. A column list, WHERE, ORDER BY or a join,
            // all accepted by the real engines, gives a syntax error.
            if (!m.Success) throw new DataException("Syntax error in SQL statement: " + sql);
            return Select(Unquote(m.Groups["t"].Value));
        }

        /// <summary>A column name, unquoted; a reserved word must come quoted.</summary>
        static string Column(string name) =>
            Reserved.Contains(name) ? throw new DataException("Syntax error: the reserved word '" + name + "' names a column.") : Unquote(name);

        static string Unquote(string name) => name.StartsWith("[") && name.EndsWith("]") ? name.Substring(1, name.Length - 2) : name;

        /// <summary>Splits a comma-separated list at the commas outside quotes and parentheses.</summary>
        static IEnumerable<string> SplitList(string list)
        {
            int depth = 0, start = 0;
            bool quoted = false;
            for (int i = 0; i < list.Length; i++)
            {
                char ch = list[i];
                if (ch == '\'') quoted = !quoted;
                else if (!quoted && ch == '(') depth++;
                else if (!quoted && ch == ')') depth--;
                else if (!quoted && depth == 0 && ch == ',')
                {
                    yield return list.Substring(start, i - start);
                    start = i + 1;
                }
            }
            yield return list.Substring(start);
        }

        /// <summary>A quoted text ('it''s' is it's), NULL, or a number.</summary>
        static object Literal(string token)
        {
            string t = token.Trim();
            if (t.Length >= 2 && t[0] == '\'' && t[t.Length - 1] == '\'') return t.Substring(1, t.Length - 2).Replace("''", "'");
            if (string.Equals(t, "NULL", StringComparison.OrdinalIgnoreCase)) return null;
            if (double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out double d)) return d;
            // Jet's #...# date literals, expressions and function calls, which Jet accepts, end
            // here as a syntax error.
            throw new DataException("Syntax error in value: " + t);
        }
    }

    /// <summary>A folder of dBASE files, each file a table; a table name without extension gets ".dbf".</summary>
    internal sealed class DbfStore : TableStore
    {
        readonly string folder;
        readonly Dictionary<string, DbfTable> changed = new Dictionary<string, DbfTable>(StringComparer.OrdinalIgnoreCase);

        public DbfStore(string folder)
        {
            this.folder = folder.TrimEnd('\\', '/');
            if (!Directory.Exists(this.folder)) throw new DataException("'" + folder + "' is not a valid path.");
        }

        string PathOf(string table) => Path.Combine(folder, Path.HasExtension(table) ? table : table + ".dbf");

        DbfTable Table(string table)
        {
            string path = PathOf(table);
            if (changed.TryGetValue(path, out DbfTable t)) return t;
            if (!File.Exists(path)) throw new DataException("Could not find the table '" + table + "'.");
            return DbfTable.Read(path);
        }

        public override IEnumerable<string> TableNames() =>
            Directory.GetFiles(folder, "*.dbf").Select(Path.GetFileNameWithoutExtension).Concat(changed.Keys.Select(Path.GetFileNameWithoutExtension)).Distinct();

        /// <summary>Every column is a character field of the given width (at most 254).</summary>
        protected override void Create(string table, List<KeyValuePair<string, int>> columns)
        {
            string path = PathOf(table);
            if (File.Exists(path) || changed.ContainsKey(path)) throw new DataException("Table '" + table + "' already exists.");
            var t = new DbfTable();
            foreach (var c in columns) t.Fields.Add(new DbfField(c.Key, 'C', Math.Min(Math.Max(c.Value, 1), 254), 0));
            changed[path] = t;
        }

        protected override void Insert(string table, string[] columns, object[] values)
        {
            DbfTable t = Table(table);
            var row = new object[t.Fields.Count];
            for (int i = 0; i < columns.Length; i++)
            {
                int j = t.Fields.FindIndex(f => string.Equals(f.Name, columns[i], StringComparison.OrdinalIgnoreCase));
                if (j < 0) throw new DataException("The INSERT INTO statement contains the unknown field name '" + columns[i] + "'.");
                row[j] = t.Fields[j].Type == 'C' && values[i] is double d ? d.ToString(CultureInfo.InvariantCulture) : values[i];
            }
            t.Rows.Add(row);
            changed[PathOf(table)] = t;
        }

        protected override DataTable Select(string table)
        {
            DbfTable t = Table(table);
            var result = new DataTable(table);
            foreach (DbfField f in t.Fields)
                result.Columns.Add(f.Name, f.Type == 'N' || f.Type == 'F' ? typeof(double) : f.Type == 'L' ? typeof(bool) : f.Type == 'D' ? typeof(DateTime) : typeof(string));
            foreach (object[] row in t.Rows)
                result.Rows.Add(row.Select(v => v ?? DBNull.Value).ToArray());
            return result;
        }

        public override void Save()
        {
            foreach (var t in changed) t.Value.Write(t.Key);
            changed.Clear();
        }
    }

    /// <summary>An Excel 97-2003 workbook, each sheet a table. With a header row, row 1 names the columns,
    /// else they are F1, F2, ...; cells are read as text.</summary>
    internal sealed class XlsStore : TableStore
    {
        readonly string file;
        readonly bool header;
        readonly HSSFWorkbook book;
        bool dirty;

        public XlsStore(string file, bool header)
        {
            this.file = file;
            this.header = header;
            if (!File.Exists(file)) { book = new HSSFWorkbook(); return; }
            using (var s = File.OpenRead(file)) book = new HSSFWorkbook(s);
        }

        public override IEnumerable<string> TableNames()
        {
            for (int i = 0; i < book.NumberOfSheets; i++)
            {
                string name = book.GetSheetName(i);
                yield return Regex.IsMatch(name, @"^\w+$") ? name + "$" : "'" + name + "$'";
            }
        }

        ISheet Sheet(string table)
        {
            ISheet s = book.GetSheet(table.TrimEnd('$'));
            if (s == null) throw new DataException("Could not find the object '" + table + "'.");
            return s;
        }

        protected override void Create(string table, List<KeyValuePair<string, int>> columns)
        {
            if (book.GetSheet(table) != null) throw new DataException("Table '" + table + "' already exists.");
            IRow names = book.CreateSheet(table).CreateRow(0);
            for (int i = 0; i < columns.Count; i++) names.CreateCell(i).SetCellValue(columns[i].Key);
            dirty = true;
        }

        protected override void Insert(string table, string[] columns, object[] values)
        {
            ISheet s = Sheet(table);
            string[] names = ColumnNames(s);
            IRow row = s.CreateRow(s.PhysicalNumberOfRows == 0 ? 0 : s.LastRowNum + 1);
            for (int i = 0; i < columns.Length; i++)
            {
                int j = Array.FindIndex(names, n => string.Equals(n, columns[i], StringComparison.OrdinalIgnoreCase));
                if (j < 0) throw new DataException("The INSERT INTO statement contains the unknown field name '" + columns[i] + "'.");
                if (values[i] is double d) row.CreateCell(j).SetCellValue(d);
                else if (values[i] != null) row.CreateCell(j).SetCellValue((string)values[i]);
            }
            dirty = true;
        }

        string[] ColumnNames(ISheet s)
        {
            int width = 0;
            for (int r = s.FirstRowNum; r <= s.LastRowNum; r++) width = Math.Max(width, s.GetRow(r)?.LastCellNum ?? 0);
            IRow first = header ? s.GetRow(s.FirstRowNum) : null;
            return Enumerable.Range(0, width).Select(i =>
            {
                string n = Text(first?.GetCell(i)) as string;
                return string.IsNullOrEmpty(n) ? "F" + (i + 1) : n;
            }).ToArray();
        }

        static object Text(ICell c)
        {
            if (c == null) return DBNull.Value;
            CellType type = c.CellType == CellType.Formula ? c.CachedFormulaResultType : c.CellType;
            switch (type)
            {
                case CellType.String: return c.StringCellValue;
                case CellType.Numeric: return c.NumericCellValue.ToString(CultureInfo.InvariantCulture);
                case CellType.Boolean: return c.BooleanCellValue ? "TRUE" : "FALSE";
                default: return DBNull.Value;
            }
        }

        protected override DataTable Select(string table)
        {
            ISheet s = Sheet(table);
            var result = new DataTable(table);
            // Every column is a string column here, and numbers come back as invariant text. The
            // Excel driver instead guesses each column's type from its leading rows and returns
            // numbers as doubles.
            foreach (string n in ColumnNames(s)) result.Columns.Add(n, typeof(string));
            if (s.PhysicalNumberOfRows == 0) return result;
            for (int r = s.FirstRowNum + (header ? 1 : 0); r <= s.LastRowNum; r++)
            {
                IRow row = s.GetRow(r);
                result.Rows.Add(Enumerable.Range(0, result.Columns.Count).Select(i => Text(row?.GetCell(i))).ToArray());
            }
            return result;
        }

        public override void Save()
        {
            if (!dirty) return;
            using (var s = File.Create(file)) book.Write(s);
            dirty = false;
        }
    }
}
