Imports C1.Win.C1Input

''' <summary>
''' Asks for a numeric interval: from (De) to (A), the start not above the end.
''' </summary>
Public Class frmEnterInterval
    Inherits Form

    Protected WithEvents lblDe As Label
    Protected WithEvents lblA As Label
    Protected WithEvents lblError As Label
    Protected WithEvents tbDe As TextBox
    Protected WithEvents tbA As TextBox
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    ''' <summary>
    ''' Read only in OnLoad to choose how many decimals the two boxes show.
    ''' </summary>
    Private _format As FormatTypeEnum = FormatTypeEnum.GeneralNumber

    Public Sub New()
        lblDe = New Label With {.Name = "lblDe", .Text = My.Resources.TxtDe, .Location = New Point(12, 12), .Size = New Size(40, 20), .TabIndex = 0}
        tbDe = New TextBox With {.Name = "tbDe", .Location = New Point(58, 9), .Size = New Size(80, 20), .TextAlign = HorizontalAlignment.Right, .TabIndex = 1}
        lblA = New Label With {.Name = "lblA", .Text = "à", .Location = New Point(146, 12), .Size = New Size(20, 20), .TabIndex = 2}
        tbA = New TextBox With {.Name = "tbA", .Location = New Point(170, 9), .Size = New Size(80, 20), .TextAlign = HorizontalAlignment.Right, .TabIndex = 3}
        lblError = New Label With {.Name = "lblError", .Location = New Point(12, 36), .Size = New Size(238, 30), .ForeColor = Color.Red, .TabIndex = 4}
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .Location = New Point(94, 70), .Size = New Size(75, 25), .TabIndex = 5, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(175, 70), .Size = New Size(75, 25), .TabIndex = 6, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {lblDe, tbDe, lblA, tbA, lblError, btOK, btCancel})
        Me.Name = "frmEnterInterval"
        Me.Text = "Saisie d'un intervalle"
        Me.ClientSize = New Size(262, 107)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    ''' <summary>
    ''' De and A are both the values shown when the form loads and the result; they change only when
    ''' OK passes both checks, so Cancel keeps the values the caller set.
    ''' </summary>
    Public Property De() As Decimal
    Public Property A() As Decimal

    ''' <summary>
    ''' Display format of the two values (Currency shows two decimals).
    ''' </summary>
    Public Sub SetFormat(ByVal format As FormatTypeEnum)
        _format = format
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Example: De = 12.5 shows "12.50" with Currency, "12.5" otherwise; "0.####" keeps up to
        ' four decimals and drops trailing zeros. Both use the current culture's decimal
        ' separator.
        Dim fmt As String = If(_format = FormatTypeEnum.Currency, "0.00", "0.####")
        tbDe.Text = De.ToString(fmt)
        tbA.Text = A.ToString(fmt)
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        ' Replacing "." with the culture's separator lets a point be typed where the culture uses
        ' a comma: under a French culture "12.5" becomes "12,5" and parses as 12.5.
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim vDe, vA As Decimal
        ' An empty or non-numeric box in either field gives the same "values required" message.
        If Not Decimal.TryParse(tbDe.Text.Trim.Replace(".", sep), vDe) OrElse Not Decimal.TryParse(tbA.Text.Trim.Replace(".", sep), vA) Then
            lblError.Text = My.Resources.TxtLaSaisieDesValeursEstObligatoire
            Exit Sub
        End If
        ' Equal values are allowed: 5 to 5 is a valid interval.
        If vDe > vA Then
            lblError.Text = My.Resources.TxtLaValeurDeDepartDoitEtreInferieureOuEgaleALaValeurDeFin
            Exit Sub
        End If
        De = vDe
        A = vA
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
