Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmAbout
    Inherits slBase.frmBaseDlg

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Because this shadows rather than overrides, the icon is set only when the call is made
    ''' through a frmAbout reference.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        ' On affecte notre icone perso
        SetIcon(My.Resources.about_16)
        Return MyBase.ShowDialog()
    End Function

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        slCommun.Utils.SetTabVisualStyle(C1DockingTab1)
        ' Lecture des variables d'environnement
        LoadEnv()

        Try
            lblUserAccess.Text = gAccessRights.BuildLevelAccessString()
            lblAppAccess.Text = gAdminOptMgr.AppAccessString
            ' Owner must be set before showing; otherwise the exception is shown by the Catch and
            ' the labels after this line stay unfilled.
            Text = String.Format(My.Resources.TitleAProposDe0, Owner.Text)
            Dim asmInfo As New AssemblyInfo
            lblTitle.Text = asmInfo.Title
            lblVersionInfo.Text = String.Format(My.Resources.TxtVersion0, asmInfo.Version)
            lblCopyright.Text = asmInfo.Copyright
            lblDescription.Text = asmInfo.Description
            ' Without a database configuration, both labels are blanked.
            If gDBConfigMgr IsNot Nothing Then
                lblServer.Text = My.Resources.TxtServeur & gDBConfigMgr.server
                lblDB.Text = My.Resources.TxtBase & gDBConfigMgr.database
            Else
                lblServer.Text = ""
                lblDB.Text = ""
            End If
            asmInfo = Nothing
        Catch eX As Exception
            SyvozaMessage.Show(eX.Message, Text, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub LoadEnv()
        ' Lecture des variables d'environnement
        lblWorkingSet.Text = Environment.WorkingSet.ToString
        lblVersion.Text = Environment.Version.ToString
        lblUserName.Text = Environment.UserName
        lblSystemDirectory.Text = Environment.SystemDirectory
        lblOSVersion.Text = Environment.OSVersion.ToString
        lblMachineName.Text = Environment.MachineName
        lblCurrentDirectory.Text = Environment.CurrentDirectory
        lblCommandLine.Text = Environment.CommandLine
        ' The domain name is the only read that can throw PlatformNotSupportedException here, and
        ' the label then shows "?".
        Try
            lblUserDomainName.Text = Environment.UserDomainName
        Catch ex As PlatformNotSupportedException
            lblUserDomainName.Text = "?"
        End Try

    End Sub

#End Region

End Class
