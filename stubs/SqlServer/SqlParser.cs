// Stands in for Microsoft SQL Server: the T-SQL tokenizer and batch parser (statements without ';',
// IF ... ELSE, BEGIN ... END, WHILE, CREATE PROCEDURE bodies).
using System;
using System.Collections.Generic;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Splits T-SQL text into tokens and then into a tree of simple statements, IF/ELSE, WHILE and
    /// BEGIN...END blocks, with Parse lexing once into a cursor state that all parse methods
    /// advance. A statement's tokens run until a ';', a GO, or a keyword that IsStartAt takes as
    /// the start of the next statement, a keyword test rather than SQL Server's full grammar.
    /// CREATE PROCEDURE, VIEW, TRIGGER and FUNCTION, and ALTER PROCEDURE, keep every token and
    /// their source text up to the next GO.
    /// </summary>
    internal enum TK { Ident, QIdent, Var, SysVar, Str, NStr, Num, Hex, Op, LParen, RParen, Comma, Dot, Semi }

    internal class Tok
    {
        public TK K;
        public string T;
        public int Pos;
        public bool Is(string kw) { return K == TK.Ident && string.Equals(T, kw, StringComparison.OrdinalIgnoreCase); }
        public bool IsName { get { return K == TK.Ident || K == TK.QIdent; } }
        public bool IsOp(string op) { return K == TK.Op && T == op; }
        public string Up { get { return T.ToUpperInvariant(); } }
        public override string ToString() { return K == TK.Str ? "'" + T + "'" : K == TK.QIdent ? "[" + T + "]" : T; }
    }

    internal abstract class Stmt { }
    internal class SimpleStmt : Stmt
    {
        public List<Tok> Toks;
        public string Kw;
        public string Source;
        public override string ToString() { return string.Join(" ", Toks); }
    }
    internal class IfStmt : Stmt { public List<Tok> Cond; public Stmt Then, Else; }
    internal class WhileStmt : Stmt { public List<Tok> Cond; public Stmt Body; }
    internal class BlockStmt : Stmt { public List<Stmt> Body = new List<Stmt>(); }

    internal static class SqlParser
    {
        public static List<Tok> Lex(string s)
        {
            var list = new List<Tok>();
            int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < n && s[i + 1] == '*')
                {
                    int depth = 0;
                    while (i < n)
                    {
                        if (s[i] == '/' && i + 1 < n && s[i + 1] == '*') { depth++; i += 2; }
                        else if (s[i] == '*' && i + 1 < n && s[i + 1] == '/') { depth--; i += 2; if (depth == 0) break; }
                        else i++;
                    }
                    continue;
                }
                var t = new Tok { Pos = i };
                if (c == '[')
                {
                    var sb = new StringBuilder(); i++;
                    while (i < n) { if (s[i] == ']') { if (i + 1 < n && s[i + 1] == ']') { sb.Append(']'); i += 2; continue; } i++; break; } sb.Append(s[i++]); }
                    t.K = TK.QIdent; t.T = sb.ToString();
                }
                else if (c == '"')
                {
                    var sb = new StringBuilder(); i++;
                    while (i < n) { if (s[i] == '"') { if (i + 1 < n && s[i + 1] == '"') { sb.Append('"'); i += 2; continue; } i++; break; } sb.Append(s[i++]); }
                    t.K = TK.QIdent; t.T = sb.ToString();
                }
                else if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\''))
                {
                    t.K = c == '\'' ? TK.Str : TK.NStr;
                    if (c != '\'') i++;
                    var sb = new StringBuilder(); i++;
                    while (i < n) { if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') { sb.Append('\''); i += 2; continue; } i++; break; } sb.Append(s[i++]); }
                    t.T = sb.ToString();
                }
                else if (c == '@')
                {
                    int st = i;
                    bool sys = i + 1 < n && s[i + 1] == '@';
                    i += sys ? 2 : 1;
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$' || s[i] == '@')) i++;
                    t.K = sys ? TK.SysVar : TK.Var; t.T = s.Substring(st, i - st);
                }
                else if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
                {
                    int st = i + 2; i += 2;
                    while (i < n && Uri.IsHexDigit(s[i])) i++;
                    t.K = TK.Hex; t.T = s.Substring(st, i - st);
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    int st = i;
                    while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || ((s[i + 1] == '+' || s[i + 1] == '-') && i + 2 < n && char.IsDigit(s[i + 2]))))
                    {
                        i += 2;
                        while (i < n && char.IsDigit(s[i])) i++;
                    }
                    t.K = TK.Num; t.T = s.Substring(st, i - st);
                }
                else if (char.IsLetter(c) || c == '_' || c == '#')
                {
                    int st = i;
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$' || s[i] == '@')) i++;
                    t.K = TK.Ident; t.T = s.Substring(st, i - st);
                }
                else if (c == '(') { t.K = TK.LParen; t.T = "("; i++; }
                else if (c == ')') { t.K = TK.RParen; t.T = ")"; i++; }
                else if (c == ',') { t.K = TK.Comma; t.T = ","; i++; }
                else if (c == '.') { t.K = TK.Dot; t.T = "."; i++; }
                else if (c == ';') { t.K = TK.Semi; t.T = ";"; i++; }
                else
                {
                    string two = i + 1 < n ? s.Substring(i, 2) : "";
                    // Among compound assignments only += and -= are lexed as one operator, so *=,
                    // /=, %=, &=, |= and ^=, which SQL Server accepts, become two tokens here; ==
                    // is also lexed as one operator, though T-SQL has no such operator.
                    if (two == "<>" || two == "!=" || two == "<=" || two == ">=" || two == "!<" || two == "!>" || two == "+=" || two == "-=" || two == "==")
                    { t.K = TK.Op; t.T = two; i += 2; }
                    else { t.K = TK.Op; t.T = c.ToString(); i++; }
                }
                list.Add(t);
            }
            return list;
        }

        static readonly HashSet<string> Starts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "IF", "ELSE", "BEGIN", "END", "RETURN", "CREATE", "DROP", "ALTER", "USE",
            "EXEC", "EXECUTE", "DECLARE", "PRINT", "COMMIT", "ROLLBACK", "SAVE", "TRUNCATE", "WHILE", "GO", "BREAK", "CONTINUE", "RAISERROR", "GRANT", "WAITFOR"
        };

        class State
        {
            public List<Tok> T;
            public int P;
            public string Src;
            public Tok Cur { get { return P < T.Count ? T[P] : null; } }
        }

        public static List<Stmt> Parse(string sql)
        {
            var st = new State { T = Lex(sql), P = 0, Src = sql };
            var list = new List<Stmt>();
            while (true)
            {
                while (st.Cur != null && (st.Cur.K == TK.Semi || st.Cur.Is("GO"))) st.P++;
                if (st.Cur == null) break;
                list.Add(ParseStatement(st));
            }
            return list;
        }

        static bool IsStartAt(State st, int j, string kw, ref bool seenSet, bool seenValues, int caseDepth)
        {
            var t = st.T[j];
            if (t.K != TK.Ident || !Starts.Contains(t.T)) return false;
            if (caseDepth > 0 && (t.Is("ELSE") || t.Is("END"))) return false;
            var prev = j > 0 ? st.T[j - 1] : null;
            string u = t.Up;
            if (u == "SELECT")
            {
                if (prev != null && (prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT"))) return false;
                if (kw == "INSERT" && !seenValues) return false;
                if (kw == "CREATE") return false;
            }
            if (u == "SET")
            {
                if (kw == "UPDATE" && !seenSet) { seenSet = true; return false; }
                if (kw == "ALTER") return false;
            }
            if (u == "ROLLBACK" && prev != null && prev.Is("WITH")) return false;
            if (kw == "ALTER" && (u == "DROP" || u == "ALTER" || u == "SET")) return false;
            if ((u == "DELETE" || u == "UPDATE") && prev != null && (prev.Is("ON") || prev.Is("FOR"))) return false;
            if (u == "IF" && st.T.Count > j + 1 && st.T[j + 1].Is("EXISTS") && prev != null && prev.IsName && !Starts.Contains(prev.T)) return false;
            if (u == "EXEC" || u == "EXECUTE") { if (kw == "INSERT" && !seenValues) return false; }
            return true;
        }

        static Stmt ParseStatement(State st)
        {
            var first = st.Cur;
            string kw = first.Up;
            if (kw == "IF" || kw == "WHILE")
            {
                st.P++;
                var cond = CollectUntilStart(st, kw);
                var body = NextStatement(st);
                if (kw == "WHILE") return new WhileStmt { Cond = cond, Body = body };
                var ifs = new IfStmt { Cond = cond, Then = body };
                int save = st.P;
                while (st.Cur != null && st.Cur.K == TK.Semi) st.P++;
                if (st.Cur != null && st.Cur.Is("ELSE")) { st.P++; ifs.Else = NextStatement(st); }
                else st.P = save;
                return ifs;
            }
            if (kw == "BEGIN" && !(st.P + 1 < st.T.Count && (st.T[st.P + 1].Is("TRAN") || st.T[st.P + 1].Is("TRANSACTION") || st.T[st.P + 1].Is("DISTRIBUTED"))))
            {
                st.P++;
                if (st.Cur != null && st.Cur.Is("TRY")) st.P++;
                var block = new BlockStmt();
                while (true)
                {
                    while (st.Cur != null && st.Cur.K == TK.Semi) st.P++;
                    if (st.Cur == null) break;
                    if (st.Cur.Is("END"))
                    {
                        st.P++;
                        if (st.Cur != null && st.Cur.Is("TRY"))
                        {
                            st.P++;
                            // skip BEGIN CATCH ... END CATCH
                            if (st.Cur != null && st.Cur.Is("BEGIN") && st.P + 1 < st.T.Count && st.T[st.P + 1].Is("CATCH"))
                            {
                                // The skipped CATCH body is never parsed into statements, so it
                                // cannot run, unlike SQL Server, which runs the CATCH block when
                                // an error occurs in the TRY block.
                                int depth = 0;
                                while (st.Cur != null)
                                {
                                    if (st.Cur.Is("CATCH") && st.P > 0 && st.T[st.P - 1].Is("END") && depth == 0) { st.P++; break; }
                                    st.P++;
                                }
                            }
                        }
                        break;
                    }
                    block.Body.Add(ParseStatement(st));
                }
                return block;
            }
            if (kw == "CREATE" && st.P + 1 < st.T.Count && (st.T[st.P + 1].Is("PROC") || st.T[st.P + 1].Is("PROCEDURE") || st.T[st.P + 1].Is("VIEW") || st.T[st.P + 1].Is("TRIGGER") || st.T[st.P + 1].Is("FUNCTION"))
                || kw == "ALTER" && st.P + 1 < st.T.Count && (st.T[st.P + 1].Is("PROC") || st.T[st.P + 1].Is("PROCEDURE")))
            {
                int start = st.P;
                int end = start;
                while (end < st.T.Count && !st.T[end].Is("GO")) end++;
                var s = new SimpleStmt { Kw = kw, Toks = st.T.GetRange(start, end - start) };
                int endPos = end < st.T.Count ? st.T[end].Pos : st.Src.Length;
                s.Source = st.Src.Substring(first.Pos, endPos - first.Pos).Trim();
                st.P = end;
                return s;
            }
            st.P++;
            var toks = new List<Tok> { first };
            toks.AddRange(CollectUntilStart(st, kw));
            return new SimpleStmt { Kw = kw, Toks = toks };
        }

        static Stmt NextStatement(State st)
        {
            while (st.Cur != null && st.Cur.K == TK.Semi) st.P++;
            if (st.Cur == null) return new BlockStmt();
            return ParseStatement(st);
        }

        static List<Tok> CollectUntilStart(State st, string kw)
        {
            var list = new List<Tok>();
            int depth = 0, caseDepth = 0;
            bool seenSet = false, seenValues = false;
            bool isCond = kw == "IF" || kw == "WHILE";
            while (st.Cur != null)
            {
                var t = st.Cur;
                if (depth == 0 && t.K == TK.Semi) { if (!isCond) st.P++; break; }
                if (depth == 0 && t.Is("GO")) break;
                if (depth == 0 && IsStartAt(st, st.P, kw, ref seenSet, seenValues, caseDepth)) break;
                if (t.K == TK.LParen) depth++;
                else if (t.K == TK.RParen) { depth--; if (depth < 0) break; }
                else if (t.Is("CASE")) caseDepth++;
                else if (t.Is("END") && caseDepth > 0) caseDepth--;
                else if (depth == 0 && t.Is("VALUES")) seenValues = true;
                list.Add(t);
                st.P++;
            }
            return list;
        }
    }
}
