Imports C1.Win.C1Input
Imports C1.Data
Imports System.Windows.Forms
Imports Syvoza.slBase

Public Class frmFactDispatch
    ''' <summary>
    ''' Amount the five instalments must add up to, taken from the total passed to ShowDialog.
    ''' </summary>
    Private total As Double
    ''' <summary>
    ''' Instalment count last chosen in Repartition; it keeps its earlier value when the number
    ''' dialog does not return OK.
    ''' </summary>
    Private ech As Int32 = 0
    ''' <summary>
    ''' Caller's view; SaveEch deletes and re-adds rows through it, so the caller sees the result
    ''' once the dialog closes.
    ''' </summary>
    Private dvEch As C1DataView
    ''' <summary>
    ''' Written into the idFact column of every saved row.
    ''' </summary>
    Private idFact As Integer

    ''' <summary>
    ''' A document type outside the six listed cases leaves the form title unchanged.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idFact As Integer, ByVal numFact As String, ByVal typeFact As TypeFact, ByVal totalTTC As Double, ByRef dvEchFact As C1DataView) As DialogResult
        dvEch = dvEchFact
        Me.total = totalTTC
        Me.idFact = idFact

        Select Case typeFact
            Case TypeFact.Avoir
                Me.Text = "Dispatch d'avoir"
            Case TypeFact.AvoirInterne
                Me.Text = "Dispatch d'avoir interne"
            Case TypeFact.Facture
                Me.Text = "Dispatch de facture"
            Case TypeFact.FactureInterne
                Me.Text = "Dispatch de facture interne"
            Case TypeFact.FactureClient
                Me.Text = "Dispatch de facture client"
            Case TypeFact.AvoirClient
                Me.Text = "Dispatch d'avoir client"

        End Select

        ' An empty number or "-1" hides both number labels instead of showing a placeholder.
        If numFact = "" OrElse numFact = "-1" Then
            lblFactNum.Visible = False
            lblTFactNum.Visible = False
        Else
            lblFactNum.Text = numFact
        End If
        InitDispatch()
        tbTotal.Value = total
        Return MyBase.ShowDialog()
    End Function

    Private Sub InitDispatch()
        InitLignes()
        If dvEch.Count = 0 Then
            tbEch1.Value = total
            dtp1.Value = Now
        Else
            If dvEch.Count >= 1 Then
                RemplisLigneEcheance(dvEch.Item(0), tbEch1, dtp1)

                If dvEch.Count >= 2 Then
                    RemplisLigneEcheance(dvEch.Item(1), tbEch2, dtp2)

                    If dvEch.Count >= 3 Then
                        RemplisLigneEcheance(dvEch.Item(2), tbEch3, dtp3)

                        If dvEch.Count >= 4 Then
                            RemplisLigneEcheance(dvEch.Item(3), tbEch4, dtp4)

                            If dvEch.Count >= 5 Then
                                RemplisLigneEcheance(dvEch.Item(4), tbEch5, dtp5)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Amounts are shown as absolute values, so a row stored as -250 appears as 250.
    ''' </summary>
    Private Sub RemplisLigneEcheance(ByVal dataRow As C1DataRow, ByRef tbEch As C1NumericEdit, ByRef dtp As C1DateEdit)
        tbEch.Enabled = True
        dtp.Enabled = True
        dtp.Value = CDate(dataRow.Item("dateEch"))
        tbEch.Value = Math.Abs(CDbl(dataRow.Item("montant")))
    End Sub

    Private Sub Repartition()
        Dim frm As New slTools.frmEnterNumber
        Dim dialogResult As DialogResult = frm.ShowDialog("Nombre d'échéances", CType(10, FormatTypeEnum), 2, 5)
        If dialogResult = Windows.Forms.DialogResult.OK Then
            ech = CType(frm.Result, Int32)
        End If
        frm.Dispose()
        frm = Nothing

        ' Any result other than Cancel regenerates the lines, even when OK was not returned and
        ' ech kept its earlier value.
        If dialogResult <> Windows.Forms.DialogResult.Cancel Then
            InitLignes()

            Dim montantEch As Double = Math.Round(total / ech)
            tbEch1.Value = total - (montantEch * (ech - 1))
            dtp1.Value = Now

            dtp2.Value = Now.AddMonths(1)
            tbEch2.Value = CStr(montantEch)
            If ech >= 3 Then
                dtp3.Enabled = True
                dtp3.Value = Now.AddMonths(2)
                tbEch3.Value = CStr(montantEch)
            End If

            If ech >= 4 Then
                dtp4.Enabled = True
                dtp4.Value = Now.AddMonths(3)
                tbEch4.Value = CStr(montantEch)
            End If

            If ech >= 5 Then
                dtp5.Enabled = True
                dtp5.Value = Now.AddMonths(4)
                tbEch5.Value = CStr(montantEch)
            End If
        End If
    End Sub

    Private Sub InitLignes()
        tbEch1.Value = 0
        tbEch2.Value = 0
        tbEch2.Enabled = False
        tbEch3.Value = 0
        tbEch3.Enabled = False
        dtp3.Enabled = False
        tbEch4.Value = 0
        tbEch4.Enabled = False
        dtp4.Enabled = False
        tbEch5.Value = 0
        tbEch5.Enabled = False
        dtp5.Enabled = False
    End Sub

    Private Sub ValidateEch()
        Dim totalCalc As Double
        ' The sum goes through CMoney and is then compared exactly with total, so any remaining
        ' difference, even a cent, is rejected.
        totalCalc = slCommun.CV.CMoney(CDbl(tbEch1.Value) + CDbl(tbEch2.Value) + CDbl(tbEch3.Value) + CDbl(tbEch4.Value) + CDbl(tbEch5.Value))
        If totalCalc <> total Then
            slTools.SyvozaMessage.Show(String.Format("Le total des montants entrés ({0:c}) ne correspond pas au total de la facture", totalCalc), "Erreur de saisie")
            ' None keeps the modal form open for correction; OK closes it after the rows are
            ' saved.
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            SaveEch()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' With every amount reset to zero, SaveEch deletes all rows and adds none, and the dialog
    ''' stays open.
    ''' </summary>
    Private Sub CleanEch()
        InitLignes()
        SaveEch()
    End Sub

    Private Sub SaveEch()
        ' Every existing row is removed first, so afterwards the view holds only the lines saved
        ' below.
        While dvEch.Count <> 0
            dvEch.Delete(0)
        End While
        ' Lines are saved in order and any line with a zero amount is skipped. When every line is
        ' zero the view is left empty.
        Dim rowEch As C1DataRow
        If CDbl(tbEch1.Value) <> 0 Then
            rowEch = dvEch.AddNew
            rowEch.Item("montant") = tbEch1.Value
            ' Dates are stored as short date strings, which drops the time of day that Now
            ' supplied.
            rowEch.Item("dateEch") = CDate(dtp1.Value).ToShortDateString
            rowEch.Item("idFact") = idFact
            rowEch.EndEdit()
        End If

        If CDbl(tbEch2.Value) <> 0 Then
            rowEch = dvEch.AddNew
            rowEch.Item("montant") = tbEch2.Value
            rowEch.Item("dateEch") = CDate(dtp2.Value).ToShortDateString
            rowEch.Item("idFact") = idFact
            rowEch.EndEdit()
        End If

        If CDbl(tbEch3.Value) <> 0 Then
            rowEch = dvEch.AddNew
            rowEch.Item("montant") = tbEch3.Value
            rowEch.Item("dateEch") = CDate(dtp3.Value).ToShortDateString
            rowEch.Item("idFact") = idFact
            rowEch.EndEdit()
        End If

        If CDbl(tbEch4.Value) <> 0 Then
            rowEch = dvEch.AddNew
            rowEch.Item("montant") = tbEch4.Value
            rowEch.Item("dateEch") = CDate(dtp4.Value).ToShortDateString
            rowEch.Item("idFact") = idFact
            rowEch.EndEdit()
        End If

        If CDbl(tbEch5.Value) <> 0 Then
            rowEch = dvEch.AddNew
            rowEch.Item("montant") = tbEch5.Value
            rowEch.Item("dateEch") = CDate(dtp5.Value).ToShortDateString
            rowEch.Item("idFact") = idFact
            rowEch.EndEdit()
        End If
    End Sub

    Private Sub dtp2_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtp2.ValueChanged
        tbEch2.Enabled = True
        tbEch2.Value = CStr(total - CDbl(tbEch1.Value))
        tbEch2.Select()
        dtp3.Enabled = True
    End Sub

    Private Sub dtp3_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtp3.ValueChanged
        tbEch3.Enabled = True
        tbEch3.Value = CStr(total - CDbl(tbEch1.Value) - CDbl(tbEch2.Value))
        tbEch3.Select()
        dtp4.Enabled = True
    End Sub

    Private Sub dtp4_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtp4.ValueChanged
        tbEch4.Enabled = True
        tbEch4.Value = CStr(total - CDbl(tbEch1.Value) - CDbl(tbEch2.Value) - CDbl(tbEch3.Value))
        tbEch4.Select()
        dtp5.Enabled = True
    End Sub

    Private Sub dtp5_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtp5.ValueChanged
        tbEch5.Enabled = True
        tbEch5.Value = CStr(total - CDbl(tbEch1.Value) - CDbl(tbEch2.Value) - CDbl(tbEch3.Value) - CDbl(tbEch4.Value))
        tbEch5.Select()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateEch()
    End Sub

    Private Sub btRepart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btRepart.Click
        Repartition()
    End Sub

    Private Sub btDeleteAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDeleteAll.Click
        CleanEch()
    End Sub

    Private Sub frmFactDispatch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            'Répartition des échéances
            Repartition()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F8 Then
            'Valider la saisie des échéances
            Me.ActiveControl = btOK
            ValidateEch()
            e.Handled = True
        End If
    End Sub

    Private Sub frmFactDispatch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Enter moves to the next control only when the focused control's tab index lies
            ' between those of dtp1 and dtp5. This relies on the amount and date boxes sitting in
            ' that tab range.
            If Me.ActiveControl.TabIndex >= dtp1.TabIndex AndAlso Me.ActiveControl.TabIndex <= dtp5.TabIndex Then
                Me.SelectNextControl(Me.ActiveControl, True, True, True, False)
                e.Handled = True
            End If
        End If
    End Sub
End Class
