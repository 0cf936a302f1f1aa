// Statement parser of the SQL Server stand-in: splits T-SQL batches and procedure bodies into
// statements, with IF/ELSE, BEGIN…END, WHILE, RETURN, DECLARE, SET and EXEC.
namespace SqlServerStandIn;

abstract class Stmt { }
sealed class SqlStmt : Stmt { public List<Token> T; }
sealed class IfStmt : Stmt { public List<Token> Cond; public Stmt Then, Else; }
sealed class WhileStmt : Stmt { public List<Token> Cond; public Stmt Body; }
sealed class BlockStmt : Stmt { public List<Stmt> Body = new(); }
sealed class ReturnStmt : Stmt { public List<Token> Expr; }
sealed class DeclareStmt : Stmt { public List<(string Var, List<Token> Init)> Vars = new(); }
sealed class SetStmt : Stmt { public string Var; public List<Token> Expr; public List<Token> Option; }
sealed class ExecStmt : Stmt { public string Proc; public List<(string Name, List<Token> Expr)> Args = new(); public List<Token> Dynamic; }
sealed class ModuleStmt : Stmt { public bool Alter; public string Kind; public List<Token> T; public string Text; }
sealed class NoopStmt : Stmt { }

sealed class Parser
{
    static readonly HashSet<string> Starts = new(StringComparer.OrdinalIgnoreCase)
    { "select", "insert", "update", "delete", "create", "alter", "drop", "if", "begin", "end", "else", "return", "declare",
      "set", "exec", "execute", "use", "grant", "while" };

    readonly List<Token> t;
    readonly string src;
    int p;

    Parser(string text) { src = text; t = Lexer.Tokenize(text); }

    public static List<Stmt> Parse(string text) => new Parser(text).ParseAll();
    public static List<Stmt> Parse(string text, List<Token> tokens, int from) { var ps = new Parser(text); ps.t.Clear(); ps.t.AddRange(tokens); ps.p = from; return ps.ParseAll(); }

    List<Stmt> ParseAll()
    {
        var list = new List<Stmt>();
        while (p < t.Count)
        {
            if (t[p].IsOp(";")) { p++; continue; }
            list.Add(ParseStatement());
        }
        return list;
    }

    Token Cur => p < t.Count ? t[p] : null;
    bool At(string w) => p < t.Count && t[p].Is(w);

    Stmt ParseStatement()
    {
        while (Cur != null && Cur.IsOp(";")) p++;
        var c = Cur;
        if (c == null) return new NoopStmt();
        if (c.Is("begin"))
        {
            p++;
            var b = new BlockStmt();
            while (Cur != null && !At("end")) { if (Cur.IsOp(";")) { p++; continue; } b.Body.Add(ParseStatement()); }
            if (Cur == null) throw new SqlError($"Incorrect syntax near '{t[^1].Text}'.", 102);
            p++;
            return b;
        }
        if (c.Is("if") || c.Is("while"))
        {
            p++;
            var cond = Collect("if");
            var then = ParseStatement();
            if (c.Is("while")) return new WhileStmt { Cond = cond, Body = then };
            Stmt els = null;
            while (Cur != null && Cur.IsOp(";")) p++;
            if (At("else")) { p++; els = ParseStatement(); }
            return new IfStmt { Cond = cond, Then = then, Else = els };
        }
        if (c.Is("return"))
        {
            p++;
            var r = new ReturnStmt();
            if (Cur != null && !(Cur.Kind == TK.Word && Starts.Contains(Cur.Text)) && !Cur.IsOp(";")) r.Expr = Collect("return");
            return r;
        }
        if (c.Is("declare"))
        {
            p++;
            var d = new DeclareStmt();
            while (Cur != null && Cur.Kind == TK.Var)
            {
                string v = Cur.Text.ToLowerInvariant(); p++;
                if (At("as")) p++;
                // the type: a word with an optional (n[,m])
                if (Cur != null && Cur.IsName) p++;
                if (Cur != null && Cur.IsOp("(")) SkipParens();
                List<Token> init = null;
                if (Cur != null && Cur.IsOp("=")) { p++; init = CollectUntilComma(); }
                d.Vars.Add((v, init));
                if (Cur != null && Cur.IsOp(",")) p++; else break;
            }
            return d;
        }
        if (c.Is("set"))
        {
            p++;
            if (Cur != null && Cur.Kind == TK.Var)
            {
                var s = new SetStmt { Var = Cur.Text.ToLowerInvariant() };
                p++;
                if (Cur != null && Cur.IsOp("=")) p++;
                s.Expr = Collect("set");
                return s;
            }
            return new SetStmt { Option = Collect("set") };
        }
        if (c.Is("exec") || c.Is("execute")) { p++; return ParseExecBody(); }
        if ((c.Is("create") || c.Is("alter")) && p + 1 < t.Count &&
            (t[p + 1].Is("proc") || t[p + 1].Is("procedure") || t[p + 1].Is("function") || t[p + 1].Is("trigger")))
        {
            // CREATE or ALTER of a procedure, function or trigger takes every remaining token of
            // the batch, even after other statements; SQL Server requires it to be the first
            // statement in its batch.
            var m = new ModuleStmt { Alter = c.Is("alter"), Kind = t[p + 1].Text.ToLowerInvariant(), T = t.GetRange(p, t.Count - p) };
            m.Text = src != null && t.Count > 0 && t[^1].Stop <= src.Length ? src.Substring(t[p].Start, t[^1].Stop - t[p].Start) : string.Join(" ", m.T);
            if (m.Kind == "proc") m.Kind = "procedure";
            p = t.Count;
            return m;
        }
        var first = Cur;
        p++;
        var body = new List<Token> { first };
        body.AddRange(Collect(first.Text.ToLowerInvariant()));
        return new SqlStmt { T = body };
    }

