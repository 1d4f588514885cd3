using System.Collections;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The modules of a model (IModel.Modules, IModule.Parent). No file names its members or its
    /// interface id, so it holds none.
    /// </summary>
    public interface IModules : IEnumerable
    {
    }
}
