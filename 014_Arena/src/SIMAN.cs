using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of SIMANClass: the type that callers name. Beside the methods of ISIMAN it carries the run
    /// settings as properties, the model information for the optimization tool, and the indexed values that callers
    /// read and set as X(n) (a value with a default indexed member).
    /// </summary>
    [ComImport, Guid("038FE2F6-21E7-11D0-BE8D-0020AF0F614B"), CoClass(typeof(SIMANClass))]
    public interface SIMAN : ISIMAN
    {
        /// <summary>XML description of the model's controls and responses.</summary>
        string OptQuestInfo { get; }
        double RunEndTime { get; set; }
        new int RunMaximumReplications { get; set; }
        bool InitializeStatisticsBetweenReplications { get; set; }
        SIMANIndexedValue VariableArrayValue { get; }
        SIMANIndexedValue InitialVariableArrayValue { get; }
        SIMANIndexedValue ResourceCapacityFractional { get; }
        SIMANIndexedValue InitialResourceCapacityFractional { get; }
    }
}
