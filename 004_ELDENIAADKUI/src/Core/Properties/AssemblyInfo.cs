using System.Reflection;
using ELDENIA.ADK.UI.Registration;

[assembly: AssemblyTitle("Core")]
[assembly: AssemblyVersion("1.0.0.0")]

// The core is the "Application" package: its manager driver and services are what the executor
// loads first.
[assembly: Package("Application", "App", "1.0.0.0", 1)]
