// The 3D visualization package joins the shell's application package: /register records its services, editors,
// business classes, property wrappers, states and menu items.
using ELDENIA.ADK.UI.Registration;

[assembly: PackageMembership("Application", "1.0.0.0", 1)]
