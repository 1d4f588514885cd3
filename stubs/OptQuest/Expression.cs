// Part of the optimization engine's stand-in: the parser of the string expressions of constraints and objectives.
// Names are written in brackets ([Name]) or as plain identifiers; + - * / ^, parentheses and numbers.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace com.qualavan.optquest
{
    /// <summary>
    /// Parse reads the text by recursive descent into a tree. Sums and differences come first, then
    /// products and quotients, then ^, which groups right to left (2^3^2 is 2^9), then signs,
    /// parentheses, bracketed names, numbers and identifiers. A sign binds tighter than ^, so -2^2
    /// is 4. A bracketed name keeps its brackets, so [x] and x are different names. An identifier
    /// followed by ( is a call whose name and argument count are checked when it is built. pi and
    /// e, in any case, are constants, and any other identifier is a name. Eval walks the tree,
    /// asking the given function for each name's value. IsLinear reads Degree, capped at 2: a
    /// product of names, a name in a divisor, under ^ or in a call, or rand, is nonlinear. So
    /// 2*[x]/4 is linear and [x]/[y] is not. Text left after the outermost sum, as in 3 4, raises
    /// an error.
    /// </summary>
    internal sealed class Expression
    {
        private abstract class Node
        {
            public abstract double Eval(Func<string, double> value);
            public abstract int Degree(Func<string, bool> isVar);
            public abstract void Names(List<string> names);
        }

        private sealed class Num : Node
        {
            public double V;
            public override double Eval(Func<string, double> value) { return V; }
            public override int Degree(Func<string, bool> isVar) { return 0; }
            public override void Names(List<string> names) { }
        }

        private sealed class Var : Node
        {
            public string Name;
            public override double Eval(Func<string, double> value) { return value(Name); }
            public override int Degree(Func<string, bool> isVar) { return 1; }
            public override void Names(List<string> names) { names.Add(Name); }
        }

        private sealed class Bin : Node
        {
            public char Op; public Node L, R;
            public override double Eval(Func<string, double> value)
            {
                double a = L.Eval(value), b = R.Eval(value);
                switch (Op)
                {
                    case '+': return a + b;
                    case '-': return a - b;
                    case '*': return a * b;
                    case '/': return a / b;
                    default: return Math.Pow(a, b);
                }
            }
            public override int Degree(Func<string, bool> isVar)
            {
                int a = L.Degree(isVar), b = R.Degree(isVar);
                switch (Op)
                {
                    case '+': case '-': return Math.Max(a, b);
                    case '*': return Math.Min(2, a + b);
                    case '/': return b == 0 ? a : 2;
                    default: return (a == 0 && b == 0) ? 0 : 2;
                }
            }
            public override void Names(List<string> names) { L.Names(names); R.Names(names); }
        }

        private sealed class Neg : Node
        {
            public Node E;
            public override double Eval(Func<string, double> value) { return -E.Eval(value); }
            public override int Degree(Func<string, bool> isVar) { return E.Degree(isVar); }
            public override void Names(List<string> names) { E.Names(names); }
        }

        /// <summary>A function of the keypad: sin, cos, ..., max, min, pow, mod, rand.</summary>
        private sealed class Call : Node
        {
            private static readonly Random s_random = new Random();
            private readonly string m_name;
            private readonly List<Node> m_args;

            public Call(string name, List<Node> args, string text)
            {
                m_name = name.ToLowerInvariant();
                m_args = args;
                int want;
                switch (m_name)
                {
                    case "rand": want = 0; break;
                    case "atan2": case "max": case "min": case "pow": case "mod": want = 2; break;
                    case "sin": case "cos": case "tan": case "sinh": case "cosh": case "tanh": case "asin": case "acos": case "atan":
                    case "dtor": case "rtod": case "sqrt": case "log": case "log10": case "exp": case "abs": case "floor": case "ceil": want = 1; break;
                    default: throw new COptQuestException(26, "Unknown function " + name + " in expression " + text);
                }
                if (args.Count != want && !((m_name == "max" || m_name == "min") && args.Count >= 2))
                    throw new COptQuestException(27, "Function " + name + " takes " + want + " argument(s) in expression " + text);
            }

            public override double Eval(Func<string, double> value)
            {
                double[] a = new double[m_args.Count];
                for (int i = 0; i < a.Length; i++) a[i] = m_args[i].Eval(value);
                switch (m_name)
                {
                    case "rand": return s_random.NextDouble();
                    case "atan2": return Math.Atan2(a[0], a[1]);
                    case "max": { double m = a[0]; foreach (double d in a) m = Math.Max(m, d); return m; }
                    case "min": { double m = a[0]; foreach (double d in a) m = Math.Min(m, d); return m; }
                    case "pow": return Math.Pow(a[0], a[1]);
                    case "mod": return a[0] % a[1];
                    case "sin": return Math.Sin(a[0]);
                    case "cos": return Math.Cos(a[0]);
                    case "tan": return Math.Tan(a[0]);
                    case "sinh": return Math.Sinh(a[0]);
                    case "cosh": return Math.Cosh(a[0]);
                    case "tanh": return Math.Tanh(a[0]);
                    case "asin": return Math.Asin(a[0]);
                    case "acos": return Math.Acos(a[0]);
                    case "atan": return Math.Atan(a[0]);
                    case "dtor": return a[0] * Math.PI / 180;
                    case "rtod": return a[0] * 180 / Math.PI;
                    case "sqrt": return Math.Sqrt(a[0]);
                    case "log": return Math.Log(a[0]);
                    case "log10": return Math.Log10(a[0]);
                    case "exp": return Math.Exp(a[0]);
                    case "abs": return Math.Abs(a[0]);
                    case "floor": return Math.Floor(a[0]);
                    default: return Math.Ceiling(a[0]);
                }
            }

            public override int Degree(Func<string, bool> isVar)
            {
                foreach (Node n in m_args) if (n.Degree(isVar) > 0) return 2;
                return m_name == "rand" ? 2 : 0;
            }

            public override void Names(List<string> names) { foreach (Node n in m_args) n.Names(names); }
        }

        private readonly string m_text;
        private int m_pos;
        private readonly Node m_root;

        private Expression(string text)
        {
            m_text = text;
            m_root = ParseSum();
            SkipBlanks();
        }

        /// <summary>Parses a whole expression; a syntax error raises COptQuestException.</summary>
        public static Expression Parse(string text)
        {
            if (text == null || text.Trim().Length == 0)
                throw new COptQuestException(20, "The expression is empty.");
            Expression e = new Expression(text);
            if (e.m_pos < text.Length)
                throw new COptQuestException(21, "Unexpected '" + text.Substring(e.m_pos) + "' in expression " + text);
            return e;
        }

        public double Eval(Func<string, double> value) { return m_root.Eval(value); }
        public bool IsLinear() { return m_root.Degree(null) <= 1; }
        public List<string> Names() { List<string> n = new List<string>(); m_root.Names(n); return n; }

        private void SkipBlanks() { while (m_pos < m_text.Length && char.IsWhiteSpace(m_text[m_pos])) m_pos++; }

        private char Peek() { SkipBlanks(); return m_pos < m_text.Length ? m_text[m_pos] : '\0'; }

        private Node ParseSum()
        {
            Node left = ParseProduct();
            while (Peek() == '+' || Peek() == '-')
            {
                char op = m_text[m_pos++];
                left = new Bin { Op = op, L = left, R = ParseProduct() };
            }
            return left;
        }

        private Node ParseProduct()
        {
            Node left = ParsePower();
            while (Peek() == '*' || Peek() == '/')
            {
                char op = m_text[m_pos++];
                left = new Bin { Op = op, L = left, R = ParsePower() };
            }
            return left;
        }

        private Node ParsePower()
        {
            Node left = ParseUnary();
            if (Peek() == '^')
            {
                m_pos++;
                return new Bin { Op = '^', L = left, R = ParsePower() };
            }
            return left;
        }

        private Node ParseUnary()
        {
            char c = Peek();
            if (c == '-') { m_pos++; return new Neg { E = ParseUnary() }; }
            if (c == '+') { m_pos++; return ParseUnary(); }
            if (c == '(')
            {
                m_pos++;
                Node inner = ParseSum();
                if (Peek() != ')') throw new COptQuestException(22, "Missing ')' in expression " + m_text);
                m_pos++;
                return inner;
            }
            if (c == '[')
            {
                int end = m_text.IndexOf(']', m_pos);
                if (end < 0) throw new COptQuestException(23, "Missing ']' in expression " + m_text);
                string name = m_text.Substring(m_pos, end - m_pos + 1);
                m_pos = end + 1;
                return new Var { Name = name };
            }
            if (char.IsDigit(c) || c == '.')
            {
                int start = m_pos;
                while (m_pos < m_text.Length && (char.IsDigit(m_text[m_pos]) || m_text[m_pos] == '.')) m_pos++;
                if (m_pos < m_text.Length && (m_text[m_pos] == 'e' || m_text[m_pos] == 'E'))
                {
                    m_pos++;
                    if (m_pos < m_text.Length && (m_text[m_pos] == '+' || m_text[m_pos] == '-')) m_pos++;
                    while (m_pos < m_text.Length && char.IsDigit(m_text[m_pos])) m_pos++;
                }
                double v;
                if (!double.TryParse(m_text.Substring(start, m_pos - start), NumberStyles.Float, CultureInfo.InvariantCulture, out v))
                    throw new COptQuestException(24, "Bad number in expression " + m_text);
                return new Num { V = v };
            }
            if (char.IsLetter(c) || c == '_')
            {
                int start = m_pos;
                while (m_pos < m_text.Length && (char.IsLetterOrDigit(m_text[m_pos]) || m_text[m_pos] == '_' || m_text[m_pos] == '.')) m_pos++;
                string name = m_text.Substring(start, m_pos - start);
                if (Peek() == '(')
                {
                    m_pos++;
                    List<Node> args = new List<Node>();
                    if (Peek() != ')')
                    {
                        args.Add(ParseSum());
                        while (Peek() == ',') { m_pos++; args.Add(ParseSum()); }
                    }
                    if (Peek() != ')') throw new COptQuestException(22, "Missing ')' in expression " + m_text);
                    m_pos++;
                    return new Call(name, args, m_text);
                }
                if (string.Equals(name, "pi", StringComparison.OrdinalIgnoreCase)) return new Num { V = Math.PI };
                if (string.Equals(name, "e", StringComparison.OrdinalIgnoreCase)) return new Num { V = Math.E };
                return new Var { Name = name };
            }
            throw new COptQuestException(25, "Unexpected '" + (c == '\0' ? "end" : c.ToString()) + "' in expression " + m_text);
        }
    }
}
