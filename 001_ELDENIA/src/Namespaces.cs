// Namespaces that the files name only in using directives: no type of theirs is used here, but
// each must exist for the directives to compile.
namespace ELDENIA.Actions { }
namespace ELDENIA.TypeConverters { }
namespace ELDENIA.ADK.Base { }
namespace ELDENIA.ADK.Data.Registration { }
namespace ELDENIA.ADK.UI.Command { }
namespace ELDENIA.ADK.UI.Core.Data { }
namespace ELDENIA.ADK.UI.Core.Application { }
namespace ELDENIA.ADK.UI.ApplicationObjects { }
namespace ELDENIA.ADK.UI.CResourceServices { }
namespace ELDENIA.ADK.UI.CustomEditors { }
namespace ELDENIA.ADK.UI.Dialogs { }
