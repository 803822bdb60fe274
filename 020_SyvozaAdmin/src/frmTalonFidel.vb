''' <summary>
''' The text printed at the foot of the loyalty-card receipt in place of the formula
''' (gGlobalOptions.TalonFidel, printed by slFidele): empty keeps the formula.
''' </summary>
Public Class frmTalonFidel
    Inherits Syvoza.slBase.frmBaseDlg

    Private WithEvents tbTalon As TextBox
    Private lblTalon As Label
    Private WithEvents btOK As Button
    Private WithEvents btCancel As Button

    Public Sub New()
        lblTalon = New Label With {.Location = New Point(12, 9), .Size = New Size(400, 34), .TabIndex = 0,
            .Text = "Texte imprimé sur le talon de la carte de fidélité (vide : la formule de fidélité est imprimée) :"}
        tbTalon = New TextBox With {.Location = New Point(12, 46), .Size = New Size(400, 120), .Multiline = True,
            .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True, .TabIndex = 1,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ' Setting DialogResult on the button closes the modal form with OK when clicked, so no
        ' click handler is needed.
        btOK = New Button With {.Location = New Point(232, 176), .Size = New Size(87, 27), .Text = "OK", .TabIndex = 2,
            .DialogResult = DialogResult.OK, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        btCancel = New Button With {.Location = New Point(325, 176), .Size = New Size(87, 27), .Text = "Annuler", .TabIndex = 3,
            .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Controls.AddRange(New Control() {lblTalon, tbTalon, btOK, btCancel})
        ClientSize = New Size(424, 215)
        Text = "Talon de la carte de fidélité"
        ' Enter is left to the multiline text box, which has AcceptsReturn set, so it inserts a
        ' line break instead of closing the dialog; OK must be clicked, while Escape still cancels
        ' through CancelButton.
        AcceptButton = Nothing
        CancelButton = btCancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>The text as entered, trimmed.</summary>
    Public ReadOnly Property Result() As String
        Get
            ' Trimming turns text made only of spaces or line breaks into an empty string, which
            ' keeps the loyalty formula on the receipt.
            Return tbTalon.Text.Trim
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal talon As String) As DialogResult
        ' The current text is preloaded, so the user edits it rather than retyping it.
        tbTalon.Text = talon
        Return MyBase.ShowDialog()
    End Function
End Class
