// Namespaces that files import but that hold no types of their own in this library.
namespace SolvoTro.IxsaVex.PBData { }
namespace SolvoTro.IxsaVex.Diagnostics { }
namespace SolvoTro.IxsaVex.Engine { }
namespace SolvoTro.IxsaVex.Styles { }
namespace SolvoTro.IxsaVex.Fills { }
namespace SolvoTro.IxsaVex.Charting.Serialization { }
