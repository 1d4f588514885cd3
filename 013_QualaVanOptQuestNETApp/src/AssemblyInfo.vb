Imports System.Reflection

' The application's identity, from AssemblyInfoDefaults. Company and product also name the folder
' of the configuration file.
<Assembly: AssemblyTitle("OptQuest for the simulation program")>
<Assembly: AssemblyCompany(AssemblyInfoDefaults.AssemblyCompany)>
<Assembly: AssemblyProduct(AssemblyInfoDefaults.AssemblyProduct)>
<Assembly: AssemblyCopyright(AssemblyInfoDefaults.AssemblyCopyright)>
<Assembly: AssemblyTrademark(AssemblyInfoDefaults.AssemblyTrademark)>
<Assembly: AssemblyConfiguration(AssemblyInfoDefaults.AssemblyConfiguration)>
<Assembly: AssemblyVersion(AssemblyInfoDefaults.AssemblyVersion)>
<Assembly: AssemblyFileVersion(AssemblyInfoDefaults.AssemblyFileVersion)>
<Assembly: AssemblyInformationalVersion(AssemblyInfoDefaults.AssemblyInformationalVersion)>
