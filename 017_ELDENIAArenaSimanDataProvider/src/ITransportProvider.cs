/*
 * Plain managed contract that exposes only a read-only Name string.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public interface ITransportProvider
    {
        string Name
        {
            get;
        }
    }
}
