// T-SQL to SQLite translation, data definition and the catalog of the SQL Server stand-in.
using System.Globalization;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed partial class Engine
{
    static readonly Dictionary<string, string> Funcs = new(StringComparer.OrdinalIgnoreCase)
    {
        ["left"] = "tsql_left", ["isnull"] = "ifnull", ["is_srvrolemember"] = "tsql_srvrole",
    };

    /// <summary>
    /// Rewrites the tokens of one statement for SQLite and lists the variables it reads.
    /// </summary>
    string Translate(List<Token> t, Frame f, out HashSet<string> vars)
    {
        vars = new HashSet<string>();
        var sb = new StringBuilder();
        var closeExtra = new Stack<int>();   // paren depths that close an object_id lookup
        int depth = 0;
        Token prevTok = null;
        void Emit(string s, bool tight = false)
        {
            if (sb.Length > 0 && !tight && sb[^1] != '.' && sb[^1] != '(') sb.Append(' ');
            sb.Append(s);
        }
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            var next = i + 1 < t.Count ? t[i + 1] : null;
            if ((k.Is("dbo") || (k.Kind == TK.Bracket && k.Name.Equals("dbo", StringComparison.OrdinalIgnoreCase))) && next != null && next.IsOp(".")) { i++; prevTok = k; continue; }
            switch (k.Kind)
            {
                case TK.Str:
                    Emit("'" + k.StrValue.Replace("'", "''") + "'");
                    break;
                case TK.Global:
                    var g = k.Text.ToLowerInvariant();
                    // Only @@IDENTITY and @@ROWCOUNT are carried through, as the variables
                    // @__identity and @__rowcount; any other global, such as @@ERROR or
                    // @@TRANCOUNT, reads as 0 here, while SQL Server gives its real value.
                    if (g == "@@identity" || g == "@@rowcount") { var v = g == "@@identity" ? "@__identity" : "@__rowcount"; vars.Add(v); Emit(v); }
                    else Emit("0");
                    break;
                case TK.Var:
                    vars.Add(k.Text.ToLowerInvariant());
                    Emit(k.Text.ToLowerInvariant());
                    break;
                case TK.Op:
                    if (k.Text == "(") { depth++; Emit("(", prevTok != null && (prevTok.Kind == TK.Word)); }
                    else if (k.Text == ")")
                    {
                        sb.Append(')');
                        if (closeExtra.Count > 0 && closeExtra.Peek() == depth) { closeExtra.Pop(); sb.Append(')'); }
                        depth--;
                    }
                    else if (k.Text == "+" && IsStringChain(t, i)) Emit("||");
                    else if (k.Text == "." || k.Text == ",") sb.Append(k.Text);
                    else Emit(k.Text);
                    break;
                case TK.Word:
                    if (next != null && next.IsOp("("))
                    {
                        if (k.Is("update") && i + 3 < t.Count && t[i + 3].IsOp(")"))
                        { Emit("tsql_updated('" + t[i + 2].Name.Replace("'", "''") + "')"); i += 3; prevTok = t[i]; continue; }
                        if (k.Is("object_id"))
                        { Emit("(select id from __objects where name="); depth++; sb.Append('('); closeExtra.Push(depth); i++; prevTok = t[i]; continue; }
                        if (Funcs.TryGetValue(k.Text, out var fn)) { Emit(fn); prevTok = k; continue; }
                    }
                    if (k.Is("insert") && next != null && !next.Is("into")) { Emit("insert into"); break; }
                    if (k.Is("delete") && next != null && !next.Is("from")) { Emit("delete from"); break; }
                    Emit(k.Text);
                    break;
                default:
                    Emit(k.Text);
                    break;
            }
            prevTok = k;
        }
        return sb.ToString();
    }

    static readonly HashSet<string> ChainStops = new(StringComparer.OrdinalIgnoreCase)
    { "select", "from", "where", "and", "or", "set", "then", "else", "when", "end", "as", "on", "values", "into", "case", "not",
      "is", "like", "in", "order", "group", "by", "having", "return", "if", "begin", "between", "exists" };
    static readonly HashSet<string> StringFuncs = new(StringComparer.OrdinalIgnoreCase)
    { "left", "ltrim", "rtrim", "upper", "lower", "replace", "char", "nchar", "space" };

    /// <summary>
    /// T-SQL's + joins strings when one of its operands is a string: a literal, a CAST or CONVERT
    /// to a character type, or a string function, anywhere in the same chain of + operands.
    /// </summary>
    static bool IsStringChain(List<Token> t, int plus)
    {
        bool Operand(int from, int step)
        {
            int i = from;
            while (i >= 0 && i < t.Count)
            {
                var k = t[i];
                if (k.IsOp(",") || k.IsOp("=") || k.IsOp("<") || k.IsOp(">") || k.IsOp("<>") || k.IsOp("<=") || k.IsOp(">=") || k.IsOp(";")) return false;
                if (k.Kind == TK.Word && ChainStops.Contains(k.Text)) return false;
                if (k.Kind == TK.Str) return true;
                if (k.IsOp(step > 0 ? "(" : ")"))
                {
                    int d = 0, j = i;
                    for (; j >= 0 && j < t.Count; j += step)
                    {
                        if (t[j].IsOp("(")) d += step; else if (t[j].IsOp(")")) d -= step;
                        if (t[j].Kind == TK.Word && (t[j].Text.Contains("char", StringComparison.OrdinalIgnoreCase) || t[j].Is("text") || t[j].Is("ntext")) && d != 0) return true;
                        if (d == 0) break;
                    }
                    int open = step > 0 ? i : j;
                    if (open > 0 && t[open - 1].Kind == TK.Word && StringFuncs.Contains(t[open - 1].Text)) return true;
                    i = j + step;
                    continue;
                }
                if (k.IsOp(step > 0 ? ")" : "(")) return false;
                i += step;
            }
            return false;
        }
        return Operand(plus - 1, -1) || Operand(plus + 1, 1);
    }

    Frame trigFrame;
    readonly HashSet<string> activeTriggers = new(StringComparer.OrdinalIgnoreCase);

    void RegisterFunctions()
    {
        // A negative length is clamped to 0 and gives an empty string, where SQL Server's LEFT
        // raises an invalid length error.
        db.CreateFunction("tsql_left", (object s, long n) => s is DBNull || s == null ? null : Str(s).Substring(0, (int)Math.Min(Math.Max(n, 0), Str(s).Length)));
        db.CreateFunction("tsql_srvrole", (string role) =>
        {
            // Only the sysadmin role is looked up, in __logins for the current login; any other
            // role name gives 0, while SQL Server also checks its other fixed roles and gives NULL
            // for a name that is no role.
            if (!string.Equals(role, "sysadmin", StringComparison.OrdinalIgnoreCase)) return 0L;
            var r = Query("select sysadmin from __logins where name=$n", ("$n", cur?.Login ?? ""));
            return r.Count > 0 ? Convert.ToInt64(r[0][0]) : 0L;
        });
        // A datetime column takes the dates SQL Server's datetime holds, 1753 to 9999.
        db.CreateFunction("tsql_datetime", (object v) =>
            v is null || !DateTime.TryParse(Str(v), CultureInfo.InvariantCulture, DateTimeStyles.None, out var d) || d.Year >= 1753 ? 1L
            : throw new SqlError("The conversion of a nvarchar data type to a datetime data type resulted in an out-of-range value.", 242), true);
        // With no trigger frame or no set of updated columns, every column counts as updated; SQL
        // Server allows UPDATE() only inside a trigger.
        db.CreateFunction("tsql_updated", (string col) => trigFrame?.Updated == null || trigFrame.Updated.Contains(col) ? 1L : 0L);
    }

    static string Str(object o) => Convert.ToString(o, CultureInfo.InvariantCulture);

    // ---------------------------------------------------------------- tables

    sealed class ColDef { public string Name, Type; public int Length, Prec, Scale; public bool Null = true, Identity, Pk; public string Sql; }

    static List<List<Token>> SplitComma(List<Token> t, int from, int to)
    {
        var res = new List<List<Token>>(); var curr = new List<Token>(); int d = 0;
        for (int i = from; i < to; i++)
        {
            if (t[i].IsOp("(")) d++; else if (t[i].IsOp(")")) d--;
            if (d == 0 && t[i].IsOp(",")) { res.Add(curr); curr = new(); continue; }
            curr.Add(t[i]);
        }
        if (curr.Count > 0) res.Add(curr);
        return res;
    }

    static int Close(List<Token> t, int open)
    {
        int d = 0;
        for (int i = open; i < t.Count; i++) { if (t[i].IsOp("(")) d++; else if (t[i].IsOp(")") && --d == 0) return i; }
        throw new SqlError("Incorrect syntax: a parenthesis is not closed.", 102);
    }

    ColDef ParseColumn(List<Token> c, Frame f)
    {
        var d = new ColDef { Name = c[0].Name, Type = c.Count > 1 ? c[1].Name.ToLowerInvariant() : "int" };
        int i = 2;
        if (i < c.Count && c[i].IsOp("("))
        {
            int e = Close(c, i);
            var nums = c.GetRange(i + 1, e - i - 1).Where(x => x.Kind == TK.Num).Select(x => int.Parse(x.Text)).ToList();
            if (d.Type == "numeric") { d.Prec = nums.ElementAtOrDefault(0); d.Scale = nums.ElementAtOrDefault(1); }
            else d.Length = nums.ElementAtOrDefault(0);
            i = e + 1;
        }
        if (d.Type is "int" or "bit" or "datetime" or "image" or "ntext")
            d.Length = d.Type switch { "int" => 4, "bit" => 1, "datetime" => 8, _ => 16 };
        if (d.Type == "int") d.Prec = 10;
        string def = null; bool unique = false;
        for (; i < c.Count; i++)
        {
            // The seed and increment of IDENTITY(seed, increment) are skipped, and the column
            // becomes SQLite's AUTOINCREMENT key, so numbering does not follow a seed or step SQL
            // Server would take from them.
            if (c[i].Is("identity")) { d.Identity = true; if (i + 1 < c.Count && c[i + 1].IsOp("(")) i = Close(c, i + 1); }
            else if (c[i].Is("not") && i + 1 < c.Count && c[i + 1].Is("null")) { d.Null = false; i++; }
            else if (c[i].Is("null")) d.Null = true;
            else if (c[i].Is("primary")) { d.Pk = true; i++; }
            else if (c[i].Is("unique")) unique = true;
            else if (c[i].Is("default"))
            {
                var e = new List<Token>();
                int dd = 0;
                for (i++; i < c.Count; i++)
                {
                    if (dd == 0 && e.Count > 0 && (c[i].Is("not") || c[i].Is("null") || c[i].Is("constraint") || c[i].Is("primary") || c[i].Is("unique"))) { i--; break; }
                    if (c[i].IsOp("(")) dd++; else if (c[i].IsOp(")")) dd--;
                    e.Add(c[i]);
                }
                def = Translate(e, f, out _);
            }
        }
        bool chars = d.Type.Contains("char") || d.Type.Contains("text");
        string typeText = d.Type + (d.Type == "numeric" ? $"({d.Prec},{d.Scale})" : d.Type.Contains("char") ? $"({d.Length})" : "");
        // SQLite does not enforce a char length, so an overlong string is stored whole where SQL
        // Server refuses it as truncated; the datetime check passes any value that does not parse
        // as a date, where SQL Server raises a conversion error.
        d.Sql = d.Identity ? $"[{d.Name}] INTEGER PRIMARY KEY AUTOINCREMENT"
            : $"[{d.Name}] {typeText}{(chars ? " COLLATE NOCASE" : "")}{(d.Null ? "" : " NOT NULL")}{(def != null ? " DEFAULT (" + def + ")" : "")}{(unique ? " UNIQUE" : "")}"
              + (d.Type == "datetime" ? $" CHECK (tsql_datetime([{d.Name}]))" : "");
        return d;
    }

    void CreateTable(List<Token> t, Frame f)
    {
        int i = 2;
        if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
        string name = t[i].Name;
        int open = i + 1, close = Close(t, open);
        var cols = new List<ColDef>(); var pk = new List<string>(); var extra = new List<string>();
        foreach (var part in SplitComma(t, open + 1, close))
        {
            int j = 0;
            if (part[0].Is("constraint")) j = 2;
            if (part[j].Is("primary") || part[j].Is("unique"))
            {
                int o = part.FindIndex(x => x.IsOp("("));
                var keys = part.GetRange(o + 1, Close(part, o) - o - 1).Where(x => x.IsName && !x.Is("asc") && !x.Is("desc")).Select(x => x.Name).ToList();
                if (part[j].Is("primary")) pk.AddRange(keys); else extra.Add("UNIQUE (" + string.Join(",", keys.Select(k => "[" + k + "]")) + ")");
                continue;
            }
            cols.Add(ParseColumn(part, f));
        }
        foreach (var c in cols) if (pk.Contains(c.Name, StringComparer.OrdinalIgnoreCase)) c.Pk = true;
        var defs = cols.Select(c => c.Sql).ToList();
        var nonIdPk = cols.Where(c => c.Pk && !c.Identity).Select(c => "[" + c.Name + "]").ToList();
        // With an identity column present, a primary key declared on other columns is left out,
        // because that column already is SQLite's key; in SQL Server an identity column is no key
        // by itself, and the declared key is kept.
        if (nonIdPk.Count > 0 && !cols.Any(c => c.Identity)) defs.Add("PRIMARY KEY (" + string.Join(",", nonIdPk) + ")");
        defs.AddRange(extra);
        Exec($"create table [{name}] ({string.Join(", ", defs)})");
        Exec("insert into __objects(name,type) values ($n,'U')", ("$n", name));
        long id = ObjectId(name);
        int colid = 0;
        foreach (var c in cols) AddCatalogColumn(id, c, ++colid);
    }

    long ObjectId(string name) => Convert.ToInt64(Query("select id from __objects where name=$n", ("$n", name))[0][0]);

    void AddCatalogColumn(long id, ColDef c, int colid) =>
        Exec("insert into __cols values ($o,$n,$c,$t,$x,$l,$p,$s,$nl,$st,$pk)", ("$o", id), ("$n", c.Name), ("$c", colid), ("$t", c.Type),
            ("$x", XTypes.TryGetValue(c.Type, out var x) ? x : 231), ("$l", c.Length), ("$p", c.Prec), ("$s", c.Scale),
            ("$nl", c.Null && !c.Identity ? 1 : 0), ("$st", c.Identity ? 1 : 0), ("$pk", c.Pk || c.Identity ? 1 : 0));

    void AlterTable(List<Token> t, Frame f)
    {
        int i = 2;
        if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
        string name = t[i].Name;
        var rows = Query("select id from __objects where name=$n and type='U'", ("$n", name));
        if (rows.Count == 0) throw new SqlError($"Cannot find the object \"{name}\" because it does not exist or you do not have permissions.", 4902);
        long id = Convert.ToInt64(rows[0][0]);
        i++;
        if (t[i].Is("add"))
        {
            foreach (var part in SplitComma(t, i + 1, t.Count))
            {
                var c = ParseColumn(part[0].Is("column") ? part.Skip(1).ToList() : part, f);
                Exec($"alter table [{name}] add column {c.Sql}");
                var next = Convert.ToInt32(Query("select ifnull(max(colid),0)+1 from __cols where objid=$o", ("$o", id))[0][0]);
                AddCatalogColumn(id, c, next);
            }
        }
        else if (t[i].Is("drop"))
        {
            int j = i + 1;
            if (t[j].Is("column")) j++;
            foreach (var part in SplitComma(t, j, t.Count))
            {
                var col = part[0].Name;
                Exec($"alter table [{name}] drop column [{col}]");
                Exec("delete from __cols where objid=$o and name=$n", ("$o", id), ("$n", col));
            }
        }
        else if (t[i].Is("alter") && t[i + 1].Is("column"))
        {
            // SQLite keeps its column; the catalog takes the new type, length and nullability.
            var c = ParseColumn(t.Skip(i + 2).ToList(), f);
            Exec("update __cols set type=$t, xtype=$x, length=$l, prec=$p, scale=$s, isnullable=$nl where objid=$o and name=$n",
                ("$t", c.Type), ("$x", XTypes.TryGetValue(c.Type, out var x) ? x : 231), ("$l", c.Length), ("$p", c.Prec), ("$s", c.Scale),
                ("$nl", c.Null ? 1 : 0), ("$o", id), ("$n", c.Name));
        }
        else throw new SqlError($"Incorrect syntax near '{t[i].Text}'.", 102);
    }

    void Drop(List<Token> t, Frame f)
    {
        string kind = t[1].Text.ToLowerInvariant();
        int i = 2;
        if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
        string name = t[i].Name;
        var rows = Query("select id, type from __objects where name=$n", ("$n", name));
        if (rows.Count == 0)
            throw new SqlError($"Cannot drop the {kind} '{name}', because it does not exist or you do not have permission.", 3701);
        long id = Convert.ToInt64(rows[0][0]);
        Exec("delete from __cols where objid=$o", ("$o", id));
        Exec("delete from __objects where id=$o", ("$o", id));
        DropModule(name);
    }

    void DropModule(string name)
    {
        if (!modules.Remove(name, out var m)) return;
        Exec("delete from __objects where name=$n", ("$n", name));
        if (m.Kind == "TR" && !modules.Values.Any(x => x.Kind == "TR" && x.Table.Equals(m.Table, StringComparison.OrdinalIgnoreCase)))
        {
            Exec($"drop trigger if exists [__log_{m.Table}_i]");
            Exec($"drop trigger if exists [__log_{m.Table}_u]");
            Exec($"drop trigger if exists [__log_{m.Table}_d]");
        }
    }

    // ---------------------------------------------------------------- procedures, functions, triggers

    void CreateModule(ModuleStmt m)
    {
        var name = ModuleName(m.T);
        var code = m.Kind switch { "procedure" => "P", "function" => "FN", _ => "TR" };
        var exists = Query("select id from __objects where name=$n", ("$n", name)).Count > 0;
        if (m.Alter && !exists) throw new SqlError($"Invalid object name '{name}'.", 208);
        if (!m.Alter && exists) throw new SqlError($"There is already an object named '{name}' in the database.", 2714);
        // ALTER keeps the CREATE form of the text, as SQL Server shows it.
        var text = m.Alter ? "CREATE" + m.Text.Substring(5) : m.Text;
        var mod = Load(name, text, true);
        if (exists) Exec("update __objects set text=$t, parent=$p where name=$n", ("$t", text), ("$p", mod.Table), ("$n", name));
        else Exec("insert into __objects(name,type,parent,text) values ($n,$c,$p,$t)", ("$n", name), ("$c", code), ("$p", mod.Table), ("$t", text));
        long id = ObjectId(name);
        Exec("delete from __cols where objid=$o", ("$o", id));
        int colid = 0;
        foreach (var p in mod.Params)
        {
            var tt = Lexer.Tokenize(p.Name + " " + p.Type);
            var c = ParseColumn(tt, null);
            c.Name = p.Name;
            AddCatalogColumn(id, c, ++colid);
        }
    }

    static string ModuleName(List<Token> t)
    {
        int i = 2;
        if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
        return t[i].Name;
    }

    /// <summary>
    /// Parses a module; with check, its statements are compiled first, as SQL Server does when the
    /// module is created, so a statement it can't run is refused then and the old module stays.
    /// </summary>
    Module Load(string name, string text, bool check = false)
    {
        var t = Lexer.Tokenize(text);
        var m = new Module { Name = name };
        var kind = t[1].Text.ToLowerInvariant();
        int i = 2;
        if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
        i++;
        if (kind == "trigger")
        {
            m.Kind = "TR";
            i++; // ON
            if (i + 2 < t.Count && t[i + 1].IsOp(".")) i += 2;
            m.Table = t[i].Name;
            for (i++; i < t.Count && !t[i].Is("as"); i++)
                if (t[i].Is("insert") || t[i].Is("update") || t[i].Is("delete")) m.Events.Add(t[i].Text.ToLowerInvariant());
            m.Body = Parser.Parse(text, t, i + 1);
            EnsureLogTriggers(m.Table);
        }
        else
        {
            m.Kind = kind == "function" ? "FN" : "P";
            int end = i;
            bool paren = i < t.Count && t[i].IsOp("(");
            if (paren) end = Close(t, i);
            else while (end < t.Count && !t[end].Is("as") && !t[end].Is("with")) end++;
            foreach (var part in SplitComma(t, paren ? i + 1 : i, end))
            {
                if (part.Count == 0 || part[0].Kind != TK.Var) continue;
                int j = 1;
                if (part[j].Is("as")) j++;
                var type = part[j].Text; j++;
                if (j < part.Count && part[j].IsOp("(")) { int e = Close(part, j); type += string.Concat(part.GetRange(j, e - j + 1).Select(x => x.Text)); j = e + 1; }
                m.Params.Add((part[0].Text, type));
            }
            i = paren ? end + 1 : end;
            if (m.Kind == "FN")
            {
                while (i < t.Count && !t[i].Is("as") && !t[i].Is("begin") && !t[i].Is("return")) i++;
            }
            else while (i < t.Count && !t[i].Is("as")) i++;
            if (i < t.Count && t[i].Is("as")) i++;
            m.Body = Parser.Parse(text, t, i);
        }
        if (check) CheckModule(m);
        if (m.Kind == "FN") RegisterUdf(m);
        modules[name] = m;
        return m;
    }

    void CheckModule(Module m)
    {
        // A trigger's statements read inserted, which has the shape of its table.
        if (m.Kind == "TR")
        {
            Exec("drop table if exists temp.inserted");
            Exec($"create temp table inserted as select * from main.[{m.Table}] where 0");
        }
        foreach (var st in m.Body) Check(st);
    }

    void Check(Stmt st)
    {
        switch (st)
        {
            case BlockStmt b: foreach (var x in b.Body) Check(x); return;
            case IfStmt i: Compile("select " + Translate(i.Cond, null, out _)); Check(i.Then); if (i.Else != null) Check(i.Else); return;
            case WhileStmt w: Compile("select " + Translate(w.Cond, null, out _)); Check(w.Body); return;
            case SqlStmt q:
                // SQLite refuses to prepare a statement that names a table which does not exist
                // yet, whereas SQL Server's deferred name resolution lets a module be created
                // before its tables.
                if (q.T[0].Is("select") || q.T[0].Is("insert") || q.T[0].Is("update") || q.T[0].Is("delete")) Compile(Translate(q.T, null, out _));
                else if (!q.T[0].Is("create") && !q.T[0].Is("alter") && !q.T[0].Is("drop") && !q.T[0].Is("grant") && !q.T[0].Is("use"))
                    throw new SqlError($"Incorrect syntax near '{q.T[0].Text}'.", 102);
                return;
        }
    }

    void Compile(string sql)
    {
        using var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        Wrap(() => { cmd.Prepare(); return 0; });
    }

    void RegisterUdf(Module m)
    {
        db.CreateFunction(m.Name, (object[] args) =>
        {
            var f = new Frame();
            // Parameters beyond the given arguments become NULL and extra arguments are ignored,
            // where SQL Server refuses a call whose argument count does not match.
            for (int i = 0; i < m.Params.Count; i++) f.Vars[m.Params[i].Name.ToLowerInvariant()] = Coerce(i < args.Length ? args[i] ?? DBNull.Value : DBNull.Value, m.Params[i].Type);
            ExecList(m.Body, f);
            return f.ReturnValue is DBNull ? null : f.ReturnValue;
        });
    }

    void EnsureLogTriggers(string table)
    {
        Exec($"create trigger if not exists [__log_{table}_i] after insert on [{table}] begin insert into __changes values ('{table}', new.rowid); end");
        Exec($"create trigger if not exists [__log_{table}_u] after update on [{table}] begin insert into __changes values ('{table}', new.rowid); end");
        Exec($"create trigger if not exists [__log_{table}_d] after delete on [{table}] begin insert into __changes values ('{table}', null); end");
    }

    void FireTriggers(string table, string ev, HashSet<string> updated, long count)
    {
        var ids = Query("select distinct rid from __changes where tbl=$t and rid is not null", ("$t", table)).Select(r => Convert.ToInt64(r[0])).ToList();
        Exec("delete from __changes");
        // A trigger does not fire itself again, as with SQL Server's RECURSIVE_TRIGGERS OFF.
        foreach (var m in modules.Values.Where(m => m.Kind == "TR" && m.Table.Equals(table, StringComparison.OrdinalIgnoreCase) && m.Events.Contains(ev) && !activeTriggers.Contains(m.Name)).ToList())
        {
            activeTriggers.Add(m.Name);
            if (++depth > 32) throw new SqlError("Maximum trigger nesting level exceeded (limit 32).", 217);
            var saved = trigFrame;
            long savedCount = cur.RowCount;
            try
            {
                Exec("drop table if exists temp.inserted");
                Exec($"create temp table inserted as select * from main.[{table}] where rowid in ({string.Join(",", ids.DefaultIfEmpty(-1))})");
                trigFrame = new Frame { Updated = updated };
                cur.RowCount = count;
                ExecList(m.Body, trigFrame);
            }
            finally { trigFrame = saved; depth--; cur.RowCount = savedCount; activeTriggers.Remove(m.Name); }
        }
    }
}
