Imports System.Reflection

' The assembly's description, read by AssemblyInfo (frmAbout: title, copyright, description).
<Assembly: AssemblyTitle("Syvoza Caisse")>
<Assembly: AssemblyDescription("Caisse enregistreuse du magasin")>
<Assembly: AssemblyCompany("Syvoza")>
<Assembly: AssemblyProduct("Syvoza Caisse")>
<Assembly: AssemblyCopyright("Copyright © Syvoza")>
