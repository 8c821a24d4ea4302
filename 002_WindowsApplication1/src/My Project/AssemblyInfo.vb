Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("WP")>
<Assembly: AssemblyDescription("Pointage et classement des courses de char à voile")>
<Assembly: AssemblyCompany("WP")>
<Assembly: AssemblyProduct("WP")>
<Assembly: AssemblyCopyright("Copyright © 2026")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("WindowsApplication1.Tests")>
