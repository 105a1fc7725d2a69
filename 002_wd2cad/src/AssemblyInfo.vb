Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions

' Control de versiones de ensamblados
<Assembly: Guid("C4A90092-B449-4277-BC88-5D01C3996106")>
<Assembly: AssemblyVersion("3.2.0.0")>

<Assembly: AssemblyTitle("wd2cad10i")>
<Assembly: AssemblyDescription("Word to CAD links")>
<Assembly: AssemblyCulture("")>
<Assembly: CLSCompliant(True)>
<Assembly: ComVisible(False)>
<Assembly: AllowPartiallyTrustedCallers, Assembly: SecurityPermission(SecurityAction.RequestMinimum, UnmanagedCode:=True)>
