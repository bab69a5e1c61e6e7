// Stand-in for DAO (the Jet database engine), outside code that can't be had here. Only the members
// Logger2008 and TR2008 call. The .mdb/.cmb files are SQLite files opened through Mono.Data.Sqlite;
// the connect string's password is ignored. Recordsets hold their rows in memory (loaded on first
// use) and write each Update/Delete through to the file at once. Jet SQL is turned into SQLite SQL
// (brackets, "strings", #dates#, True/False, LIKE with * ? # [..] [!..], Val, Len) and FindFirst
// evaluates Jet criteria over the loaded rows. Dates are stored as OLE Automation numbers and read
// back as Date from columns declared DATE/DATETIME; Yes/No is stored as -1/0. An AutoNumber is a
// column "INTEGER PRIMARY KEY" (or declared COUNTER); its value is handed out at AddNew.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace DAO
{
    public enum RecordsetTypeEnum { dbOpenTable = 1, dbOpenDynaset = 2, dbOpenSnapshot = 4, dbOpenForwardOnly = 8, dbOpenDynamic = 16 }

    public enum DataTypeEnum
    {
        dbBoolean = 1, dbByte = 2, dbInteger = 3, dbLong = 4, dbCurrency = 5, dbSingle = 6, dbDouble = 7, dbDate = 8,
        dbBinary = 9, dbText = 10, dbLongBinary = 11, dbMemo = 12, dbGUID = 15, dbBigInt = 16, dbDecimal = 20
    }

    public enum FieldAttributeEnum { dbFixedField = 1, dbVariableField = 2, dbAutoIncrField = 16, dbUpdatableField = 32 }

    public enum RelationAttributeEnum { dbRelationUnique = 1, dbRelationDontEnforce = 2, dbRelationUpdateCascade = 256, dbRelationDeleteCascade = 4096 }

    public enum UpdateTypeEnum { dbUpdateRegular = 1, dbUpdateCurrentRecord = 2, dbUpdateBatch = 4 }

    public class DaoException : Exception
    {
        public DaoException(string message) : base(message) { }
    }

    public class DBEngine
    {
        public string SystemDB { get; set; } = "";
        public string DefaultUser { get; set; } = "admin";
        public string DefaultPassword { get; set; } = "";
        public Workspaces Workspaces { get; } = new Workspaces();

        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
        {
            string path = Path.DirectorySeparatorChar == '\\' ? Name : Name.Replace('\\', '/');
            if (!File.Exists(path)) throw new DaoException("Could not find file '" + Name + "'.");
            return new Database(Name, path, ReadOnly != null && Convert.ToBoolean(ReadOnly));
        }
    }

    public class DBEngineClass : DBEngine { }

    public class Workspaces
    {
        public int Count { get { return 1; } }
    }

    public class Database
    {
        internal readonly SqliteConnection Conn;
        internal readonly bool ReadOnly;
        readonly Dictionary<string, long> reserved = new Dictionary<string, long>(StringComparer.OrdinalIgnoreCase);

        static Database()
        {
            SqliteFunction.RegisterFunction(typeof(JetLike));
            SqliteFunction.RegisterFunction(typeof(JetVal));
        }

        internal Database(string name, string path, bool readOnly)
        {
            Name = name;
            ReadOnly = readOnly;
            Conn = new SqliteConnection("Data Source=" + path + ";FailIfMissing=True" + (readOnly ? ";Read Only=True" : ""));
            Conn.Open();
            TableDefs = new TableDefs(this);
            Relations = new Relations(this);
        }

        public string Name { get; }
        public TableDefs TableDefs { get; }
        public Relations Relations { get; }
        public Recordsets Recordsets { get; } = new Recordsets();

        public Recordset OpenRecordset(string Name, object Type = null, object Options = null, object LockEdit = null)
        {
            var rs = new Recordset(this, Name, Type == null || Type == System.Type.Missing ? 0 : Convert.ToInt32(Type));
            Recordsets.List.Add(rs);
            return rs;
        }

        public Relation CreateRelation(string Name = "", string Table = "", string ForeignTable = "", int Attributes = 0)
        {
            return new Relation { Name = Name, Table = Table, ForeignTable = ForeignTable, Attributes = Attributes };
        }

        public void Close()
        {
            foreach (var rs in Recordsets.List.ToList()) rs.Close();
            Conn.Close();
            Conn.Dispose();
        }

        internal SqliteCommand Command(string sql, params object[] args)
        {
            var cmd = Conn.CreateCommand();
            cmd.CommandText = sql;
            for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i] ?? DBNull.Value);
            return cmd;
        }

        internal int Exec(string sql, params object[] args)
        {
            lock (Conn) using (var cmd = Command(sql, args)) return cmd.ExecuteNonQuery();
        }

        internal List<object[]> Query(string sql, params object[] args)
        {
            var list = new List<object[]>();
            lock (Conn)
                using (var cmd = Command(sql, args))
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        var row = new object[r.FieldCount];
                        for (int i = 0; i < row.Length; i++) row[i] = Jet.Read(r, i, Jet.TypeOf(r.GetDataTypeName(i)));
                        list.Add(row);
                    }
            return list;
        }

        /// <summary>Next AutoNumber of a table, reserved at AddNew so it can be read before Update.</summary>
        internal long NextCounter(string table, string column, bool rowid)
        {
            long next = Convert.ToInt64(Query("SELECT ifnull(max([" + column + "]), 0) FROM [" + table + "]")[0][0]);
            if (rowid && Query("SELECT 1 FROM sqlite_master WHERE name = 'sqlite_sequence'").Count > 0)
                foreach (var row in Query("SELECT seq FROM sqlite_sequence WHERE name = @p0", table)) next = Math.Max(next, Convert.ToInt64(row[0]));
            long last;
            if (reserved.TryGetValue(table, out last)) next = Math.Max(next, last);
            reserved[table] = next + 1;
            return next + 1;
        }

        /// <summary>Rebuilds a table with new column definitions (SQLite cannot alter a column's constraints).</summary>
        internal void RebuildTable(string table, Func<string, string, string> column)
        {
            string create = (string)Query("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0", table)[0][0];
            int open = create.IndexOf('(');
            var parts = Jet.SplitTopLevel(create.Substring(open + 1, create.LastIndexOf(')') - open - 1))
                           .Select(p => column(Jet.FirstName(p), p) ?? p).ToList();
            var extra = Query("SELECT sql FROM sqlite_master WHERE tbl_name = @p0 AND type IN ('index', 'trigger') AND sql IS NOT NULL", table);
            Exec("PRAGMA legacy_alter_table = ON"); // Jet checks a new rule on later edits only
            Exec("PRAGMA ignore_check_constraints = ON");
            try
            {
                Exec("BEGIN");
                try
                {
                    Exec("CREATE TABLE [" + table + "__new] (" + string.Join(", ", parts) + ")");
                    Exec("INSERT INTO [" + table + "__new] SELECT * FROM [" + table + "]");
                    Exec("DROP TABLE [" + table + "]");
                    Exec("ALTER TABLE [" + table + "__new] RENAME TO [" + table + "]");
                    foreach (var row in extra) Exec((string)row[0]);
                    Exec("COMMIT");
                }
                catch { Exec("ROLLBACK"); throw; }
            }
            finally
            {
                Exec("PRAGMA legacy_alter_table = OFF");
                Exec("PRAGMA ignore_check_constraints = OFF");
            }
        }
    }

    public class Recordsets
    {
        internal readonly List<Recordset> List = new List<Recordset>();
        public int Count { get { return List.Count; } }
        public Recordset this[int Item] { get { return List[Item]; } }
    }

    public class Recordset
    {
        class Row { public long Rid; public object[] Values; }

        readonly Database db;
        readonly string sql, baseTable;
        readonly int type;
        bool hasRid, loaded, deletedCurrent;
        List<Row> rows = new List<Row>();
        int pos, seen;
        int mode; // 0 none, 1 edit, 2 add
        object[] buffer;
        bool[] dirty;
        long newRid;
        internal string[] Names;
        internal DataTypeEnum[] Types;
        List<object[]> baseInfo; // PRAGMA table_info of the base table

        internal Recordset(Database db, string source, int type)
        {
            this.db = db;
            source = source.Trim();
            bool isSql = source.StartsWith("SELECT", StringComparison.OrdinalIgnoreCase);
            baseTable = isSql ? Jet.BaseTable(source) : source.Trim('[', ']');
            this.type = type != 0 ? type : isSql ? 2 : 1;
            string text = isSql ? Jet.ToSqlite(source) : "SELECT * FROM [" + baseTable + "]";
            sql = Regex.Replace(text, @"^\s*SELECT\s", "SELECT [" + baseTable + "]._rowid_ AS __rid__, ", RegexOptions.IgnoreCase);
            hasRid = true;
            try { ReadColumns(); }
            catch (SqliteException)
            {
                if (!isSql) throw;
                sql = text;
                hasRid = false;
                ReadColumns();
            }
            Fields = new Fields { Rs = this, List = Enumerable.Range(0, Names.Length).Select(i => new Field { Rs = this, Index = i }).ToList() };
        }

        void ReadColumns()
        {
            lock (db.Conn)
                using (var cmd = db.Command("SELECT * FROM (" + sql + ") LIMIT 0"))
                using (var r = cmd.ExecuteReader())
                {
                    int skip = hasRid ? 1 : 0;
                    Names = Enumerable.Range(skip, r.FieldCount - skip).Select(r.GetName).ToArray();
                    Types = Enumerable.Range(skip, r.FieldCount - skip).Select(i => Jet.TypeOf(r.GetDataTypeName(i))).ToArray();
                }
        }

        void Load()
        {
            var list = new List<Row>();
            lock (db.Conn)
                using (var cmd = db.Command(sql))
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        int skip = hasRid ? 1 : 0;
                        var row = new Row { Rid = hasRid ? r.GetInt64(0) : -1, Values = new object[Names.Length] };
                        for (int i = 0; i < Names.Length; i++) row.Values[i] = Jet.Coerce(Jet.Read(r, i + skip, Types[i]), Types[i]);
                        list.Add(row);
                    }
            rows = list;
            loaded = true;
            pos = 0;
            seen = rows.Count > 0 ? 1 : 0;
            deletedCurrent = false;
        }

        List<Row> Rows
        {
            get { if (!loaded) Load(); return rows; }
        }

        Row Current
        {
            get
            {
                if (deletedCurrent) throw new DaoException("Record is deleted.");
                if (pos < 0 || pos >= Rows.Count) throw new DaoException("No current record.");
                return rows[pos];
            }
        }

        internal int IndexOf(string name)
        {
            name = name.Trim().Trim('[', ']');
            for (int i = 0; i < Names.Length; i++) if (string.Equals(Names[i], name, StringComparison.OrdinalIgnoreCase)) return i;
            int dot = name.LastIndexOf('.');
            if (dot >= 0) return IndexOf(name.Substring(dot + 1));
            throw new DaoException("Item not found in this collection: " + name);
        }

        internal object GetValue(int i) { return mode != 0 ? buffer[i] : Current.Values[i]; }

        internal void SetValue(int i, object value)
        {
            if (mode == 0) throw new DaoException("Update or CancelUpdate without AddNew or Edit.");
            buffer[i] = Jet.Coerce(value, Types[i]);
            dirty[i] = true;
        }

        public Fields Fields { get; }
        public bool NoMatch { get; private set; }
        public bool EOF { get { return !deletedCurrent && pos >= Rows.Count; } }
        public bool BOF { get { return !deletedCurrent && (pos < 0 || Rows.Count == 0); } }
        public bool Updatable { get { return hasRid && !db.ReadOnly && type <= 2; } }
        public int RecordCount { get { int all = Rows.Count; return type == 1 ? all : Math.Min(seen, all); } }

        public int AbsolutePosition
        {
            get { return deletedCurrent || pos < 0 || pos >= Rows.Count ? -1 : pos; }
            set { Move(value); }
        }

        void Move(int to)
        {
            mode = 0;
            if (to < -1 || to > Rows.Count) throw new DaoException("No current record.");
            pos = to;
            deletedCurrent = false;
            seen = Math.Max(seen, Math.Min(to + 1, rows.Count));
        }

        public void MoveFirst()
        {
            if (Rows.Count == 0) throw new DaoException("No current record.");
            Move(0);
        }

        public void MoveLast(int Options = 0)
        {
            if (Rows.Count == 0) throw new DaoException("No current record.");
            Move(rows.Count - 1);
            seen = rows.Count;
        }

        public void MoveNext()
        {
            if (deletedCurrent) Move(pos);
            else if (EOF) throw new DaoException("No current record.");
            else Move(pos + 1);
        }

        public void MovePrevious()
        {
            if (deletedCurrent) Move(pos - 1);
            else if (BOF) throw new DaoException("No current record.");
            else Move(pos - 1);
        }

        public void FindFirst(string Criteria)
        {
            var test = Jet.Criteria(Criteria, IndexOf);
            for (int i = 0; i < Rows.Count; i++)
                if (Jet.IsTrue(test(rows[i].Values)))
                {
                    Move(i);
                    NoMatch = false;
                    return;
                }
            NoMatch = true;
        }

        void CheckUpdatable()
        {
            if (!Updatable) throw new DaoException("Database or object is read-only.");
        }

        public void Edit()
        {
            CheckUpdatable();
            buffer = (object[])Current.Values.Clone();
            dirty = new bool[Names.Length];
            mode = 1;
        }

        public void AddNew()
        {
            CheckUpdatable();
            buffer = Enumerable.Repeat((object)DBNull.Value, Names.Length).ToArray();
            dirty = new bool[Names.Length];
            newRid = 0;
            foreach (var col in BaseInfo)
            {
                bool rowid = Convert.ToInt64(col[5]) == 1 && BaseInfo.Count(c => Convert.ToInt64(c[5]) > 0) == 1 && string.Equals((string)col[2], "INTEGER", StringComparison.OrdinalIgnoreCase);
                if (!rowid && ((string)col[2] ?? "").IndexOf("COUNTER", StringComparison.OrdinalIgnoreCase) < 0) continue;
                long next = db.NextCounter(baseTable, (string)col[1], rowid);
                if (rowid) newRid = next;
                int i = Array.FindIndex(Names, n => string.Equals(n, (string)col[1], StringComparison.OrdinalIgnoreCase));
                if (i >= 0) { buffer[i] = Jet.Coerce(next, Types[i]); dirty[i] = true; }
            }
            mode = 2;
        }

        List<object[]> BaseInfo
        {
            get { return baseInfo ?? (baseInfo = db.Query("PRAGMA table_info([" + baseTable + "])")); }
        }

        public void Update(int UpdateType = 1, bool Force = false)
        {
            if (mode == 0) throw new DaoException("Update or CancelUpdate without AddNew or Edit.");
            var cols = Enumerable.Range(0, Names.Length).Where(i => dirty[i]).ToList();
            var args = cols.Select(i => Jet.Store(buffer[i])).ToArray();
            string names = string.Join(", ", cols.Select(i => "[" + Names[i] + "]"));
            long rid;
            if (mode == 2)
            {
                db.Exec(cols.Count == 0 ? "INSERT INTO [" + baseTable + "] DEFAULT VALUES"
                    : "INSERT INTO [" + baseTable + "] (" + names + ") VALUES (" + string.Join(", ", cols.Select((c, k) => "@p" + k)) + ")", args);
                rid = newRid != 0 ? newRid : Convert.ToInt64(db.Query("SELECT last_insert_rowid()")[0][0]);
            }
            else
            {
                rid = Current.Rid;
                if (cols.Count > 0)
                    db.Exec("UPDATE [" + baseTable + "] SET " + string.Join(", ", cols.Select((c, k) => "[" + Names[c] + "] = @p" + k))
                        + " WHERE _rowid_ = @p" + cols.Count, args.Concat(new object[] { rid }).ToArray());
            }
            var row = new Row { Rid = rid, Values = buffer };
            foreach (var stored in db.Query("SELECT * FROM [" + baseTable + "] WHERE _rowid_ = @p0", rid))
                for (int c = 0; c < BaseInfo.Count; c++)
                {
                    int i = Array.FindIndex(Names, n => string.Equals(n, (string)BaseInfo[c][1], StringComparison.OrdinalIgnoreCase));
                    if (i >= 0) row.Values[i] = Jet.Coerce(stored[c], Types[i]);
                }
            if (mode == 1) rows[pos] = row;
            else if (loaded) { rows.Add(row); seen++; }
            mode = 0;
        }

        public void CancelUpdate(int UpdateType = 1) { mode = 0; }

        public void Delete()
        {
            CheckUpdatable();
            var row = Current;
            db.Exec("DELETE FROM [" + baseTable + "] WHERE _rowid_ = @p0", row.Rid);
            rows.RemoveAt(pos);
            seen = Math.Max(0, seen - 1);
            deletedCurrent = true;
            mode = 0;
        }

        public void Requery(object NewQueryDef = null)
        {
            mode = 0;
            Load();
        }

        public void Close()
        {
            mode = 0;
            db.Recordsets.List.Remove(this);
        }
    }

    /// <summary>A field of a recordset (Value), or of a table, index or relation (schema).</summary>
    public class Field
    {
        internal Recordset Rs;
        internal int Index;
        internal TableDef Table;
        string name, declared, defaultValue = "", rule = "";
        bool required;

        public string Name
        {
            get { return Rs != null ? Rs.Names[Index] : name; }
            set
            {
                if (Rs != null) throw new DaoException("Can't set this property on a recordset field.");
                if (Table != null && Table.Bound) Table.Db.Exec("ALTER TABLE [" + Table.Name + "] RENAME COLUMN [" + name + "] TO [" + value + "]");
                name = value;
            }
        }

        public object Value
        {
            get { return Rs.GetValue(Index); }
            set { Rs.SetValue(Index, value); }
        }

        public short Type { get; set; } = (short)DataTypeEnum.dbText;
        public int Size { get; set; }
        public int Attributes { get; set; }
        public string ForeignName { get; set; } = "";

        public bool Required
        {
            get { return required; }
            set { if (required != value) { required = value; Rebuild(); } }
        }

        public object DefaultValue
        {
            get { return defaultValue; }
            set
            {
                string s = Convert.ToString(value, CultureInfo.InvariantCulture) ?? "";
                if (s != defaultValue) { defaultValue = s; Rebuild(); }
            }
        }

        public string ValidationRule
        {
            get { return rule; }
            set { if ((value ?? "") != rule) { rule = value ?? ""; Rebuild(); } }
        }

        internal static Field Load(TableDef td, object[] info, string definition)
        {
            var f = new Field { Table = td, name = (string)info[1], declared = (string)info[2], Type = (short)Jet.TypeOf((string)info[2]), required = Convert.ToInt64(info[3]) != 0 };
            f.defaultValue = info[4] as string ?? "";
            if (Convert.ToInt64(info[5]) > 0 && ((string)info[2]).Equals("INTEGER", StringComparison.OrdinalIgnoreCase) || ((string)info[2]).IndexOf("COUNTER", StringComparison.OrdinalIgnoreCase) >= 0)
                f.Attributes = (int)FieldAttributeEnum.dbAutoIncrField;
            var check = definition == null ? null : Regex.Match(definition, @"\bCHECK\s*(\((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\))", RegexOptions.IgnoreCase);
            if (check != null && check.Success) f.rule = check.Groups[1].Value;
            return f;
        }

        void Rebuild()
        {
            if (Table == null || !Table.Bound) return;
            Table.Db.RebuildTable(Table.Name, (col, old) => string.Equals(col, name, StringComparison.OrdinalIgnoreCase)
                ? Definition(Regex.IsMatch(old, @"\bPRIMARY\s+KEY\b", RegexOptions.IgnoreCase), Regex.IsMatch(old, @"\bAUTOINCREMENT\b", RegexOptions.IgnoreCase))
                : null);
        }

        /// <summary>SQLite column definition of this field.</summary>
        internal string Definition(bool primaryKey, bool autoIncrement, bool added = false)
        {
            var t = (DataTypeEnum)Type;
            var sb = new StringBuilder("[" + name + "] ");
            if ((Attributes & (int)FieldAttributeEnum.dbAutoIncrField) != 0 || autoIncrement) sb.Append("INTEGER PRIMARY KEY AUTOINCREMENT");
            else
            {
                sb.Append(string.IsNullOrEmpty(declared) ? Jet.SqlType(t) : declared);
                if (primaryKey) sb.Append(" PRIMARY KEY");
                if (required && (!added || defaultValue.Length > 0) || t == DataTypeEnum.dbBoolean) sb.Append(" NOT NULL");
            }
            string dflt = defaultValue.Length > 0 ? Jet.ToSqlite(defaultValue) : "";
            if (dflt.Length > 0) sb.Append(Regex.IsMatch(dflt, @"^(-?[\d.]+|'.*')$") ? " DEFAULT " + dflt : " DEFAULT (" + dflt + ")");
            else if (t == DataTypeEnum.dbBoolean) sb.Append(" DEFAULT 0");
            if (rule.Length > 0) sb.Append(" CHECK (" + Jet.ToSqlite(rule) + ")");
            return sb.ToString();
        }
    }

    public class Fields : IEnumerable
    {
        internal Recordset Rs;
        internal TableDef Table;
        internal List<Field> List = new List<Field>();

        List<Field> Items { get { return Table != null && Table.Bound ? Table.LoadFields() : List; } }

        public int Count { get { return Items.Count; } }

        public Field this[object Item]
        {
            get
            {
                if (!(Item is string)) return Items[Convert.ToInt32(Item)];
                if (Rs != null) return List[Rs.IndexOf((string)Item)];
                string name = ((string)Item).Trim().Trim('[', ']');
                var f = Items.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                if (f == null) throw new DaoException("Item not found in this collection: " + name);
                return f;
            }
        }

        public void Append(object Object)
        {
            var f = (Field)Object;
            if (Table != null && Table.Bound)
            {
                Table.Db.Exec("ALTER TABLE [" + Table.Name + "] ADD COLUMN " + f.Definition(false, false, true));
                f.Table = Table;
                return;
            }
            f.Table = Table;
            List.Add(f);
        }

        public void Delete(string Name)
        {
            var f = this[Name];
            if (Table != null && Table.Bound) Table.Db.Exec("ALTER TABLE [" + Table.Name + "] DROP COLUMN [" + f.Name + "]");
            else List.Remove(f);
        }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public class IndexFields : Fields { }

    public class TableDefs
    {
        readonly Database db;
        internal TableDefs(Database db) { this.db = db; }

        List<string> Names()
        {
            return db.Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite*'").Select(r => (string)r[0]).ToList();
        }

        public int Count { get { return Names().Count; } }

        public TableDef this[object Item]
        {
            get
            {
                var names = Names();
                string name = Item is string ? names.FirstOrDefault(n => string.Equals(n, ((string)Item).Trim('[', ']'), StringComparison.OrdinalIgnoreCase))
                                             : names[Convert.ToInt32(Item)];
                if (name == null) throw new DaoException("Item not found in this collection: " + Item);
                return new TableDef { Db = db, Name = name };
            }
        }

        public void Append(object Object)
        {
            var td = (TableDef)Object;
            var primary = td.Indexes.List.FirstOrDefault(i => i.Primary);
            var keys = primary == null ? new List<string>() : primary.Fields.List.Select(f => f.Name).ToList();
            bool auto = keys.Count == 1 && td.Fields.List.Any(f => f.Name == keys[0] && (f.Attributes & (int)FieldAttributeEnum.dbAutoIncrField) != 0);
            var defs = td.Fields.List.Select(f => f.Definition(false, false)).ToList();
            if (keys.Count > 0 && !auto) defs.Add("PRIMARY KEY (" + string.Join(", ", keys.Select(k => "[" + k + "]")) + ")");
            db.Exec("CREATE TABLE [" + td.Name + "] (" + string.Join(", ", defs) + ")");
            td.Db = db;
            foreach (var i in td.Indexes.List.Where(i => !i.Primary)) td.Indexes.Create(i);
        }
    }

    public class TableDef
    {
        internal Database Db;
        string name;

        public TableDef()
        {
            Fields = new Fields { Table = this };
            Indexes = new Indexes { Table = this };
        }

        internal bool Bound { get { return Db != null; } }

        public string Name
        {
            get { return name; }
            set
            {
                if (Bound && name != null) Db.Exec("ALTER TABLE [" + name + "] RENAME TO [" + value + "]");
                name = value;
            }
        }

        public Fields Fields { get; }
        public Indexes Indexes { get; }

        internal List<Field> LoadFields()
        {
            string create = (string)Db.Query("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0", name)[0][0];
            int open = create.IndexOf('(');
            var parts = Jet.SplitTopLevel(create.Substring(open + 1, create.LastIndexOf(')') - open - 1));
            return Db.Query("PRAGMA table_info([" + name + "])")
                     .Select(info => Field.Load(this, info, parts.FirstOrDefault(p => string.Equals(Jet.FirstName(p), (string)info[1], StringComparison.OrdinalIgnoreCase))))
                     .ToList();
        }

        public Field CreateField(string Name = null, object Type = null, object Size = null)
        {
            return new Field { Name = Name, Type = (short)(Type == null || Type == System.Type.Missing ? 10 : Convert.ToInt32(Type)), Size = Size == null || Size == System.Type.Missing ? 0 : Convert.ToInt32(Size) };
        }

        public Index CreateIndex(string Name = null) { return new Index { Name = Name }; }
    }

    public class Index
    {
        public string Name { get; set; }
        public bool Unique { get; set; }
        public bool Primary { get; set; }
        public bool Required { get; set; }
        public IndexFields Fields { get; } = new IndexFields();

        public Field CreateField(string Name = null, object Type = null, object Size = null) { return new Field { Name = Name }; }
    }

    public class Indexes
    {
        internal TableDef Table;
        internal readonly List<Index> List = new List<Index>();

        public int Count { get { return List.Count; } }

        public void Append(object Object)
        {
            var i = (Index)Object;
            List.Add(i);
            if (Table.Bound) Create(i);
        }

        internal void Create(Index i)
        {
            Table.Db.Exec("CREATE " + (i.Unique || i.Primary ? "UNIQUE " : "") + "INDEX [" + Table.Name + "_" + i.Name + "] ON [" + Table.Name + "] ("
                          + string.Join(", ", i.Fields.List.Select(f => "[" + f.Name + "]")) + ")");
        }
    }

    public class Relation
    {
        public string Name { get; set; }
        public string Table { get; set; }
        public string ForeignTable { get; set; }
        public int Attributes { get; set; }
        public Fields Fields { get; } = new Fields();

        public Field CreateField(string Name = null, object Type = null, object Size = null)
        {
            return new Field { Name = Name, Type = (short)(Type == null || Type == System.Type.Missing ? 10 : Convert.ToInt32(Type)) };
        }
    }

    /// <summary>Relations are kept by triggers: cascades on the primary table, a check on the foreign one.</summary>
    public class Relations
    {
        readonly Database db;
        readonly List<Relation> list = new List<Relation>();
        internal Relations(Database db) { this.db = db; }

        public int Count { get { return list.Count; } }

        public void Append(object Object)
        {
            var r = (Relation)Object;
            var pairs = r.Fields.List;
            Func<string, string> match = side => string.Join(" AND ", pairs.Select(f => "[" + f.ForeignName + "] = " + side + ".[" + f.Name + "]"));
            string pk = "[" + r.Table + "]", fk = "[" + r.ForeignTable + "]";
            if ((r.Attributes & (int)RelationAttributeEnum.dbRelationDeleteCascade) != 0)
                db.Exec("CREATE TRIGGER [" + r.Name + "_delete] AFTER DELETE ON " + pk + " BEGIN DELETE FROM " + fk + " WHERE " + match("OLD") + "; END");
            if ((r.Attributes & (int)RelationAttributeEnum.dbRelationUpdateCascade) != 0)
                db.Exec("CREATE TRIGGER [" + r.Name + "_update] AFTER UPDATE ON " + pk + " BEGIN UPDATE " + fk + " SET "
                        + string.Join(", ", pairs.Select(f => "[" + f.ForeignName + "] = NEW.[" + f.Name + "]")) + " WHERE " + match("OLD") + "; END");
            if ((r.Attributes & (int)RelationAttributeEnum.dbRelationDontEnforce) == 0)
                db.Exec("CREATE TRIGGER [" + r.Name + "_insert] BEFORE INSERT ON " + fk + " WHEN "
                        + string.Join(" AND ", pairs.Select(f => "NEW.[" + f.ForeignName + "] IS NOT NULL"))
                        + " AND NOT EXISTS (SELECT 1 FROM " + pk + " WHERE " + string.Join(" AND ", pairs.Select(f => "[" + f.Name + "] = NEW.[" + f.ForeignName + "]"))
                        + ") BEGIN SELECT RAISE(ABORT, 'You cannot add or change a record because a related record is required in table ''" + r.Table + "''.'); END");
            list.Add(r);
        }
    }

    [SqliteFunction(Name = "like", Arguments = 2, FuncType = FunctionType.Scalar)]
    class JetLike : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            if (args[0] is DBNull || args[1] is DBNull || args[0] == null || args[1] == null) return DBNull.Value;
            return Jet.Like(Convert.ToString(args[1], CultureInfo.InvariantCulture), Convert.ToString(args[0], CultureInfo.InvariantCulture)) ? 1L : 0L;
        }
    }

    [SqliteFunction(Name = "Val", Arguments = 1, FuncType = FunctionType.Scalar)]
    class JetVal : SqliteFunction
    {
        public override object Invoke(object[] args) { return Jet.Val(args[0]); }
    }

    /// <summary>Jet SQL and criteria: tokens, translation to SQLite, evaluation, values.</summary>
    static class Jet
    {
        class Tok
        {
            public char Kind; // n number, s string, d date, i identifier, o operator
            public string Text;
            public object Value;
            public bool Space, Bracket;
        }

        static readonly Regex number = new Regex(@"\G(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?");

        static List<Tok> Tokenize(string s)
        {
            var list = new List<Tok>();
            int i = 0;
            while (true)
            {
                bool space = false;
                while (i < s.Length && char.IsWhiteSpace(s[i])) { i++; space = true; }
                if (i >= s.Length) return list;
                char c = s[i];
                var t = new Tok { Space = space };
                if (c == '\'' || c == '"')
                {
                    var sb = new StringBuilder();
                    for (i++; ; i++)
                    {
                        if (i >= s.Length) throw new DaoException("Syntax error in string in expression: " + s);
                        if (s[i] == c && i + 1 < s.Length && s[i + 1] == c) sb.Append(s[i++]);
                        else if (s[i] == c) break;
                        else sb.Append(s[i]);
                    }
                    i++;
                    t.Kind = 's'; t.Value = sb.ToString();
                }
                else if (c == '#' || c == '[')
                {
                    int j = s.IndexOf(c == '#' ? '#' : ']', i + 1);
                    if (j < 0) throw new DaoException("Syntax error in expression: " + s);
                    t.Text = s.Substring(i + 1, j - i - 1);
                    if (c == '#') { t.Kind = 'd'; t.Value = DateTime.Parse(t.Text, CultureInfo.InvariantCulture); }
                    else { t.Kind = 'i'; t.Bracket = true; }
                    i = j + 1;
                }
                else if (number.Match(s, i).Success && (char.IsDigit(c) || c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    t.Kind = 'n'; t.Text = number.Match(s, i).Value; t.Value = double.Parse(t.Text, CultureInfo.InvariantCulture);
                    i += t.Text.Length;
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    int j = i;
                    while (j < s.Length && (char.IsLetterOrDigit(s[j]) || s[j] == '_')) j++;
                    t.Kind = 'i'; t.Text = s.Substring(i, j - i);
                    i = j;
                }
                else
                {
                    string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                    t.Kind = 'o'; t.Text = two == "<=" || two == ">=" || two == "<>" ? two : c.ToString();
                    i += t.Text.Length;
                }
                list.Add(t);
            }
        }

        static bool IsWord(Tok t, string w) { return t != null && t.Kind == 'i' && !t.Bracket && string.Equals(t.Text, w, StringComparison.OrdinalIgnoreCase); }

        public static string ToSqlite(string jet)
        {
            var toks = Tokenize(jet);
            var sb = new StringBuilder();
            for (int k = 0; k < toks.Count; k++)
            {
                var t = toks[k];
                if (t.Kind == 'o' && t.Text == ";") continue;
                if (sb.Length > 0 && t.Space) sb.Append(' ');
                bool call = k + 1 < toks.Count && toks[k + 1].Text == "(";
                if (t.Kind == 's') sb.Append("'" + ((string)t.Value).Replace("'", "''") + "'");
                else if (t.Kind == 'd') sb.Append(((DateTime)t.Value).ToOADate().ToString("R", CultureInfo.InvariantCulture));
                else if (t.Bracket) sb.Append(string.Join(".", t.Text.Split('.').Select(p => "[" + p + "]")));
                else if (IsWord(t, "True")) sb.Append("-1");
                else if (IsWord(t, "False")) sb.Append("0");
                else if (call && IsWord(t, "Len")) sb.Append("length");
                else if (call && IsWord(t, "UCase")) sb.Append("upper");
                else if (call && IsWord(t, "LCase")) sb.Append("lower");
                else if (t.Kind == 'o' && t.Text == "&") sb.Append("||");
                else sb.Append(t.Text);
            }
            return sb.ToString();
        }

        /// <summary>The table whose rows a SELECT edits: the one named "T.*", else the first after FROM.</summary>
        public static string BaseTable(string jetSql)
        {
            var toks = Tokenize(jetSql);
            for (int k = 0; k + 2 < toks.Count && !IsWord(toks[k], "FROM"); k++)
                if (toks[k].Kind == 'i' && toks[k + 1].Text == "." && toks[k + 2].Text == "*") return toks[k].Text;
            int from = toks.FindIndex(t => IsWord(t, "FROM"));
            var table = toks.Skip(from + 1).FirstOrDefault(t => t.Kind == 'i');
            if (from < 0 || table == null) throw new DaoException("Syntax error in FROM clause: " + jetSql);
            return table.Text;
        }

        /// <summary>Compiles Jet criteria into a test over a row's values.</summary>
        public static Func<object[], object> Criteria(string criteria, Func<string, int> column)
        {
            var p = new Parser { Toks = Tokenize(criteria), Column = column };
            var f = p.Or();
            if (p.Pos < p.Toks.Count) throw new DaoException("Syntax error in expression: " + criteria);
            return f;
        }

        /// <summary>Recursive descent over OR, AND, NOT, comparisons, [NOT] LIKE, Is [Not] Null, ( ).</summary>
        class Parser
        {
            public List<Tok> Toks;
            public int Pos;
            public Func<string, int> Column;

            Tok Peek { get { return Pos < Toks.Count ? Toks[Pos] : null; } }
            bool Word(string w) { if (!IsWord(Peek, w)) return false; Pos++; return true; }
            bool Op(string o) { if (Peek == null || Peek.Kind != 'o' || Peek.Text != o) return false; Pos++; return true; }

            public Func<object[], object> Or()
            {
                var a = And();
                while (Word("OR")) { var x = a; var b = And(); a = r => { object u = x(r), v = b(r); return IsTrue(u) || IsTrue(v) ? (object)true : u == null || v == null ? null : (object)false; }; }
                return a;
            }

            Func<object[], object> And()
            {
                var a = Not();
                while (Word("AND")) { var x = a; var b = Not(); a = r => { object u = x(r), v = b(r); return IsFalse(u) || IsFalse(v) ? (object)false : u == null || v == null ? null : (object)true; }; }
                return a;
            }

            Func<object[], object> Not()
            {
                if (!Word("NOT")) return Compare();
                var a = Not();
                return r => { object u = a(r); return u == null ? null : (object)!IsTrue(u); };
            }

            Func<object[], object> Compare()
            {
                var a = Primary();
                foreach (var op in new[] { "<=", ">=", "<>", "=", "<", ">" })
                    if (Op(op))
                    {
                        var b = Primary();
                        return r => { int? c = Jet.Compare(a(r), b(r), op == "=" || op == "<>"); return c == null ? null : (object)Test(op, c.Value); };
                    }
                bool not = Word("NOT");
                if (Word("LIKE"))
                {
                    var b = Primary();
                    return r => { object u = a(r), v = b(r); return u == null || v == null ? null : (object)(Like(Text(u), Text(v)) != not); };
                }
                if (not) throw new DaoException("Syntax error after NOT.");
                if (!Word("IS")) return a;
                bool isNot = Word("NOT");
                if (!Word("NULL")) throw new DaoException("Syntax error after IS.");
                return r => (a(r) == null) != isNot;
            }

            Func<object[], object> Primary()
            {
                var t = Peek;
                if (t == null) throw new DaoException("Syntax error: expression ends too early.");
                Pos++;
                if (t.Kind == 'o' && t.Text == "(")
                {
                    var a = Or();
                    if (!Op(")")) throw new DaoException("Syntax error: missing ).");
                    return a;
                }
                if (t.Kind == 'o' && t.Text == "-" && Peek != null && Peek.Kind == 'n') { object v = -(double)Toks[Pos++].Value; return r => v; }
                if (t.Kind == 'n' || t.Kind == 's' || t.Kind == 'd') { object v = t.Value; return r => v; }
                if (t.Kind != 'i') throw new DaoException("Syntax error at " + t.Text);
                if (IsWord(t, "NULL")) return r => null;
                if (IsWord(t, "TRUE")) return r => true;
                if (IsWord(t, "FALSE")) return r => false;
                string name = t.Text;
                while (Peek != null && Peek.Text == "." && Pos + 1 < Toks.Count && Toks[Pos + 1].Kind == 'i') { name += "." + Toks[Pos + 1].Text; Pos += 2; }
                int i = Column(name);
                return r => r[i] is DBNull ? null : r[i];
            }
        }

        public static bool IsTrue(object v) { return v != null && (v is bool ? (bool)v : v is string ? false : Convert.ToDouble(v) != 0); }

        static bool IsFalse(object v) { return v != null && !IsTrue(v); }

        static bool Test(string op, int c)
        {
            switch (op)
            {
                case "=": return c == 0;
                case "<>": return c != 0;
                case "<": return c < 0;
                case ">": return c > 0;
                case "<=": return c <= 0;
                default: return c >= 0;
            }
        }

        static bool Numeric(object v, out double d)
        {
            d = 0;
            if (v is string) return double.TryParse((string)v, NumberStyles.Float, CultureInfo.InvariantCulture, out d);
            if (v is DateTime) d = ((DateTime)v).ToOADate();
            else if (v is bool) d = (bool)v ? -1 : 0;
            else d = Convert.ToDouble(v, CultureInfo.InvariantCulture);
            return true;
        }

        static int? Compare(object a, object b, bool equality)
        {
            if (a == null || b == null) return null;
            double x, y;
            if ((!(a is string) || !(b is string)) && Numeric(a, out x) && Numeric(b, out y)) return x.CompareTo(y);
            if (equality) return string.Equals(Text(a), Text(b), StringComparison.OrdinalIgnoreCase) ? 0 : 1;
            return string.Compare(Text(a), Text(b), StringComparison.CurrentCultureIgnoreCase);
        }

        static string Text(object v) { return Convert.ToString(v, CultureInfo.CurrentCulture); }

        static readonly Dictionary<string, Regex> likes = new Dictionary<string, Regex>();

        /// <summary>Jet LIKE: * any run, ? one character, # one digit, [abc] [a-z] [!abc]; case-insensitive.</summary>
        public static bool Like(string value, string pattern)
        {
            Regex re;
            lock (likes)
                if (!likes.TryGetValue(pattern, out re))
                {
                    var sb = new StringBuilder("^");
                    for (int i = 0; i < pattern.Length; i++)
                    {
                        char c = pattern[i];
                        int end = c == '[' ? pattern.IndexOf(']', i + 1) : -1;
                        if (c == '*') sb.Append(".*");
                        else if (c == '?') sb.Append('.');
                        else if (c == '#') sb.Append("[0-9]");
                        else if (end > i)
                        {
                            string set = pattern.Substring(i + 1, end - i - 1);
                            bool neg = set.StartsWith("!");
                            if (neg) set = set.Substring(1);
                            sb.Append(set.Length == 0 ? (neg ? "!" : "") : (neg ? "[^" : "[") + Regex.Escape(set).Replace(@"\-", "-").Replace("]", @"\]") + "]");
                            i = end;
                        }
                        else sb.Append(Regex.Escape(c.ToString()));
                    }
                    likes[pattern] = re = new Regex(sb.Append('$').ToString(), RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.CultureInvariant);
                }
            return re.IsMatch(value);
        }

        /// <summary>VB/Jet Val: the number at the start of the text, blanks ignored; 0 when there is none.</summary>
        public static double Val(object v)
        {
            if (v == null || v is DBNull) return 0;
            if (!(v is string)) return Convert.ToDouble(v, CultureInfo.InvariantCulture);
            var m = Regex.Match(Regex.Replace((string)v, @"[\s]", ""), @"^[+-]?(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?");
            return m.Success ? double.Parse(m.Value, CultureInfo.InvariantCulture) : 0;
        }

        /// <summary>DAO type of a column from its declared SQLite type; 0 when unknown.</summary>
        public static DataTypeEnum TypeOf(string decl)
        {
            string d = (decl ?? "").ToUpperInvariant();
            if (d.Length == 0) return 0;
            if (d.Contains("BIT") || d.Contains("BOOL") || d.Contains("YESNO") || d.Contains("LOGICAL")) return DataTypeEnum.dbBoolean;
            if (d.Contains("BYTE") || d.Contains("TINYINT")) return DataTypeEnum.dbByte;
            if (d.Contains("SHORT") || d.Contains("SMALLINT")) return DataTypeEnum.dbInteger;
            if (d.Contains("CURRENCY") || d.Contains("MONEY")) return DataTypeEnum.dbCurrency;
            if (d.Contains("SINGLE")) return DataTypeEnum.dbSingle;
            if (d.Contains("DOUBLE") || d.Contains("REAL") || d.Contains("FLOAT") || d.Contains("NUMERIC") || d.Contains("DECIMAL")) return DataTypeEnum.dbDouble;
            if (d.Contains("DATE") || d.Contains("TIME")) return DataTypeEnum.dbDate;
            if (d.Contains("MEMO") || d.Contains("LONGTEXT") || d.Contains("NOTE")) return DataTypeEnum.dbMemo;
            if (d.Contains("CHAR") || d.Contains("TEXT") || d.Contains("STRING") || d.Contains("CLOB")) return DataTypeEnum.dbText;
            if (d.Contains("INT") || d.Contains("LONG") || d.Contains("COUNTER")) return DataTypeEnum.dbLong;
            if (d.Contains("BLOB") || d.Contains("BINARY")) return DataTypeEnum.dbLongBinary;
            return 0;
        }

        public static string SqlType(DataTypeEnum t)
        {
            switch (t)
            {
                case DataTypeEnum.dbBoolean: return "BIT";
                case DataTypeEnum.dbByte: return "BYTE";
                case DataTypeEnum.dbInteger: return "SHORT";
                case DataTypeEnum.dbLong: return "LONG";
                case DataTypeEnum.dbCurrency: return "CURRENCY";
                case DataTypeEnum.dbSingle: return "SINGLE";
                case DataTypeEnum.dbDouble: return "DOUBLE";
                case DataTypeEnum.dbDate: return "DATETIME";
                case DataTypeEnum.dbMemo: return "MEMO";
                case DataTypeEnum.dbText: return "TEXT";
                default: return "BLOB";
            }
        }

        /// <summary>A cell as stored, without Mono.Data.Sqlite's own date parsing.</summary>
        public static object Read(SqliteDataReader r, int i, DataTypeEnum t)
        {
            if (r.IsDBNull(i)) return null;
            if (t == DataTypeEnum.dbDate)
                try { return r.GetDouble(i); } catch (InvalidCastException) { return r.GetString(i); }
            try { return r.GetValue(i); }
            catch (Exception)
            {
                try { return r.GetDouble(i); } catch (InvalidCastException) { return r.GetString(i); }
            }
        }

        static double Number(object v)
        {
            if (v is DateTime) return ((DateTime)v).ToOADate();
            if (v is bool) return (bool)v ? -1 : 0;
            if (v is string) return double.Parse((string)v, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture);
            return Convert.ToDouble(v, CultureInfo.InvariantCulture);
        }

        /// <summary>A value as a field of type t holds it (DBNull for Null).</summary>
        public static object Coerce(object v, DataTypeEnum t)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            switch (t)
            {
                case DataTypeEnum.dbBoolean:
                    bool b;
                    return v is bool ? v : v is string && bool.TryParse((string)v, out b) ? b : (object)(Number(v) != 0);
                case DataTypeEnum.dbByte: return Convert.ToByte(Number(v));
                case DataTypeEnum.dbInteger: return Convert.ToInt16(Number(v));
                case DataTypeEnum.dbLong: return Convert.ToInt32(Number(v));
                case DataTypeEnum.dbCurrency: return Convert.ToDecimal(Number(v));
                case DataTypeEnum.dbSingle: return Convert.ToSingle(Number(v));
                case DataTypeEnum.dbDouble: return Number(v);
                case DataTypeEnum.dbDate:
                    if (v is DateTime) return v;
                    if (v is string) return DateTime.Parse((string)v, CultureInfo.CurrentCulture);
                    return DateTime.FromOADate(Number(v));
                case DataTypeEnum.dbText:
                case DataTypeEnum.dbMemo:
                    return v as string ?? Convert.ToString(v, CultureInfo.CurrentCulture);
                default:
                    return v is long && (long)v >= int.MinValue && (long)v <= int.MaxValue ? (int)(long)v : v;
            }
        }

        /// <summary>A field's value as SQLite stores it: dates as OLE Automation numbers, Yes/No as -1/0.</summary>
        public static object Store(object v)
        {
            if (v is DateTime) return ((DateTime)v).ToOADate();
            if (v is bool) return (bool)v ? -1L : 0L;
            if (v is decimal || v is float) return Convert.ToDouble(v);
            return v;
        }

        /// <summary>Splits a CREATE TABLE body at its top-level commas.</summary>
        public static List<string> SplitTopLevel(string body)
        {
            var parts = new List<string>();
            int depth = 0, start = 0;
            char quote = '\0';
            for (int i = 0; i < body.Length; i++)
            {
                char c = body[i];
                if (quote != '\0') { if (c == quote) quote = '\0'; }
                else if (c == '\'' || c == '"' || c == '`') quote = c;
                else if (c == '[') quote = ']';
                else if (c == '(') depth++;
                else if (c == ')') depth--;
                else if (c == ',' && depth == 0) { parts.Add(body.Substring(start, i - start).Trim()); start = i + 1; }
            }
            parts.Add(body.Substring(start).Trim());
            return parts;
        }

        /// <summary>The column a definition starts with (unquoted).</summary>
        public static string FirstName(string definition)
        {
            var m = Regex.Match(definition, "^\\s*(?:\\[([^\\]]*)\\]|\"([^\"]*)\"|`([^`]*)`|([^\\s(]+))");
            return m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Success ? m.Groups[3].Value : m.Groups[4].Value;
        }
    }
}
