// Stand-in for the optimization engine's string constraint (com.qualavan.optquest): "expression op bound" with op one of
// <=, >=, =, <, >; the bound may be a range "low..high" (a varying bound, used for the efficient frontier).
using System;
using System.Globalization;

namespace com.qualavan.optquest
{
    /// <summary>
    /// CheckExpression splits the text at the first operator of a fixed list that is found past the
    /// first character. It folds =&lt;, =&gt; and == into &lt;=, &gt;= and =, then parses both
    /// sides. A low..high right side gives two number bounds, with CurrentBound starting at high.
    /// Holds allows a tolerance of 1e-6 times max(1, |bound|) for &lt;=, &gt;= and =, and none for
    /// &lt; and &gt;.
    /// </summary>
    public class COptQuestStringConstraint
    {
        private readonly string m_name;
        private readonly string m_text;
        internal COptQuestOptimization Owner;
        private Expression m_left, m_right;
        private string m_op;
        private double m_rangeLow, m_rangeHigh;
        private bool m_range;
        internal double CurrentBound;

        public COptQuestStringConstraint(string name, string expression)
        {
            m_name = name;
            m_text = expression;
        }

        public string GetName() { return m_name; }

        /// <summary>Parses the expression and checks that each name is a variable of the optimization.</summary>
        public void CheckExpression()
        {
            string text = m_text ?? "";
            string[] ops = { "<=", ">=", "==", "=<", "=>", "<", ">", "=" };
            int at = -1; string op = null;
            foreach (string o in ops)
            {
                int i = text.IndexOf(o, StringComparison.Ordinal);
                if (i > 0) { at = i; op = o; break; }
            }
            if (op == null)
                throw new COptQuestException(30, "Constraint " + m_name + " has no relational operator (<=, >=, =).");
            m_op = op == "=<" ? "<=" : op == "=>" ? ">=" : op == "==" ? "=" : op;
            m_left = Expression.Parse(text.Substring(0, at));
            string right = text.Substring(at + op.Length);
            int dots = right.IndexOf("..", StringComparison.Ordinal);
            m_range = dots >= 0;
            if (m_range)
            {
                m_rangeLow = Expression.Parse(right.Substring(0, dots)).Eval(n => { throw new COptQuestException(31, "A varying bound must be a number: " + n); });
                m_rangeHigh = Expression.Parse(right.Substring(dots + 2)).Eval(n => { throw new COptQuestException(31, "A varying bound must be a number: " + n); });
                CurrentBound = m_rangeHigh;
                m_right = null;
            }
            else
                m_right = Expression.Parse(right);
            if (Owner != null)
            {
                foreach (string n in m_left.Names()) Owner.FindVariable(n);
                if (m_right != null) foreach (string n in m_right.Names()) Owner.FindVariable(n);
            }
        }

        public bool IsLinear()
        {
            Parsed();
            return m_left.IsLinear() && (m_right == null || m_right.IsLinear());
        }

        /// <summary>True when the bound is a range that the optimization steps through.</summary>
        public bool IsVariable()
        {
            Parsed();
            return m_range;
        }

        /// <summary>True when the constraint names a user-controlled variable (a simulation response).</summary>
        public bool HasUserVariables()
        {
            Parsed();
            foreach (string n in m_left.Names())
                if (!Owner.FindVariable(n).IsDecision) return true;
            if (m_right != null)
                foreach (string n in m_right.Names())
                    if (!Owner.FindVariable(n).IsDecision) return true;
            return false;
        }

        internal double RangeLow { get { return m_rangeLow; } }
        internal double RangeHigh { get { return m_rangeHigh; } }

        internal bool Holds(Func<string, double> value)
        {
            Parsed();
            double a = m_left.Eval(value);
            double b = m_right != null ? m_right.Eval(value) : CurrentBound;
            double tol = 1e-6 * Math.Max(1.0, Math.Abs(b));
            switch (m_op)
            {
                case "<=": return a <= b + tol;
                case ">=": return a >= b - tol;
                case "<": return a < b;
                case ">": return a > b;
                default: return Math.Abs(a - b) <= tol;
            }
        }

        private void Parsed()
        {
            if (m_left == null) CheckExpression();
        }
    }
}
