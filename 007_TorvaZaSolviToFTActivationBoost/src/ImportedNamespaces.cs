// Namespaces that files of this program import (using) with no type of them used.
namespace TorvaZa.SolviTo.EventViewer
{
}

namespace TorvaZa.SolviTo.CmnRtne
{
}

namespace SolviToDiagnostics
{
}
