// Stand-in for the optimization engine's variables (com.qualavan.optquest): a named variable with its type and bounds.
// The search draws values of decision variables inside their bounds; user-controlled variables hold values set from
// outside (the simulation's responses).
using System;

namespace com.qualavan.optquest
{
    /// <summary>
    /// The constructor rejects Lower above Upper, except for user-controlled and permutation kinds,
    /// and rejects a non-positive step for discrete and design kinds. Snap rounds binary values at
    /// 0.5, rounds and clamps integers, and clamps continuous ones. It moves stepped values to the
    /// nearest step from Lower, one step down if that passes Upper (Lower 0, Step 3, Upper 10: 11
    /// gives 9).
    /// </summary>
    public class COptQuestVariable
    {
        internal enum Kind { Continuous, Discrete, Integer, Binary, Design, Permutation, UserControlled }

        internal readonly string Name;
        internal readonly Kind VarKind;
        internal double Lower, Upper, Step;
        internal int PermutationSize;

        internal COptQuestVariable(string name, Kind kind, double lower, double upper, double step)
        {
            if (kind != Kind.UserControlled && kind != Kind.Permutation && lower > upper)
                throw new COptQuestException(11, "Lower bound is greater than upper bound for variable " + name);
            if ((kind == Kind.Discrete || kind == Kind.Design) && step <= 0)
                throw new COptQuestException(12, "Step size must be positive for variable " + name);
            Name = name; VarKind = kind; Lower = lower; Upper = upper; Step = step;
        }

        public string GetName() { return Name; }

        internal bool IsDecision { get { return VarKind != Kind.UserControlled; } }

        /// <summary>Nearest value this variable can take.</summary>
        internal double Snap(double v)
        {
            switch (VarKind)
            {
                case Kind.Binary: return v >= 0.5 ? 1 : 0;
                case Kind.Integer: return Math.Max(Lower, Math.Min(Upper, Math.Round(v)));
                case Kind.Discrete:
                case Kind.Design:
                    double n = Math.Round((v - Lower) / Step);
                    double s = Lower + n * Step;
                    if (s > Upper + 1e-9) s -= Step;
                    return Math.Max(Lower, s);
                case Kind.Continuous: return Math.Max(Lower, Math.Min(Upper, v));
                default: return v;
            }
        }

        /// <summary>Number of values the variable can take, or -1 when it is continuous.</summary>
        internal double Cardinality()
        {
            switch (VarKind)
            {
                case Kind.Binary: return 2;
                case Kind.Integer: return Math.Floor(Upper) - Math.Ceiling(Lower) + 1;
                case Kind.Discrete:
                case Kind.Design: return Math.Floor((Upper - Lower) / Step + 1e-9) + 1;
                default: return -1;
            }
        }
    }

    public class COptQuestContinuousVariable : COptQuestVariable
    {
        public COptQuestContinuousVariable(string name, double lower, double upper) : base(name, Kind.Continuous, lower, upper, 0) { }
    }

    public class COptQuestDiscreteVariable : COptQuestVariable
    {
        public COptQuestDiscreteVariable(string name, double lower, double upper, double step) : base(name, Kind.Discrete, lower, upper, step) { }
    }

    public class COptQuestDesignVariable : COptQuestVariable
    {
        public COptQuestDesignVariable(string name, double lower, double upper, double step) : base(name, Kind.Design, lower, upper, step) { }
    }

    public class COptQuestIntegerVariable : COptQuestVariable
    {
        public COptQuestIntegerVariable(string name, int lower, int upper) : base(name, Kind.Integer, lower, upper, 1) { }
    }

    public class COptQuestBinaryVariable : COptQuestVariable
    {
        public COptQuestBinaryVariable(string name) : base(name, Kind.Binary, 0, 1, 1) { }
    }

    public class COptQuestPermutationVariable : COptQuestVariable
    {
        public COptQuestPermutationVariable(string name) : base(name, Kind.Permutation, 1, 1, 1) { }
    }

    public class COptQuestUserControlledVariable : COptQuestVariable
    {
        public COptQuestUserControlledVariable(string name) : base(name, Kind.UserControlled, 0, 0, 0) { }
    }
}
