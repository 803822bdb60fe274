' Starts the import program and supplies its file helper. Main registers a cImportCategorie and a
' cImportCaisse in ImpObj.defs and builds the window title from the Limits counts. It then passes
' the command-line arguments to MainDLLEntry. MyOpenFile opens a data file for random-access
' reading, and CCat gives the byte layout of one category record.
#Region "Compiler options"
Option Explicit On
Option Strict On
#End Region

Imports Syvoza.slTools
Imports Syvoza.Import.ImpObj
Imports System.IO

Public Module Import

  ''' <summary>
  ''' Fixed-length record filled by FileGet. Len of this structure is the record length. Its
  ''' 1050-character scat holds 50 entries of the width 21 used when reading, and its 1650-character
  ''' coul holds 150 entries of width 11.
  ''' </summary>
  Public Structure CCat
    ' Attention, l'ordre des champs est crucial !!!
    Public code As Short
    Public snom As Byte
    <VBFixedString(17)> Public nom As String
    <VBFixedString(1050)> Public scat As String 'emeSousCat
    <VBFixedString(6)> Public rmaxsous As String
    <VBFixedString(6)> Public rsmin As String
    <VBFixedString(6)> Public rmaxcoul As String
    <VBFixedString(1650)> Public coul As String
    <VBFixedString(6)> Public rmaxtaille As String
    <VBFixedString(90)> Public taille As String
  End Structure

  Public Structure CVente
    Public sVendeur As Byte
    <VBFixedString(20)> Public vendeur As String
    <VBFixedString(1500)> Public detail As String
    Public tdet As Short
    <VBFixedString(120)> Public reglement As String
    Public treg As Short
    <VBFixedString(6)> Public montant As String
    <VBFixedString(6)> Public remise As String
    Public heure As Short
  End Structure

  <STAThread()> Public Sub Main(ByVal CmdArgs() As String)

    ImpObj.defs.categClass = New cImportCategorie
    ImpObj.defs.caisseClass = New cImportCaisse
    ImpObj.defs.windowsTitle = "Importation des données - " & Limits.maxCoul & " couleurs, " _
          & Limits.maxDetail & " lignes de caisse."

    Application.EnableVisualStyles()
    Application.DoEvents()
    ' Nécessaire à partir de VB.NTE1.0 (VB7) et SP1 car sinon, les contrôles apparaissent
    ' comme ceux de l'ancienne version, sans style
    MainDLLEntry(CmdArgs)

  End Sub

  ''' <summary>
  ''' Returns the file length in bytes. It shows a message and returns -1 when the file is missing
  ''' or an IOException occurs, and wraps any other error with the path before rethrowing. A name
  ''' without a backslash is resolved under ImpObj.defs.rootDir.
  ''' </summary>
  Friend Function MyOpenFile(ByVal aFileName As String, ByVal aRecLength As Integer, ByRef aFileNum As Integer) As Long
    Dim lFileLen As Long
    Dim st As String

    If aFileName.IndexOf("\"c) = -1 Then
      st = ImpObj.defs.rootDir & "\" & aFileName
    Else
      st = aFileName
    End If
    Try
      lFileLen = FileLen(st)
      aFileNum = FreeFile()
      FileOpen(aFileNum, st, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, aRecLength)
    Catch fnf As FileNotFoundException
      SyvozaMessage.Show(String.Format("Fichier '{0}'introuvable", st), "Exception")
      Return -1
    Catch IOE As IOException
      SyvozaMessage.Show(String.Format("Erreur d'ouverture de '{0}'", st), "Exception")
      Return -1
    Catch exp As Exception
      Dim fileEx As New cTools.SyvozaException("Ouverture de fichier impossible", exp)
      fileEx.AddParam("theFile", st)
      Throw fileEx
    End Try

    Return lFileLen

  End Function

End Module
