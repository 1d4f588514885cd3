using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The class interface of one distance of a model, returned by IDistances; its members are
    /// those of IDistance.
    /// </summary>
    [ComImport, Guid("DD6B8A13-16FC-11D0-BE7F-0020AF0F614B")]
    public interface Distance : IDistance
    {
    }
}
