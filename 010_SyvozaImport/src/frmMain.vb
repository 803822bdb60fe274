Option Explicit On
Option Strict On

Imports Syvoza.slTools
Imports Syvoza.Import.ImpObj

Public Class frmMain
    ''' <summary>
    ''' A till file is accepted only when its size is a non-zero multiple of caisse20 or caisse50.
    ''' For example, 1518 bytes (2 × 759) selects a _20 program.
    ''' </summary>
    Const caisse20 As Integer = 759
    Const caisse50 As Integer = 1659
    ''' <summary>
    ''' The size of categ.dat is tested against coul50 first, then against coul150. A size that is a
    ''' multiple of both runs a 50-colour program.
    ''' </summary>
    Const coul50 As Integer = 1104 ' 552 * 2
    Const coul150 As Integer = 2834

    Private tr As CBaseTrace

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException
    End Sub

    ''' <summary>
    ''' Forwards exceptions raised on the UI thread to the shared handler held by My.Application.
    ''' </summary>
    Private Sub OnThreadException(ByVal sender As Object, ByVal t As Threading.ThreadExceptionEventArgs)
        My.Application.exceptionHandler.OnThreadException(t)
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tr = CBaseTrace.GetTracePtr

        tr.TraceFunctionEntry(False)

        ' charge les options dans le gestionnaire d'options
        ImpObj.defs.importOptMgr.LoadOptions()

        ' on s'assure que les options ont été correctement
        ' chargées
        If Not ImpObj.defs.importOptMgr.IsValid Then
            ' On affiche la page d'options pour que
            ' l'utilisateur puisse les entrer.
            If ShowOptions() = DialogResult.Cancel Then
                ' l'utilisateur a abandonné l'opération
                SyvozaMessage.Show("Les options ne sont pas valides. Le programme va se terminer.", "Importation", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Stop)
                ' Application.Exit does not stop this handler from running, so each Exit call is
                ' followed by Exit Sub.
                Application.Exit()
                Exit Sub
            Else
                ' l'utilisateur a cliqué sur OK
                ' l'on charge maintenant les options saisies
                ' (autrement, les options saisies n'ont pas été
                ' chargées dans le gestionnaire d'options)
                ImpObj.defs.importOptMgr.LoadOptions()
            End If
        End If

        If Not commonFunc.InitializeDirectories() Then
            Application.Exit()
            Exit Sub
        End If

        Dim permLen As Integer
        Dim caisseLen As Integer

        ' A missing categ.dat makes FileLen throw, and nothing in this method catches it. An empty
        ' file gives 0, which is a multiple of coul50, so a 50-colour program is picked.
        permLen = CInt(FileLen(ImpObj.defs.rootDir & "\categ.dat"))

        ' détermination du fichier caisse. 
        ' Les critères de détermination sont la longueur
        ' du fichier permanent catégorie et la longueur du
        ' fichier caisse

        ' on va chercher le premier fichier caisse avec une
        ' dimension qui correspond au dimension de caisse supportée
        ' dans cette version
        caisseLen = 0
        Dim ffd As New FindData
        Dim handle As IntPtr
        Dim findCaisse As String

        ' Only the first match, in the order the system returns the files, is used. Files of other
        ' sizes are skipped.
        findCaisse = ImpObj.defs.caisseDir & "\sc*.??"
        Try
            handle = LibWrap.FindFirstFile(findCaisse, ffd)
        Catch ex As TypeLoadException
            ' Kernel32's FindFirstFile is missing under Mono on Linux (DllNotFound/EntryPointNotFound):
            ' the same search through the framework.
            For Each f As IO.FileInfo In New IO.DirectoryInfo(ImpObj.defs.caisseDir).GetFiles("sc*.??")
                If f.Length <> 0 AndAlso (f.Length Mod caisse20 = 0 Or f.Length Mod caisse50 = 0) Then caisseLen = CInt(f.Length) : Exit For
            Next
        End Try
        ' An invalid search handle is -1, so this test skips the loop when no file matches the
        ' pattern.
        If handle.ToInt32() > 0 Then
            Do
                ' Only the low 32 bits of the file size are read here.
                If ffd.nFileSizeLow <> 0 AndAlso _
                    (ffd.nFileSizeLow Mod caisse20 = 0 Or _
                    ffd.nFileSizeLow Mod caisse50 = 0) Then
                    caisseLen = ffd.nFileSizeLow
                    Exit Do
                End If
            Loop While LibWrap.FindNextFile(handle, ffd)
            FindClose(handle)
        End If

        ' on va sélectionner la version du programme
        ' à lancer
        Dim execName As String = Nothing

        ' When no till file matched, caisseLen stays 0. Zero is a multiple of caisse20, so a _20
        ' program is chosen. A till size divisible by both caisse20 and caisse50 also goes to _20.
        If permLen Mod coul50 = 0 Then
            ' 50 couleurs
            If caisseLen Mod caisse20 = 0 Then
                ' caisse sur 20 couleurs
                execName = "Import_50_20.exe"
            Else
                ' caisse sur 50 couleurs
                execName = "Import_50_50.exe"
            End If
        ElseIf permLen Mod coul150 = 0 Then
            ' 150 couleurs
            If caisseLen Mod caisse20 = 0 Then
                ' caisse sur 20 couleurs
                execName = "Import_150_20.exe"
            Else
                ' caisse sur 50 couleurs
                execName = "Import_150_50.exe"
            End If
        Else
            ' la version ne supporte pas le fichier de couleurs
            ' indiqué.
            SyvozaMessage.Show("Le programme ne supporte pas ce nombre de couleurs.", "Contactez Syvoza pour plus d'information", "Syvoza Import")
            Application.Exit()
            Exit Sub

        End If

        ' on va lancer maintenant import pour le bon nombre
        ' de couleurs

        ' lance le programme correspondant comme tache active
        tr.TraceMsg("lancement de " & execName, TraceLevel.Verbose)

        Try
            ' With Wait set to False, Shell returns once the process has started, and the launcher
            ' then exits. Only FileNotFoundException is caught here; other failures propagate.
            ' The program beside the launcher (Windows looks there first; Mono's Shell needs the full path).
            Shell(IO.Path.Combine(Application.StartupPath, execName), AppWinStyle.NormalFocus, False, -1)
        Catch ex As System.IO.FileNotFoundException
            SyvozaMessage.Show(String.Format("Le programme {0} n'a pu être trouvé", execName), "Commande impossible")

            ' on continue pour le nettoyage
        End Try

        tr.TraceFunctionExit()

        ' nettoyage
        CBaseTrace.Close()

        Application.Exit()
    End Sub


    ''' <summary>
    ''' ShowDialog does not dispose the form when it closes, so the form is disposed here after the
    ''' result is read.
    ''' </summary>
    Private Function ShowOptions() As DialogResult
        Dim frm As New frmOptions

        ShowOptions = frm.ShowDialog()

        frm.Dispose()
    End Function


    Private Declare Auto Function FindClose Lib "Kernel32.dll" (ByVal handle As IntPtr) As Boolean

    Public Class LibWrap
        ''' <summary>
        ''' FindData is a class, so the native call receives a reference to it. The In and Out
        ''' attributes copy the filled fields back.
        ''' </summary>
        Declare Auto Function FindFirstFile Lib "Kernel32.dll" (ByVal fileName As String, <System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()> ByVal findFileData As FindData) As IntPtr
        Declare Auto Function FindNextFile Lib "Kernel32.dll" (ByVal handle As IntPtr, <System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()> ByVal findFileData As FindData) As Boolean

    End Class

    ''' <summary>
    ''' Field order and sizes must match the native find-data structure. Each time value is split
    ''' into low and high 32-bit halves. CharSet Auto must agree with Declare Auto so the string
    ''' fields use the same character width as the function that is called.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, _
                                    CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Class FindData
        Public fileAttributes As Integer = 0
        Public creationTime_lowDateTime As Integer = 0
        Public creationTime_highDateTime As Integer = 0
        Public lastAccessTime_lowDateTime As Integer = 0
        Public lastAccessTime_highDateTime As Integer = 0
        Public lastWriteTime_lowDateTime As Integer = 0
        Public lastWriteTime_highDateTime As Integer = 0
        Public nFileSizeHigh As Integer = 0
        Public nFileSizeLow As Integer = 0
        Public dwReserved0 As Integer = 0
        Public dwReserved1 As Integer = 0
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public fileName As String = Nothing
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeConst:=14)> _
        Public alternateFileName As String = Nothing
    End Class
End Class
Public Class AssemblyInfo

    Private myType As Type = GetType(frmMain)

    Public ReadOnly Property AsmName() As String
        Get
            ' Return the Assembly's Name
            Return myType.Assembly.GetName().Name
        End Get
    End Property

    Public ReadOnly Property AsmFQName() As String
        Get
            ' Return the Assembly's Fully-Qualified Name
            Return myType.Assembly.GetName().FullName
        End Get
    End Property

    Public ReadOnly Property CodeBase() As String
        Get
            ' Return the location of the assembly (can be on a network share!).
            Return myType.Assembly.CodeBase
        End Get
    End Property

    Public ReadOnly Property Copyright() As String
        Get
            ' Return the assembly's copyright
            Dim oType As Type = GetType(System.Reflection.AssemblyCopyrightAttribute)
            Return CType(myType.Assembly.GetCustomAttributes(oType, False)(0), _
                System.Reflection.AssemblyCopyrightAttribute).Copyright
        End Get
    End Property


    Public ReadOnly Property Company() As String
        Get
            ' Return the assembly's company
            Dim oType As Type = GetType(System.Reflection.AssemblyCompanyAttribute)
            Return CType(myType.Assembly.GetCustomAttributes(oType, False)(0), _
                System.Reflection.AssemblyCompanyAttribute).Company
        End Get
    End Property


    Public ReadOnly Property Description() As String
        Get
            ' Return the assembly's description
            Dim oType As Type = GetType(System.Reflection.AssemblyDescriptionAttribute)
            Return CType(myType.Assembly.GetCustomAttributes(oType, False)(0), _
                System.Reflection.AssemblyDescriptionAttribute).Description
        End Get
    End Property

    Public ReadOnly Property Product() As String
        Get
            ' Return the assembly's product name
            Dim oType As Type = GetType(System.Reflection.AssemblyProductAttribute)
            Return CType(myType.Assembly.GetCustomAttributes(oType, False)(0), _
                System.Reflection.AssemblyProductAttribute).Product
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            ' Return the assembly's title
            Dim oType As Type = GetType(System.Reflection.AssemblyTitleAttribute)
            Return CType(myType.Assembly.GetCustomAttributes(oType, False)(0), _
                System.Reflection.AssemblyTitleAttribute).Title
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            ' Return the assembly's version
            Return myType.Assembly.GetName().Version.ToString()
        End Get
    End Property

    Public ReadOnly Property ShortVersion() As String
        Get
            ' Return the assembly's major and minor version
            Return CStr(myType.Assembly.GetName().Version.Major) & "." & _
                CStr(myType.Assembly.GetName().Version.Minor) & "." & _
                CStr(myType.Assembly.GetName().Version.Build)
        End Get
    End Property

End Class
