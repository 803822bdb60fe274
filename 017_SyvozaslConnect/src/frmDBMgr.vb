' Lets the user edit the shared database settings held by gDBConfigMgr. ShowDialog loads them into
' the fields, optionally exposing the alternate server; the OK handler validates and writes them
' back; the Azure checkbox handler swaps visible fields and seeds Azure defaults. For Azure only
' the short server name is edited, with the host suffix stripped on load and appended on save.
Imports Syvoza.slBase
Imports Syvoza.slTools


Public Class frmDBMgr
    Inherits frmBaseDlg

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        

        ' Chooses which help page the dialog opens, based on the hosting application's product
        ' name.
        If (Application.ProductName = "Admin") Then
            Me.HelpIndex = HelpPage.Admin
        Else
            Me.HelpIndex = HelpPage.cx
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Kept from ShowDialog so the Azure checkbox handler shows the alternate-server fields only
    ''' when the caller enabled them.
    ''' </summary>
    Private _allowAlternateIP As Boolean = False

    Public Overloads Function ShowDialog() As DialogResult
        Return ShowDialog(False)
    End Function

    Public Overloads Function ShowDialog(ByVal allowAlternateIP As Boolean) As DialogResult

        Me._allowAlternateIP = allowAlternateIP

        If gDBConfigMgr.AzureDB = True Then
            ' Checking the box raises chkAzure_CheckedChanged, which overwrites both name boxes;
            ' the assignments below run afterwards and restore the stored values.
            chkAzure.Checked = True
        End If

        If gDBConfigMgr.server Is Nothing Then
            tbServerName.Text = "(local)"
        Else
            If gDBConfigMgr.AzureDB Then
                ' Only the short name is shown, e.g. stored "syvoza.database.windows.net" appears
                ' as "syvoza"; btOK_Click appends the suffix again.
                tbServerName.Text = cTools.SubstringBefore(gDBConfigMgr.server, ".database.windows.net")
            Else
                tbServerName.Text = gDBConfigMgr.server
            End If
        End If
        If gDBConfigMgr.database Is Nothing Then
            tbDBName.Text = "Detail"
        Else
            tbDBName.Text = gDBConfigMgr.database
        End If

        If allowAlternateIP Then
            If gDBConfigMgr.AlternateServer.Length Then
                tbAlternateServerName.Text = gDBConfigMgr.AlternateServer
            End If
        Else
            ' Even when hidden, the field holds the stored value so btOK_Click writes it back
            ' unchanged.
            tbAlternateServerName.Text = gDBConfigMgr.AlternateServer
            tbAlternateServerName.Visible = False
            lblServerAlt.Visible = False
        End If
        Return MyBase.ShowDialog()

    End Function

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        tr.TraceFunctionEntry()
        If ((tbServerName.Text.Length = 0) _
                    Or (tbDBName.Text.Length = 0)) Then
            SyvozaMessage.Show(My.Resources.TxtVousDevezEntrerUnNomDeServeurDeBaseDeDonneeEtUnNomDeBaseDeDonnees, My.Resources.TxtErreurDeSaisie, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Clearing the result keeps the dialog open so the user can correct the input; nothing
            ' is saved.
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            If chkAzure.Checked Then
                gDBConfigMgr.server = tbServerName.Text & ".database.windows.net"
                gDBConfigMgr.database = tbDBName.Text
                gDBConfigMgr.AlternateServer = tbAlternateServerName.Text
                gDBConfigMgr.AzureDB = True
            Else
                gDBConfigMgr.server = tbServerName.Text
                gDBConfigMgr.database = tbDBName.Text
                gDBConfigMgr.AlternateServer = tbAlternateServerName.Text
                gDBConfigMgr.AzureDB = False
            End If
        End If
        tr.TraceFunctionExit()
    End Sub

    Private Sub chkAzure_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAzure.CheckedChanged

        tbServerName.Visible = Not (chkAzure.Checked)
        Label1.Visible = Not (chkAzure.Checked)
        tbAlternateServerName.Visible = (Not chkAzure.Checked) And _allowAlternateIP
        lblServerAlt.Visible = (Not chkAzure.Checked) And _allowAlternateIP

        ' Switching to Azure clears the database name and seeds the server name; unchecking leaves
        ' the current text in place.
        If chkAzure.Checked Then
            tbDBName.Text = ""
            tbServerName.Text = "syvoza"
            
        End If

    End Sub

   
End Class
