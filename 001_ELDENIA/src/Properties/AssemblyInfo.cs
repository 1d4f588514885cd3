using System.Reflection;
using ELDENIA.ADK.UI.Registration;

[assembly: AssemblyTitle("ApplicationTools")]
[assembly: AssemblyVersion("1.0.0.0")]

// The standard tool windows and the services they run on belong to the shell's own package.
[assembly: PackageMembership("Application", "1.0.0.0", 1)]

// The tool windows' strings are the package's text table; their icons (blank placeholders) are in
// the icon library of the graphics service.
[assembly: TextResources("ApplicationTools")]
[assembly: IconLibraryResource]
[assembly: IconResource("ApplicationTools.Blank.ico", "Properties")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Explorer")]
[assembly: IconResource("ApplicationTools.Blank.ico", "EditorExplorer")]
[assembly: IconResource("ApplicationTools.Blank.ico", "SolutionExplorer")]
[assembly: IconResource("ApplicationTools.Blank.ico", "TaskList")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Output")]
[assembly: IconResource("ApplicationTools.Blank.ico", "CrossReferences")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Toolbox")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Trace")]
[assembly: IconResource("ApplicationTools.Blank.ico", "DataTransferObject")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Navigation")]
[assembly: IconResource("ApplicationTools.Blank.ico", "UserTask")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Copy")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Delete")]
[assembly: IconResource("ApplicationTools.Blank.ico", "Refresh")]
