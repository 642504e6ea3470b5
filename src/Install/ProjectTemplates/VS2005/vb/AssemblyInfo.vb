Imports System.Reflection

<Assembly: AssemblyTitle("ProjectTemplate")>
<Assembly: AssemblyDescription("")>
<Assembly: AssemblyCompany("")>
<Assembly: AssemblyProduct("ProjectTemplate")>
<Assembly: AssemblyCopyright("")>
<Assembly: AssemblyTrademark("")>
<Assembly: AssemblyVersion("1.0.*")>
