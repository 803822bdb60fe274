Imports C1.Win.C1Input

''' <summary>
''' Asks for a number in a given format (integer, number, percent, currency), optionally between
''' a minimum and a maximum. A percent is typed as shown (15 for 15 %) and returned as a
''' fraction (0.15).
''' </summary>
Public Class frmEnterNumber
    Inherits Form

    Protected WithEvents lblDesc As Label
    Protected WithEvents tbNumber As TextBox
    Protected WithEvents lblUnit As Label
    Protected WithEvents lblError As Label
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    Private _result As Decimal
    Private _format As FormatTypeEnum = FormatTypeEnum.GeneralNumber
    ''' <summary>
    ''' Nothing means no bound; bounds are compared through CDbl, so any numeric value (Integer,
    ''' Decimal, numeric text) works, while a non-numeric one throws InvalidCastException when OK is
    ''' clicked.
    ''' </summary>
    Private _min As Object
    Private _max As Object

    Public Sub New()
        lblDesc = New Label With {.Name = "lblDesc", .Location = New Point(12, 9), .Size = New Size(276, 20), .TabIndex = 0}
        tbNumber = New TextBox With {.Name = "tbNumber", .Location = New Point(12, 32), .Size = New Size(200, 20), .TextAlign = HorizontalAlignment.Right, .TabIndex = 1}
        lblUnit = New Label With {.Name = "lblUnit", .Location = New Point(218, 35), .Size = New Size(70, 20), .TabIndex = 2}
        lblError = New Label With {.Name = "lblError", .Location = New Point(12, 58), .Size = New Size(276, 30), .ForeColor = Color.Red, .TabIndex = 3}
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .Location = New Point(132, 94), .Size = New Size(75, 25), .TabIndex = 4, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(213, 94), .Size = New Size(75, 25), .TabIndex = 5, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {lblDesc, tbNumber, lblUnit, lblError, btOK, btCancel})
        Me.Name = "frmEnterNumber"
        Me.Text = "Saisie d'un nombre"
        Me.ClientSize = New Size(300, 131)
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
    ''' Value shown when the dialog opens, and the value entered once it is closed with OK.
    ''' </summary>
    Public Property Result() As Decimal
        Get
            Return _result
        End Get
        Set(ByVal value As Decimal)
            _result = value
        End Set
    End Property

    ''' <summary>
    ''' Value shown when the dialog opens, given as text or number.
    ''' </summary>
    Public WriteOnly Property DefaultValue() As Object
        Set(ByVal value As Object)
            Dim d As Decimal
            ' "." is mapped to the culture's separator: under a French culture "12.5" becomes
            ' "12,5" and gives 12.5. A value that does not parse is ignored and _result keeps its
            ' value.
            If value IsNot Nothing AndAlso Decimal.TryParse(value.ToString.Replace("."c, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), d) Then _result = d
        End Set
    End Property

    Public Overloads Function ShowDialog(ByVal title As String, ByVal format As FormatTypeEnum, Optional ByVal min As Object = Nothing, Optional ByVal max As Object = Nothing) As DialogResult
        Me.Text = title
        lblDesc.Text = title
        _format = format
        _min = min
        _max = max
        Select Case format
            Case FormatTypeEnum.Percent
                lblUnit.Text = "%"
                ' The stored fraction is shown as a percent: 0.155 shows "15.5".
                tbNumber.Text = (_result * 100D).ToString("0.##")
            Case FormatTypeEnum.Currency
                lblUnit.Text = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
                tbNumber.Text = _result.ToString("0.00")
            Case FormatTypeEnum.Integer
                ' Truncate drops the fraction without rounding: 3.7 shows "3".
                tbNumber.Text = Decimal.Truncate(_result).ToString("0")
            Case Else
                tbNumber.Text = _result.ToString("0.####")
        End Select
        tbNumber.SelectAll()
        Return MyBase.ShowDialog()
    End Function

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Dim value As Decimal
        ' "%" is removed and "." mapped to the culture's separator, so "15.5%" reads as 15.5 in a
        ' culture using a comma.
        Dim text As String = tbNumber.Text.Trim.Replace("%", "").Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        ' In Integer format a fractional entry is refused: "3.5" shows the input error.
        If Not Decimal.TryParse(text, value) OrElse (_format = FormatTypeEnum.Integer AndAlso value <> Decimal.Truncate(value)) Then
            lblError.Text = My.Resources.TxtErreurDeSaisie
            tbNumber.Focus()
            Exit Sub
        End If
        ' The division comes before the bound check, so bounds for a percent are fractions: min 0
        ' and max 1 mean 0 % to 100 %.
        If _format = FormatTypeEnum.Percent Then value /= 100D

        ' Both bounds are inclusive: with min 0, a value of 0 passes.
        If (_min IsNot Nothing AndAlso CDbl(value) < CDbl(_min)) OrElse (_max IsNot Nothing AndAlso CDbl(value) > CDbl(_max)) Then
            ' The message is chosen by bound set: a percent bounded by 0 and 1 (a missing bound
            ' counts as that value) gets the 0-to-1 text; no maximum with a minimum of at most 1
            ' gets the "above 0" text; otherwise the bounds are listed, e.g. min 5, max 10 and 12
            ' entered give "… : 5 .. 10".
            If _format = FormatTypeEnum.Percent AndAlso CDbl(If(_min, 0)) = 0 AndAlso CDbl(If(_max, 1)) = 1 Then
                lblError.Text = My.Resources.TxtErreurDeSaisieLaValeurDoitEtreCompriseEntre0Et1
            ElseIf _max Is Nothing AndAlso CDbl(_min) <= 1 Then
                lblError.Text = My.Resources.TxtErreurDeSaisieLaValeurDoitEtreSuperieureA0
            Else
                lblError.Text = String.Format("{0} : {1} .. {2}", My.Resources.TxtErreurDeSaisie, If(_min, ""), If(_max, ""))
            End If
            tbNumber.Focus()
            Exit Sub
        End If
        ' _result changes only here, after every check passes, so Cancel keeps the value shown at
        ' opening.
        _result = value
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
