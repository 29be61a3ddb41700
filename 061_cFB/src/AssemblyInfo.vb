Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports FB_Interfaces.Lannetec

<Assembly: AssemblyTitle("CALLARO FB Average_INT")> 
<Assembly: AssemblyProduct("FB Average_INT")> 
<Assembly: AssemblyDescription("FB Average_INT")> 
<Assembly: AssemblyCompany("Jan Beispiel")> 
<Assembly: AssemblyCopyright("(c)2016 Jan Beispiel")> 
<Assembly: AssemblyVersion("1.0.*")> 
