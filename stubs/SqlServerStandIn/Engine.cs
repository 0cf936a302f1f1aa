// T-SQL interpreter of the SQL Server stand-in: runs the program's batches, procedures, functions
// and triggers on SQLite, translating only where SQLite's dialect differs.
using System.Globalization;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed class SqlError : Exception
{
    public int Number;
    public SqlError(string msg, int number = 50000) : base(msg) { Number = number; }
}

sealed class Column
{
    public string Name, Decl;
    public bool Identity;
}

sealed class Result
{
    public List<Column> Columns;              // null: no result set, only a count
    public List<object[]> Rows;
    public long Count;
    public byte CurCmd;                       // 0xC1 select, 0xC3 insert, 0xC5 update, 0xC4 delete, 0 other
}

sealed class Session
{
    public string Login = "";
    public bool FmtOnly;
    public object Identity = DBNull.Value;
    public long RowCount;
    public List<Result> Output = new();
    public int? ReturnStatus;
}

sealed class Frame
{
    public Dictionary<string, object> Vars = new();
    public object ReturnValue = DBNull.Value;
    public bool Returned;
    public HashSet<string> Updated;           // columns of update(col) inside a trigger
}

sealed class Module
{
    public string Name, Kind, Table;          // Table: a trigger's table
    public List<(string Name, string Type)> Params = new();
    public List<Stmt> Body;
    public List<string> Events = new();
}

sealed partial class Engine
{
    readonly SqliteConnection db;
    readonly object gate = new();
    readonly Dictionary<string, Module> modules = new(StringComparer.OrdinalIgnoreCase);
    Session cur;
    int depth;

    public Engine(string file, string schemaFile, string firstLogin, string firstPassword)
    {
        bool fresh = !File.Exists(file);
        db = new SqliteConnection("Data Source=" + file);
        db.Open();
        RegisterFunctions();
        if (fresh)
        {
            Exec(Catalog);
            Exec("insert into __logins(name,password,sysadmin,windows) values ($n,$p,1,0)", ("$n", firstLogin), ("$p", firstPassword));
            SeedTypes();
            if (schemaFile != null)
            {
                var s = new Session { Login = firstLogin };
                foreach (var batch in SplitGo(File.ReadAllText(schemaFile)))
                {
                    try { Run(s, batch); }
                    catch (SqlError e) { throw new SqlError("schema: " + e.Message + "\n" + batch); }
                }
            }
        }
        else
        {
            foreach (var r in Query("select name, type, text from __objects where type in ('P','FN','TR')"))
                Load((string)r[0], (string)r[2]);
        }
    }

    const string Catalog = @"
create table __logins(name text collate nocase primary key, password text, sysadmin int, windows int);
create table __objects(id integer primary key autoincrement, name text collate nocase unique, type text, parent text collate nocase, text text);
create table __cols(objid int, name text collate nocase, colid int, type text, xtype int, length int, prec int, scale int, isnullable int, colstat int, ispk int);
create table __changes(tbl text collate nocase, rid int);
create table systypes(name text collate nocase, xtype int);
create view sysobjects as select id, name, type, type as xtype, 0 as category, (select id from __objects p where p.name=o.parent) as parent_obj from __objects o;
create view syscolumns as select objid as id, name, colid, xtype, length, prec, scale, isnullable, colstat from __cols;
create view syscomments as select id, 1 as colid, text from __objects where type in ('P','FN','TR');
";

    void SeedTypes()
    {
        foreach (var kv in XTypes) Exec("insert into systypes values ($n,$x)", ("$n", kv.Key), ("$x", kv.Value));
    }

    static readonly Dictionary<string, int> XTypes = new(StringComparer.OrdinalIgnoreCase)
    {
        ["image"] = 34, ["int"] = 56, ["datetime"] = 61, ["ntext"] = 99, ["bit"] = 104, ["numeric"] = 108, ["varchar"] = 167,
        ["nvarchar"] = 231,
    };

