// Namespaces that the files name only in using directives: no type of theirs is used here, but
// each must exist for the directives to compile.
namespace ELDENIA.ADK.Revditor { }
namespace ELDENIA.ADK.Debugger.Xml { }
namespace ELDENIA.ADK.Utilities { }
namespace ELDENIA.ADK.UI.Properties { }
namespace ELDENIA.ADK.UI.MenuItems { }
namespace ELDENIA.ADK.UI.Macros { }
namespace ELDENIA.ADK.UI.States { }
namespace ELDENIA.ADK.UI.Utils { }
namespace ELDENIA.ADK.UI.ToolWindows { }
namespace ELDENIA.ADK.UI.Dialogs { }
namespace ELDENIA.ADK.UI.BusinessClasses { }
namespace ELDENIA.ADK.UI.ADKHelp { }
namespace ELDENIA.ADK.UI.Logging.FilterItems.LogItemProperties { }
namespace Registrar.Common { }
namespace ELDENIA.RENTANIX { }
