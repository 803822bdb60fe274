Imports System.Reflection

' The assembly's description, read by AssemblyInfo (frmAbout: title, copyright, description), and
' its version, the one of the back office and Admin (title, splash, About, password window).
<Assembly: AssemblyTitle("Syvoza Caisse")>
<Assembly: AssemblyDescription("Caisse enregistreuse du magasin")>
<Assembly: AssemblyCompany("Syvoza")>
<Assembly: AssemblyProduct("Syvoza Caisse")>
<Assembly: AssemblyCopyright("Copyright © Syvoza")>
<Assembly: AssemblyVersion("5.3.3.0")>
<Assembly: AssemblyFileVersion("5.3.3.0")>