    public static IEnumerable<string> SplitGo(string script)
    {
        var sb = new StringBuilder();
        foreach (var line in script.Replace("\r\n", "\n").Split('\n'))
        {
            if (line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase))
            {
                if (sb.ToString().Trim().Length > 0) yield return sb.ToString();
                sb.Clear();
            }
            else sb.Append(line).Append("\r\n");
        }
        if (sb.ToString().Trim().Length > 0) yield return sb.ToString();
    }

    // ---------------------------------------------------------------- logins

    public string CheckLogin(string user, string password)
    {
        lock (gate)
        {
            var r = Query("select password, windows from __logins where name=$n", ("$n", user));
            if (r.Count == 0 || Convert.ToInt32(r[0][1]) == 1 || (string)r[0][0] != password)
                return $"Login failed for user '{user}'.";
            return null;
        }
    }

    // ---------------------------------------------------------------- entry points

    public void Run(Session s, string batch, Dictionary<string, object> args = null)
    {
        lock (gate)
        {
            cur = s; depth = 0;
            var f = new Frame();
            if (args != null) foreach (var kv in args) f.Vars[kv.Key.ToLowerInvariant()] = kv.Value;
            ExecList(Parser.Parse(batch), f);
        }
    }

    public void RunProc(Session s, string name, List<(string Name, object Value)> args)
    {
        lock (gate)
        {
            cur = s; depth = 0;
            s.ReturnStatus = CallProc(name, args);
        }
    }

    // ---------------------------------------------------------------- statements

    void ExecList(List<Stmt> list, Frame f)
    {
        foreach (var st in list) { ExecStmt(st, f); if (f.Returned) return; }
    }

    void ExecStmt(Stmt st, Frame f)
    {
        switch (st)
        {
            case NoopStmt: return;
            case BlockStmt b: ExecList(b.Body, f); return;
            case IfStmt i:
                if (EvalBool(i.Cond, f)) ExecStmt(i.Then, f); else if (i.Else != null) ExecStmt(i.Else, f);
                return;
            case WhileStmt w:
                // WHILE stops silently after 100000 iterations in this stub, unlike SQL Server,
                // which keeps looping until the condition is false.
                for (int n = 0; n < 100000 && !f.Returned && EvalBool(w.Cond, f); n++) ExecStmt(w.Body, f);
                return;
            case ReturnStmt r:
                f.ReturnValue = r.Expr == null ? DBNull.Value : Eval(r.Expr, f);
                f.Returned = true;
                return;
            case DeclareStmt d:
                foreach (var (v, init) in d.Vars) f.Vars[v] = init == null ? DBNull.Value : Eval(init, f);
                return;
            case SetStmt s:
                if (s.Var != null) { f.Vars[s.Var] = Eval(s.Expr, f); return; }
                // Only SET FMTONLY has an effect in this stub, and other options such as SET
                // NOCOUNT are ignored, so each DML statement still reports its count, unlike SQL
                // Server, which applies them.
                if (s.Option.Count >= 2 && s.Option[0].Is("fmtonly")) cur.FmtOnly = s.Option[1].Is("on");
                return;
            case ExecStmt e: DoExec(e, f); return;
            case ModuleStmt m: CreateModule(m); return;
            case SqlStmt q: ExecSql(q.T, f); return;
        }
    }

    void DoExec(ExecStmt e, Frame f)
    {
        if (e.Dynamic != null)
        {
            var text = Convert.ToString(Eval(e.Dynamic, f));
            var inner = new Frame();
            ExecList(Parser.Parse(text), inner);
            return;
        }
        var args = e.Args.Select(a => (a.Name, Eval(a.Expr, f))).ToList();
        CallProc(e.Proc, args);
    }

    int CallProc(string name, List<(string Name, object Value)> args)
    {
        if (SystemProc(name, args, out int st)) return st;
        if (!modules.TryGetValue(name, out var m) || m.Kind != "P")
            throw new SqlError($"Could not find stored procedure '{name}'.", 2812);
        var f = new Frame();
        // In this stub, named arguments that match no parameter and surplus positional arguments
        // are ignored, and an unsupplied parameter becomes NULL; SQL Server raises an error in
        // each of these cases, or uses a declared default.
        for (int i = 0; i < m.Params.Count; i++)
        {
            var pm = m.Params[i];
            object v = DBNull.Value; bool given = false;
            foreach (var a in args)
                if (a.Name != null && a.Name.Equals(pm.Name, StringComparison.OrdinalIgnoreCase)) { v = a.Value; given = true; }
            if (!given && i < args.Count && args[i].Name == null) { v = args[i].Value; given = true; }
            f.Vars[pm.Name.ToLowerInvariant()] = Coerce(v, pm.Type);
        }
        if (++depth > 32) throw new SqlError("Maximum stored procedure nesting level exceeded (limit 32).", 217);
        try { ExecList(m.Body, f); } finally { depth--; }
        return f.ReturnValue is DBNull ? 0 : Convert.ToInt32(f.ReturnValue);
    }

    /// <summary>Parameter values take the declared type of the parameter.</summary>
    static object Coerce(object v, string type)
    {
        if (v is DBNull || v == null) return DBNull.Value;
        var t = type.ToLowerInvariant();
        try
        {
            // For int, an empty or blank string becomes NULL here, where SQL Server gives 0; bit
            // keeps any integer instead of becoming 1, and there is no int range check.
            if (t.StartsWith("int") || t == "bit")
                return v is string s0 && s0.Trim() == "" ? DBNull.Value : Convert.ToInt64(v is bool b ? (b ? 1 : 0) : v, CultureInfo.InvariantCulture);
            // numeric becomes a double here rather than SQL Server's exact decimal, and an empty
            // string gives NULL where SQL Server raises a conversion error.
            if (t.StartsWith("numeric"))
                return v is string s1 && s1.Trim() == "" ? DBNull.Value : Convert.ToDouble(v, CultureInfo.InvariantCulture);
            if (t.Contains("char") || t.Contains("text")) return v is byte[] ? v : Convert.ToString(v, CultureInfo.InvariantCulture);
        }
        catch (FormatException) { throw new SqlError($"Error converting data type to {type}.", 8114); }
        return v;
    }

    bool EvalBool(List<Token> cond, Frame f) =>
        Convert.ToInt64(Scalar("select case when (" + Translate(cond, f, out var vars) + ") then 1 else 0 end", vars, f)) == 1;

    object Eval(List<Token> expr, Frame f)
    {
        if (expr.Count == 0) return DBNull.Value;
        return Scalar("select (" + Translate(expr, f, out var vars) + ")", vars, f);
    }

    object Scalar(string sql, HashSet<string> vars, Frame f)
    {
        using var cmd = Command(sql, vars, f);
        var o = cmd.ExecuteScalar();
        return o ?? DBNull.Value;
    }

    SqliteCommand Command(string sql, HashSet<string> vars, Frame f)
    {
        var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        foreach (var v in vars)
        {
            object val = v switch
            {
                "@__identity" => cur.Identity,
                "@__rowcount" => cur.RowCount,
                _ => f.Vars.TryGetValue(v, out var x) ? x : DBNull.Value
            };
            cmd.Parameters.AddWithValue(v, ToSqlite(val));
        }
        return cmd;
    }

    public static object ToSqlite(object v) => v switch
    {
        null => DBNull.Value,
        bool b => b ? 1L : 0L,
        decimal d => (double)d,
        DateTime dt => dt.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture),
        Guid g => g.ToString(),
        _ => v
    };

    // ---------------------------------------------------------------- plain statements

    void ExecSql(List<Token> t, Frame f)
    {
        var k = t[0].Text.ToLowerInvariant();
        switch (k)
        {
            // USE and GRANT do nothing in this stub, unlike SQL Server, which switches the
            // database or grants the permission.
            case "use": case "grant": return;
            case "create":
                if (t.Count > 1 && t[1].Is("table")) { CreateTable(t, f); return; }
                break;
            case "alter":
                if (t.Count > 1 && t[1].Is("table")) { AlterTable(t, f); return; }
                break;
            case "drop": Drop(t, f); return;
            case "select":
                if (t.Count > 2 && t[1].Kind == TK.Var && t[2].IsOp("=")) { SelectAssign(t, f); return; }
                Select(t, f); return;
            case "insert": Dml(t, f, 0xC3); return;
            case "update": Dml(t, f, 0xC5); return;
            case "delete": Dml(t, f, 0xC4); return;
        }
        throw new SqlError($"Incorrect syntax near '{t[0].Text}'.", 102);
    }

    static T Wrap<T>(Func<T> a)
    {
        // A SQLite error is reported as number 50000 plus the SQLite error code, not with SQL
        // Server's own error numbers.
        try { return a(); }
        catch (SqliteException e) { throw new SqlError(e.Message.Replace("SQLite Error " + e.SqliteErrorCode + ": ", ""), 50000 + e.SqliteErrorCode); }
    }

    void Select(List<Token> t, Frame f)
    {
        var sql = Translate(t, f, out var vars);
        using var cmd = Command(sql, vars, f);
        var res = new Result { CurCmd = 0xC1, Rows = new(), Columns = new() };
        Wrap(() =>
        {
            using var r = cmd.ExecuteReader();
            for (int i = 0; i < r.FieldCount; i++)
            {
                string decl = "";
                try { decl = r.GetDataTypeName(i); } catch { }
                res.Columns.Add(new Column { Name = r.GetName(i), Decl = decl });
            }
            // The declared type comes without its precision and scale; a numeric column takes
            // them from the catalog.
            if (res.Columns.Any(c => c.Decl == "numeric"))
            {
                var schema = r.GetSchemaTable();
                for (int i = 0; i < res.Columns.Count; i++)
                {
                    if (res.Columns[i].Decl != "numeric") continue;
                    var row = schema.Rows[i];
                    var ps = Query("select c.prec, c.scale from __cols c inner join __objects o on o.id=c.objid where o.name=$t and c.name=$c",
                        ("$t", Convert.ToString(row["BaseTableName"])), ("$c", Convert.ToString(row["BaseColumnName"])));
                    if (ps.Count > 0) res.Columns[i].Decl += $"({ps[0][0]},{ps[0][1]})";
                }
            }
            while (r.Read())
            {
                // With FMTONLY on, the query still runs here and only its rows are dropped; SQL
                // Server returns metadata without running the statement.
                if (cur.FmtOnly) break;
                var row = new object[r.FieldCount];
                r.GetValues(row);
                res.Rows.Add(row);
            }
            return 0;
        });
        // Declared types come from the tables; an identity column is declared INTEGER.
        foreach (var c in res.Columns) c.Identity = c.Decl == "INTEGER";
        res.Count = res.Rows.Count;
        cur.RowCount = res.Count;
        cur.Output.Add(res);
    }

    void SelectAssign(List<Token> t, Frame f)
    {
        // SELECT @a = expr, @b = expr [FROM …]: the last row's values are assigned.
        var names = new List<string>();
        var body = new List<Token> { t[0] };
        int d = 0;
        for (int i = 1; i < t.Count; i++)
        {
            if (d == 0 && t[i].Kind == TK.Var && i + 1 < t.Count && t[i + 1].IsOp("=") && (t[i - 1].IsOp(",") || i == 1))
            { names.Add(t[i].Text.ToLowerInvariant()); i++; continue; }
            if (t[i].IsOp("(")) d++; else if (t[i].IsOp(")")) d--;
            body.Add(t[i]);
        }
        using var cmd = Command(Translate(body, f, out var vars), vars, f);
        long n = 0;
        Wrap(() =>
        {
            using var r = cmd.ExecuteReader();
            while (r.Read()) { n++; for (int i = 0; i < names.Count; i++) f.Vars[names[i]] = r.GetValue(i); }
            return 0;
        });
        cur.RowCount = n;
    }

    void Dml(List<Token> t, Frame f, byte curcmd)
    {
        string table = TargetTable(t);
        bool hasTriggers = table != null && modules.Values.Any(m => m.Kind == "TR" && m.Table.Equals(table, StringComparison.OrdinalIgnoreCase));
        if (hasTriggers) Exec("delete from __changes");
        var sql = Translate(t, f, out var vars);
        long n;
        using (var cmd = Command(sql, vars, f)) n = Wrap(() => cmd.ExecuteNonQuery());
        // After any insert, the identity becomes SQLite's last inserted rowid, even for a table
        // with no identity column, where SQL Server's @@IDENTITY would be NULL.
        if (curcmd == 0xC3) cur.Identity = Scalar("select last_insert_rowid()", new(), f);
        cur.RowCount = n;
        cur.Output.Add(new Result { Count = n, CurCmd = curcmd });
        if (hasTriggers) FireTriggers(table, curcmd == 0xC3 ? "insert" : curcmd == 0xC5 ? "update" : "delete", curcmd == 0xC3 ? null : curcmd == 0xC5 ? SetColumns(t) : new(), n);
    }

    static string TargetTable(List<Token> t)
    {
        int i = 1;
        if (i < t.Count && (t[i].Is("into") || t[i].Is("from"))) i++;
        if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
        return i < t.Count && t[i].IsName ? t[i].Name : null;
    }

    static HashSet<string> SetColumns(List<Token> t)
    {
        var res = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        int i = t.FindIndex(x => x.Is("set"));
        int d = 0;
        for (i++; i > 0 && i < t.Count; i++)
        {
            if (d == 0 && (t[i].Is("from") || t[i].Is("where"))) break;
            if (t[i].IsOp("(")) d++; else if (t[i].IsOp(")")) d--;
            if (d == 0 && t[i].IsOp("=") && t[i - 1].IsName) res.Add(t[i - 1].Name);
        }
        return res;
    }

    // ---------------------------------------------------------------- helpers for the host

    void Exec(string sql, params (string, object)[] ps)
    {
        using var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
        Wrap(() => cmd.ExecuteNonQuery());
    }

    List<object[]> Query(string sql, params (string, object)[] ps)
    {
        using var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
        var list = new List<object[]>();
        Wrap(() =>
        {
            using var r = cmd.ExecuteReader();
            while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); list.Add(row); }
            return 0;
        });
        return list;
    }
}
