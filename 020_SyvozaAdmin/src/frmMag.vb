' Edits one record in a modal dialog. ShowDialog loads the row by id, and ValidateData commits and
' saves it when OK is clicked. Two pairs of handlers keep a bound value and an on-screen control
' in step: the VAT type with the radio buttons, and the invoice mention with its user control.
' Each pair is guarded by its own Boolean so that an update made by one handler does not bounce
' back through the other. Key handlers turn Enter into field navigation and F8 into OK, and
' CopyFactInfo pushes the invoice fields to other selected records.
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports C1.Win.C1Input
Imports C1.Data

Partial Public Class frmMag

#Region "Constructor"

    ''' <summary>
    ''' Re-entry guard shared by the VAT label handler and the radio button handler.
    ''' </summary>
    Private changing As Boolean

    Public Sub New()
        changingMention = False
        InitializeComponent()

        ucMentionFacture1.InitData()
    End Sub

#End Region

    Private idMag As Integer
    Public Overloads Function ShowDialog(ByVal idMag As Integer) As DialogResult
        Me.idMag = idMag

        ' Filters on id, and the lines below read dvMag.Item(0), so a row with this id must exist.
        DSMagFull.Fill(New C1.Data.FilterCondition(DSMagFull, dvMag.TableViewName, "id=" & idMag.ToString), False)
        lblMag.Text = dvMag.Item(0).Item("raison_sociale")
        tbNom.Text = lblMag.Text

        If gGlobalOptions.CanUsePR Then
            UcModeRetrocession1.InitializeControl(DestType.Magasin)
            UcModeRetrocession1.SelectedTypeRetro = CType(dvMag.Item(0).Item("codeRevente"), TypeRetro)
        Else
            UcModeRetrocession1.Visible = False
        End If

        dtMag.SelectedTab = dtpInfo
        Return MyBase.ShowDialog()
    End Function

    Private Sub ValidateData()
        ' Written back only when the retrocession control was initialised rather than hidden,
        ' which mirrors ShowDialog.
        If gGlobalOptions.CanUsePR Then dvMag.Item(0).Item("codeRevente") = UcModeRetrocession1.SelectedTypeRetro
        ' Ends the pending edit before Update, so the latest field values are part of the saved
        ' row.
        dvMag.Item(0).EndEdit()
        DSMagFull.Update()
        ' Setting DialogResult on a modal form closes it.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub lblTypeTVA_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTypeTVA.ValueChanged
        ' A DBNull value leaves the radios untouched, and the guard stops
        ' rbNational_CheckedChanged from writing the value back.
        If Not changing AndAlso Not lblTypeTVA.Value Is DBNull.Value Then
            changing = True
            ' Values other than the two TypeTVA members leave both radios as they were.
            Select Case CType(lblTypeTVA.Value, TypeTVA)
                Case TypeTVA.National : rbNational.Checked = True
                Case TypeTVA.International : rbInternational.Checked = True
            End Select
            changing = False
        End If
    End Sub

    Private Sub rbNational_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNational.CheckedChanged
        If Not changing Then
            changing = True
            If rbNational.Checked Then
                ' Stores the enum as an Integer, and EndCurrentEdit pushes it into the bound row.
                lblTypeTVA.Value = CInt(TypeTVA.National)
            Else
                lblTypeTVA.Value = CInt(TypeTVA.International)
            End If
            BindingContext(dvMag).EndCurrentEdit()
            changing = False
        End If
    End Sub

#Region "Facture Info"

    Private changingMention As Boolean

    Private Sub lblMention_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMention.ValueChanged
        If Not changingMention Then
            changingMention = True
            If lblMention.Value Is DBNull.Value Then
                ' An empty mention is shown as 0 in the control.
                ucMentionFacture1.idMentionFacture = 0
            Else
                ucMentionFacture1.idMentionFacture = lblMention.Value
            End If
            changingMention = False
        End If
    End Sub

    Private Sub ucMentionFacture1_MentionFactureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucMentionFacture1.MentionFactureChanged
        If Not changingMention Then
            changingMention = True
            ' Here 0 is written as-is, not converted back to DBNull.
            lblMention.Value = ucMentionFacture1.idMentionFacture
            BindingContext(dvMag).EndCurrentEdit()
            changingMention = False
        End If
    End Sub

    Private Sub CopyFactInfo()
        Using f As New frmMultiMagList
            If f.ShowDialog(My.Resources.TxtSelectionDesDestinataires, idMag) = Windows.Forms.DialogResult.OK Then
                Using cmd As New cProcExec("UpdateFactTalonInfo")
                    ' Executed once with idMag 0, then once per selected id with the same values,
                    ' so three selected records give four executions.
                    cmd.AddParam("idMag", 0)
                    cmd.AddParam("pRemise", tbRemise.Value)
                    cmd.AddParam("pEscompte", tbEscompte.Value)
                    cmd.AddParam("transportMontant", tbTransportMontant.Value)
                    cmd.AddParam("transportPTotal", tbTransportPTotal.Value)
                    cmd.AddParam("transportMontantPiece", tbTransportMontantPiece.Value)
                    cmd.AddParam("transportTVA", tbTransportTVA.Value)
                    cmd.Exec()
                    ' Selection read from the global selector after the picker returns OK.
                    Dim dv As C1.Data.C1DataView = gMagSelector.SelectedElemList
                    For rowIndex As Integer = 0 To dv.Count - 1
                        cmd.ChangeParamValue("idMag", CType(dv.Item(rowIndex).Item("id"), Integer))
                        cmd.Exec()
                    Next
                End Using
            End If
        End Using
    End Sub

#End Region

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateData()
    End Sub

    Private Sub frmMag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 moves focus to OK and sends Enter, which triggers it as a click would.
        If e.KeyCode = Keys.F8 Then
            Me.ActiveControl = btOK
            SendKeys.Send("{ENTER}")
        End If
    End Sub

    Private Sub frmMag_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Enter in any field from tbInitiales up to, but not including, tbSiren in tab order
            ' acts as Tab. Handled stops the Enter key from reaching the control.
            If Me.ActiveControl.TabIndex >= tbInitiales.TabIndex AndAlso Me.ActiveControl.TabIndex < tbSiren.TabIndex Then
                SendKeys.Send(vbTab)
                e.Handled = True
            End If
            ' Enter on the last field submits the form through OK.
            If Me.ActiveControl Is tbSiren Then
                Me.ActiveControl = btOK
                SendKeys.Send("{ENTER}")
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub btCopyFactInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCopyFactInfo.Click
        CopyFactInfo()
    End Sub

    Private Sub tbCodePostal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCodePostal.Validated
        ' Runs after each validation of the postal code, so any city typed earlier is replaced.
        tbVille.Text = slCommun.Utils.GetCity(tbCodePostal.Text)
    End Sub
End Class
