Imports System.Reflection

<Assembly: AssemblyTitle("mProRemote")>
<Assembly: AssemblyDescription("Remote client, ping, software information and updates for mPro controllers")>
<Assembly: AssemblyConfiguration("")>
<Assembly: AssemblyCompany("ZALLENIX")>
<Assembly: AssemblyProduct("mProRemote Professional")>
<Assembly: AssemblyCopyright("Copyright © ZALLENIX")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("VbTests")>
