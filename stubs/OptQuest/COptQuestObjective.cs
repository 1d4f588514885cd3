// Stand-in for the optimization engine's objectives (com.qualavan.optquest): an expression to minimize or maximize,
// with the replication confidence rule (type 0 none, 2 confidence level with relative error).
namespace com.qualavan.optquest
{
    public class COptQuestObjective
    {
        internal bool Maximize;
        internal int ConfidenceType;
        internal int ConfidenceLevel;
        internal double ConfidenceError;
        internal COptQuestOptimization Owner;

        public void SetMaximize() { Maximize = true; }
        public void SetMinimize() { Maximize = false; }

        public void SetReplicationConfidence(int type, int level, double relativeError)
        {
            ConfidenceType = type;
            ConfidenceLevel = level;
            ConfidenceError = relativeError;
        }

        internal virtual double Value(System.Func<string, double> value) { return 0; }
        internal virtual void Check() { }
    }

    public class COptQuestStringObjective : COptQuestObjective
    {
        private string m_text;
        private Expression m_expr;

        public void SetEquation(string expression)
        {
            m_text = expression;
            m_expr = null;
        }

        /// <summary>Parses the equation and checks that each name is a variable of the optimization.</summary>
        public void CheckExpression()
        {
            m_expr = Expression.Parse(m_text);
            if (Owner != null)
                foreach (string n in m_expr.Names()) Owner.FindVariable(n);
        }

        public bool IsLinear()
        {
            if (m_expr == null) CheckExpression();
            return m_expr.IsLinear();
        }

        internal override void Check() { CheckExpression(); }

        internal override double Value(System.Func<string, double> value)
        {
            if (m_expr == null) CheckExpression();
            return m_expr.Eval(value);
        }
    }
}
