// Namespaces that files of this part name in using directives but from which they use no type; declared here so
// that those directives resolve.
namespace ELDENIA.DebugTrace { }
namespace ELDENIA.Arena.SimanDataProvider.Structs { }
namespace ELDENIA.Arena.Timer { }
namespace ELDENIA.Arena.Framework.Paths { }
namespace ELDENIA.Arena.Framework.Animations { }
namespace ArenaLib { }
namespace Siman.Core { }
namespace EMX.FlexSim.ComLib { }
namespace VisualObjLib { }
namespace com.fenlevio.armdemo5.controllers { }
