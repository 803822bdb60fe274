Imports Syvoza.slBase

''' <summary>
''' Recipient of an internal invoice whose issuer is also its recipient (stock leaving the
''' company): name, company and address typed for the print.
''' </summary>
Public Class frmFactSortieStock
    Inherits frmBaseDlg

    ''' <summary>
    ''' Controls are built in field initialisers at fixed positions, and the constructor only adds
    ''' them.
    ''' </summary>
    Private lblNom As New Label With {.Text = "Nom :", .Location = New Point(12, 15), .AutoSize = True}
    Private tbNom As New TextBox With {.Location = New Point(100, 12), .Size = New Size(260, 20), .Name = "tbNom"}
    Private lblSociete As New Label With {.Text = "Société :", .Location = New Point(12, 41), .AutoSize = True}
    Private tbSociete As New TextBox With {.Location = New Point(100, 38), .Size = New Size(260, 20), .Name = "tbSociete"}
    Private lblAdresse As New Label With {.Text = "Adresse :", .Location = New Point(12, 67), .AutoSize = True}
    Private tbAdresse As New TextBox With {.Location = New Point(100, 64), .Size = New Size(260, 60), .Multiline = True, .Name = "tbAdresse"}
    ''' <summary>
    ''' Because each button carries a DialogResult, a click closes the dialog with that result
    ''' without a handler.
    ''' </summary>
    Private btOK As New Button With {.Text = "OK", .Location = New Point(204, 136), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private btCancel As New Button With {.Text = "Annuler", .Location = New Point(285, 136), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Text is returned as typed, neither trimmed nor checked, so it is empty when left blank.
    ''' </summary>
    Public ReadOnly Property Nom As String
        Get
            Return tbNom.Text
        End Get
    End Property

    Public ReadOnly Property Societe As String
        Get
            Return tbSociete.Text
        End Get
    End Property

    Public ReadOnly Property Adresse As String
        Get
            Return tbAdresse.Text
        End Get
    End Property

    ''' <summary>
    ''' FixedDialog prevents resizing, so the fixed layout holds.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "Destinataire de la facture"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' The height fits the buttons, whose bottom edge is at 136 + 25 = 161, plus a 12 margin.
        Me.ClientSize = New Size(372, 173)
        Me.Controls.AddRange({lblNom, tbNom, lblSociete, tbSociete, lblAdresse, tbAdresse, btOK, btCancel})
        ' Enter triggers OK and Escape triggers Annuler.
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
    End Sub
End Class