    void SkipParens()
    {
        int d = 0;
        do { if (Cur.IsOp("(")) d++; else if (Cur.IsOp(")")) d--; p++; } while (d > 0 && Cur != null);
    }

    Stmt ParseExecBody()
    {
        var e = new ExecStmt();
        if (Cur != null && Cur.IsOp("("))
        {
            p++;
            int st = p, d = 1;
            while (Cur != null) { if (Cur.IsOp("(")) d++; else if (Cur.IsOp(")") && --d == 0) break; p++; }
            e.Dynamic = t.GetRange(st, p - st);
            p++;
            return e;
        }
        // the name, without owner and database parts
        var name = Cur.Name; p++;
        while (Cur != null && Cur.IsOp(".")) { p++; if (Cur != null && Cur.IsName) { name = Cur.Name; p++; } }
        e.Proc = name;
        while (Cur != null && !(Cur.Kind == TK.Word && Starts.Contains(Cur.Text)) && !Cur.IsOp(";"))
        {
            string pname = null;
            if (Cur.Kind == TK.Var && p + 1 < t.Count && t[p + 1].IsOp("=")) { pname = Cur.Text.ToLowerInvariant(); p += 2; }
            e.Args.Add((pname, CollectUntilComma()));
            if (Cur != null && Cur.IsOp(",")) p++; else break;
        }
        return e;
    }

    List<Token> CollectUntilComma()
    {
        var res = new List<Token>();
        int d = 0;
        while (Cur != null)
        {
            if (d == 0 && (Cur.IsOp(",") || Cur.IsOp(";") || (Cur.Kind == TK.Word && Starts.Contains(Cur.Text) && !(Cur.Is("select") && res.Count > 0 && res[^1].IsOp("("))))) break;
            if (Cur.IsOp("(")) d++; else if (Cur.IsOp(")")) d--;
            res.Add(Cur); p++;
        }
        return res;
    }

    /// <summary>
    /// The tokens of the current statement, up to the start of the next one at paren depth 0.
    /// </summary>
    List<Token> Collect(string kind)
    {
        var res = new List<Token>();
        int depth = 0, cases = 0;
        bool seenValues = false, seenSet = false;
        while (Cur != null)
        {
            var c = Cur;
            if (depth == 0)
            {
                if (c.IsOp(";")) break;
                if (c.Kind == TK.Word)
                {
                    if (c.Is("case")) cases++;
                    else if (c.Is("end") && cases > 0) { cases--; res.Add(c); p++; continue; }
                    else if (c.Is("values")) seenValues = true;
                    if (Starts.Contains(c.Text) && cases == 0)
                    {
                        bool cont = false;
                        if (c.Is("select") && kind == "insert" && !seenValues) cont = true;
                        if (c.Is("update") && p + 1 < t.Count && t[p + 1].IsOp("(")) cont = true;
                        if (c.Is("set") && kind == "update" && !seenSet) { cont = true; seenSet = true; }
                        if ((c.Is("drop") || c.Is("alter")) && kind == "alter") cont = true;
                        if (kind == "grant") cont = !c.Is("if") && !c.Is("end") && !c.Is("else") && !c.Is("begin");
                        if (kind == "if" && res.Count == 0) cont = c.Is("update") || c.Is("select");
                        if (!cont) break;
                    }
                }
            }
            if (c.IsOp("(")) depth++;
            else if (c.IsOp(")")) depth--;
            res.Add(c); p++;
        }
        return res;
    }
}
