// Stand-in for the outside Bravolix.Utilities library, which part 012 imports in nine files but of which it uses no type:
// only the namespace is declared, so that the "using Bravolix.Utilities;" lines resolve.
namespace Bravolix.Utilities { }
