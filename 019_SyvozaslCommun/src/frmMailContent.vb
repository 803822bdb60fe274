Imports Syvoza.slBase.defs
Imports Syvoza.slBase.glb
Imports Syvoza.slTools

Public Class frmMailContent
    Inherits slBase.frmBaseDlg
    ''' <summary>
    ''' Cleared when a caller sets Subject or Message, so neither the last saved text overwrites the
    ''' caller's text nor the caller's text replaces the remembered default.
    ''' </summary>
    Private _saveContent As Boolean = True

    Public Property Subject() As String
        Get
            Return tbMailTitle.Text
        End Get
        Set(ByVal Value As String)
            _saveContent = False
            tbMailTitle.Text = Value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return tbMailMessage.Text
        End Get
        Set(ByVal Value As String)
            _saveContent = False
            tbMailMessage.Text = Value
        End Set
    End Property

    Private Sub btMailOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMailOpt.Click
        Dim Dlg As New frmMailOptions
        Using Dlg
            Dlg.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Sauvegarde des options de la boîte de dialogue.
    ''' </summary>
    ''' <remarks>Cette méthode doit être surchargée pour se conformer au mode normal de gestion des options de la boîte
    ''' de dialogue.</remarks>
    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        ' Only text the user typed from the remembered defaults is kept for next time.
        If _saveContent Then
            gDialogOptMgr.SetOption(Me, "MailTitle", tbMailTitle.Text)
            gDialogOptMgr.SetOption(Me, "MailMessage", tbMailMessage.Text)
        End If
    End Sub

    ''' <summary>
    ''' Chargement des options de la boîte de dialogue.
    ''' </summary>
    ''' <remarks>Cette méthode doit être surchargée pour se conformer au mode normal de gestion des options de la boîte
    ''' de dialogue.</remarks>
    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        ' Setting Subject or Message before the dialog loads must keep the caller's text here.
        If _saveContent Then
            tbMailTitle.Text = gDialogOptMgr.GetOption(Me, "MailTitle", "")
            tbMailMessage.Text = gDialogOptMgr.GetOption(Me, "MailMessage", "")
        End If
    End Sub
    ''' <summary>
    ''' Read once at Load, so it must be set before the dialog is shown.
    ''' </summary>
    Public Instructions As String = ""

    Private Sub frmMailContent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblInstructions.Text = Instructions
        lblInstructions.Visible = Instructions.Length <> 0
    End Sub
End Class
