' Fills an About dialog with assembly details, database connection details, access-right strings
' and runtime environment values. The Load handler sets the icon and tab style, then calls LoadEnv
' for the environment labels. It then fills the assembly, server, database and access labels
' inside a Try, and any exception there is shown in a message box. It reads the shared globals
' gDBConfigMgr, gAccessRights and gAdminOptMgr.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmAbout


    ''' <summary>
    ''' This runs only when called through a frmAbout reference, so the icon is set before the
    ''' dialog opens.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.about_16)
        Return MyBase.ShowDialog
    End Function

    Private Sub frmAbout_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        SetIcon(My.Resources.about_16)

        slCommun.Utils.SetTabVisualStyle(C1DockingTab1)

        LoadEnv()

        Try
            ' If the dialog has no owner, Me.Owner is Nothing and this throws, so every label
            ' below stays unfilled.
            Me.Text = String.Format(My.Resources.TxtFormatAProposDe0, Me.Owner.Text)

            Dim myAssembly As AssemblyInfo = New AssemblyInfo

            lblTitle.Text = myAssembly.Title
            lblVersionInfo.Text = String.Format(My.Resources.TxtFormatVersion0, myAssembly.Version)

            lblCopyright.Text = myAssembly.Copyright
            lblDescription.Text = myAssembly.Description

            ' Blanking clears any text left from the designer when no database configuration is
            ' loaded.
            If Not gDBConfigMgr Is Nothing Then
                lblServer.Text = My.Resources.TxtFormatServeur & gDBConfigMgr.server
                lblDB.Text = My.Resources.TxtFormatBase & gDBConfigMgr.database
            Else
                lblServer.Text = ""
                lblDB.Text = ""
            End If

            lblUserAccess.Text = gAccessRights.BuildLevelAccessString
            lblAppAccess.Text = gAdminOptMgr.AppAccessString

            myAssembly = Nothing

        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, Me.Text, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub LoadEnv()
        ' Shows the working set as a raw byte count.
        lblWorkingSet.Text = Environment.WorkingSet.ToString
        lblVersion.Text = Environment.Version.ToString
        lblUserName.Text = Environment.UserName
        lblSystemDirectory.Text = Environment.SystemDirectory
        lblOSVersion.Text = Environment.OSVersion.ToString
        lblMachineName.Text = Environment.MachineName
        lblCurrentDirectory.Text = Environment.CurrentDirectory
        lblCommandLine.Text = Environment.CommandLine
        ' UserDomainName can throw PlatformNotSupportedException, so "?" is shown instead.
        Try
            lblUserDomainName.Text = Environment.UserDomainName
        Catch ex As System.PlatformNotSupportedException
            lblUserDomainName.Text = "?"
        End Try
    End Sub

End Class
