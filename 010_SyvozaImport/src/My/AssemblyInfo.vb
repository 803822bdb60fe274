Imports System.Reflection

' The launcher's identity, read by the splash screen (My.Application.Info) and AssemblyInfo.
<Assembly: AssemblyTitle("Syvoza Import")>
<Assembly: AssemblyDescription("Lance le programme d'importation adapté aux fichiers de l'ancienne caisse")>
<Assembly: AssemblyCompany("Syvoza")>
<Assembly: AssemblyProduct("Syvoza Import")>
<Assembly: AssemblyCopyright("Copyright © Syvoza")>
<Assembly: AssemblyVersion("5.3.3.0")>
<Assembly: AssemblyFileVersion("5.3.3.0")>
