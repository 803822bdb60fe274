' Dialog for defining a resale price rule: a mode chosen by radio buttons, a reference resale
' price index, a numeric value and rounding settings. The rule is stored as a six-field,
' semicolon-separated formula string. The Formule getter builds this string from the controls, and
' its private setter parses it back into them. The private ShowDialog overload arranges which
' controls are visible before the formula is loaded. Radio button events retune the price box and
' the rounding control. The OK handler keeps the dialog open while the input is incomplete.
Imports Syvoza.slTools
Imports Syvoza.slBase

Public Class frmPVRevente

    ''' <summary>
    ''' True when the rule should apply only to the selected rows; the checkbox is forced on
    ''' whenever an initial formula or a selection is supplied.
    ''' </summary>
    Public ReadOnly Property ApplyToSelection() As Boolean
        Get
            Return Me.chkOnlySelected.Checked
        End Get
    End Property

    Public ReadOnly Property FixedPrice() As Boolean
        Get
            Return Me.rbFixe.Checked
        End Get
    End Property
    Public ReadOnly Property PA() As Boolean
        Get
            Return Me.rbPA.Checked
        End Get
    End Property
    Public ReadOnly Property PV() As Boolean
        Get
            Return Me.rbPV.Checked
        End Get
    End Property
    ''' <summary>
    ''' Signed index into cbPVR, positive for the plus option and negative for the minus option. It
    ''' is 0 whenever neither relative option is checked, so fixed, rbPA and rbPV rules all carry 0.
    ''' </summary>
    Public ReadOnly Property PR() As Integer
        Get
            If Me.rbPlusPVR.Checked Then
                Return Me.cbPVR.SelectedIndex
            ElseIf Me.rbMoinsPVR.Checked Then
                Return -Me.cbPVR.SelectedIndex
            Else
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property Value() As Double
        Get
            Return Me.tbPrice.Value()
        End Get
    End Property
    Public Property Formule() As String
        Get
            Dim form As String
            If Me.rbPA.Checked Then
                form = -2
            ElseIf Me.rbPV.Checked Then
                form = -1
            Else
                form = 1
            End If
            ' Example: minus option, index 2, value 10, rounding 1/0/2 gives "1;-2;10;1;0;2". The
            ' value is written and read with current-culture conversions.
            form &= ";" & Me.PR() & ";" & Me.Value & ";" & Me.UcArrondi1.type & ";" & Me.UcArrondi1.sens & ";" & Me.UcArrondi1.unite
            Return form
        End Get
        Private Set(ByVal form As String)
            ' The ModeRevente value comes only from the first field. The sign of the second field
            ' then separates plus, minus and fixed, mirroring PR.
            Dim f() As String
            f = form.Split(";")
            ' Any string without exactly six fields is ignored, so the controls keep their current
            ' state.
            If f.Length = 6 Then
                Dim mode As ModeRevente = CInt(f(0))
                Select Case mode
                    Case ModeRevente.marge
                        Me.rbPA.Checked = True
                    Case ModeRevente.pvAPA
                        Me.rbPV.Checked = True
                    Case ModeRevente.PrixDeRevente
                        Dim remid As Integer = CInt(f(1))
                        If remid > 0 Then
                            Me.rbPlusPVR.Checked = True
                            Me.cbPVR.SelectedIndex = remid
                        ElseIf remid < 0 Then
                            Me.rbMoinsPVR.Checked = True
                            Me.cbPVR.SelectedIndex = -remid
                        Else
                            Me.rbFixe.Checked = True
                        End If
                End Select
                Me.tbPrice.Value = CDbl(f(2))
                Me.UcArrondi1.type = CInt(f(3))
                Me.UcArrondi1.sens = CInt(f(4))
                Me.UcArrondi1.unite = CInt(f(5))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Editing an existing formula; the checkbox is always forced on and hidden.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal numPR As Integer, ByVal formuleInit As String) As System.Windows.Forms.DialogResult
        Return Me.ShowDialog(numPR, formuleInit, False)
    End Function

    ''' <summary>
    ''' Creating a new rule with no formula, so the relative options stay hidden.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal numPR As Integer, ByVal hasSel As Boolean) As System.Windows.Forms.DialogResult
        Return Me.ShowDialog(numPR, Nothing, hasSel)
    End Function

    Private Overloads Function ShowDialog(ByVal numPR As Integer, ByVal formuleInit As String, ByVal hasSel As Boolean) As System.Windows.Forms.DialogResult

        Me.Text = String.Format(My.Resources.FormatingPrixDeRevente0, numPR)
        ' The relative reference options can be shown only when editing a formula for a resale
        ' price other than the first.
        If numPR = 1 Or formuleInit Is Nothing Then
            Me.rbMoinsPVR.Visible = False
            Me.rbPlusPVR.Visible = False
            Me.cbPVR.Visible = False
        End If
        Me.UcArrondi1.InitControl()
        If formuleInit Is Nothing Then
            If hasSel Then
                Me.chkOnlySelected.Checked = True
                Me.lblApplyAll.Visible = False
            Else
                Me.chkOnlySelected.Visible = False
            End If
        Else
            Me.lblApplyAll.Visible = False
            Me.chkOnlySelected.Checked = True
            Me.chkOnlySelected.Visible = False
            Me.rbFixe.Visible = False
            Me.rbPV.Text = My.Resources.TxtEnMoinsDuPrixDeVenteDuDestinataire
            ' Index 0 is a blank entry, so index i names resale price i. That is why OK rejects an
            ' index of 0 or below.
            If numPR <> 1 Then
                Me.cbPVR.Items.Add(" ")
                For i As Integer = 1 To numPR - 1
                    Me.cbPVR.Items.Add(String.Format(My.Resources.FormatingPrixDeRevente0, i))
                Next
            End If
            ' Set after the items are added and the rounding control is initialised, so
            ' SelectedIndex and the rounding fields land in range.
            Me.Formule = formuleInit
        End If
        Return MyBase.ShowDialog()
    End Function


    ''' <summary>
    ''' Applies the dialog's rounding settings to a computed price.
    ''' </summary>
    Public Function ComputeArrondi(ByVal val As Double) As Double
        Return Me.UcArrondi1.ComputeValue(val)
    End Function

    ''' <summary>
    ''' The fixed mode takes a currency amount. The other modes take a percentage.
    ''' </summary>
    Private Sub SetRemiseParam()
        If Me.FixedPrice Then
            Me.gbPrix.Text = My.Resources.TxtPrixDeRevente
            Me.tbPrice.FormatType = C1.Win.C1Input.FormatTypeEnum.Currency
            Me.cbPVR.Enabled = False
        Else
            Me.gbPrix.Text = My.Resources.TxtPourcentage
            Me.tbPrice.FormatType = C1.Win.C1Input.FormatTypeEnum.Percent
            Me.cbPVR.Enabled = Me.rbPlusPVR.Checked Or Me.rbMoinsPVR.Checked
        End If
        ' Rounding is disabled only for the fixed mode, regardless of which other mode is chosen.
        Me.UcArrondi1.Enabled = Not Me.rbFixe.Checked
    End Sub

    Private Sub rbPA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPA.CheckedChanged
        Me.SetRemiseParam()
    End Sub
    Private Sub rbPV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPV.CheckedChanged
        Me.SetRemiseParam()
    End Sub
    Private Sub rbPlusPVR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPlusPVR.CheckedChanged
        Me.SetRemiseParam()
    End Sub
    Private Sub rbMoinsPVR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMoinsPVR.CheckedChanged
        Me.SetRemiseParam()
    End Sub
    Private Sub rbFixe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFixe.CheckedChanged
        Me.SetRemiseParam()
    End Sub

    ''' <summary>
    ''' Setting DialogResult to None cancels the close, so the user can correct the input.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        If Me.tbPrice.Value Is System.DBNull.Value Then
            SyvozaMessage.Show(My.Resources.VousDevezEntrerUneValeurDeRemise, My.Resources.TxtErreurDeSaisie, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf (Me.rbPlusPVR.Checked Or Me.rbMoinsPVR.Checked) AndAlso Me.cbPVR.SelectedIndex <= 0 Then
            SyvozaMessage.Show(My.Resources.VousDevezSélectionnerUnPrixDeReventeDeRéférence, My.Resources.TxtErreurDeSaisie, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub
End Class
