/*
 * Holds a named status expression's latest value and the time of that value. Assigning a different
 * value to Value raises ValueChanged with the old and new values. The two-argument constructor
 * starts the value at a boxed 0.0 and the time at 0.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class StatusExpression
    {
        public const int ExternalStatusExpressionObjectID = -240;
        private string _Name;
        private string _Expression;
        private object _Value;
        private double _TNow;

        public event Action<object,ValueEventArgs> ValueChanged;

        public StatusExpression(string name, string expression)
        {
            _Name = name;
            _Expression = expression;
            _Value = (double)0;
            _TNow = 0.0;
        }

        public StatusExpression(string name, string expression, object value, double tnow)
        {
            _Name = name;
            _Expression = expression;
            _Value = value;
            _TNow = tnow;
        }

        public string Name
        {
            get { return _Name; }
        }

        public string Expression
        {
            get { return _Expression; }
        }

        public object Value
        {
            get { return _Value; }
            set
            {
                // Compares object references, so an equal number that was boxed separately still
                // counts as a change and raises the event.
                if (value != _Value)
                {
                    object oldValue = _Value;
                    _Value = value;
                    OnValueChanged(new ValueEventArgs(oldValue, value));
                }
            }
        }

        public double TNow
        {
            get { return _TNow; }
            set { _TNow = value; }
        }

        protected virtual void OnValueChanged(ValueEventArgs args)
        {
            // Copied to a local so that a handler removed between the null check and the call
            // cannot lead to invoking null.
            Action<object, ValueEventArgs> handler = ValueChanged;
            if (handler != null)
            {
                handler(this, args);
            }
        }
    }
}
