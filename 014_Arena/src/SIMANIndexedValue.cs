
namespace Arena
{
    /// <summary>
    /// A SIMAN value indexed by its symbol number, as in VariableArrayValue(n) = v.
    /// </summary>
    public interface SIMANIndexedValue
    {
        double this[int index] { get; set; }
    }
}
