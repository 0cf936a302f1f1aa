// T-SQL tokenizer of the SQL Server stand-in.
using System.Text;

namespace SqlServerStandIn;

enum TK { Word, Bracket, Str, Num, Var, Global, Op, End }

sealed class Token
{
    public TK Kind;
    public string Text;   // as written (strings with their quotes)
    public int Start, Stop;
    public Token(TK k, string t, int s, int e) { Kind = k; Text = t; Start = s; Stop = e; }
    public string Name => Kind == TK.Bracket ? Text.Substring(1, Text.Length - 2) : Text;
    public bool Is(string w) => (Kind == TK.Word) && string.Equals(Text, w, StringComparison.OrdinalIgnoreCase);
    public bool IsOp(string o) => Kind == TK.Op && Text == o;
    public bool IsName => Kind == TK.Word || Kind == TK.Bracket;
    /// <summary>The value of a string literal.</summary>
    public string StrValue
    {
        get
        {
            var t = Text[0] == 'N' || Text[0] == 'n' ? Text.Substring(1) : Text;
            return t.Substring(1, t.Length - 2).Replace("''", "'");
        }
    }
    public override string ToString() => Text;
}

static class Lexer
{
    public static List<Token> Tokenize(string s)
    {
        var list = new List<Token>();
        int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
            int st = i;
            if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\''))
            {
                i += c == '\'' ? 1 : 2;
                while (i < n) { if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') { i += 2; continue; } break; } i++; }
                i++;
                list.Add(new Token(TK.Str, s.Substring(st, Math.Min(i, n) - st), st, i)); continue;
            }
            if (c == '[')
            {
                int e = s.IndexOf(']', i);
                i = e < 0 ? n : e + 1;
                list.Add(new Token(TK.Bracket, s.Substring(st, i - st), st, i)); continue;
            }
            if (c == '@')
            {
                bool g = i + 1 < n && s[i + 1] == '@';
                i += g ? 2 : 1;
                while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$')) i++;
                list.Add(new Token(g ? TK.Global : TK.Var, s.Substring(st, i - st), st, i)); continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                list.Add(new Token(TK.Num, s.Substring(st, i - st), st, i)); continue;
            }
            if (char.IsLetter(c) || c == '_' || c == '#')
            {
                while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$')) i++;
                list.Add(new Token(TK.Word, s.Substring(st, i - st), st, i)); continue;
            }
            string two = i + 1 < n ? s.Substring(i, 2) : "";
            if (two == "<>" || two == ">=" || two == "<=") { i += 2; list.Add(new Token(TK.Op, two, st, i)); continue; }
            i++;
            list.Add(new Token(TK.Op, c.ToString(), st, i));
        }
        return list;
    }
}
