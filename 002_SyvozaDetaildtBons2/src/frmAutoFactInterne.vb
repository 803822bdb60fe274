' Creates, in one batch, an internal document of the chosen TypeFact between one store and each
' store in a selected group. ShowDialog asks for both sides through gMagSelector, then shows the
' form. The start button runs Process, which walks the selected stores and refills DSRechBLInterne
' once for each. The BeforeFill handler builds its filter from idOrig and idCurrentDest, so both
' must be set before each Fill. The matching delivery note ids go to cCreateFactInterne, which
' creates, traces and prints one document per store.
Imports System.Collections.Generic
Imports Syvoza.slBase
Imports C1.Data
Imports Syvoza.slCommun
Imports System.Windows.Forms

Public Class frmAutoFactInterne
    ''' <summary>
    ''' idOrig is the single store picked in ShowDialog. idCurrentDest is the counterpart store for
    ''' the current loop pass and is read by the BeforeFill filter.
    ''' </summary>
    Private idOrig, idCurrentDest As Integer
    Private typeBonFinal As TypeFact
    Public Overloads Function ShowDialog(typeBon As TypeFact) As DialogResult
        Dim st As String
        typeBonFinal = typeBon

        ' For FacturationInt the single store is the sender and the group are recipients; for any
        ' other type the roles are swapped, and BeforeFill swaps idDest and idMag the same way.
        If typeBon = TypeFact.FacturationInt Then
            st = Nothing
            ' The current depot is preselected; a cancelled selection returns Abort before the
            ' form is ever shown.
            idOrig = gIdDepot
            If Not gMagSelector.SelectOneElem(st, idOrig, "Magasin expéditeur") Then
                Return Windows.Forms.DialogResult.Abort
            End If
            lblExpT.Text = st

            If Not gMagSelector.SelectMultiElem("Magasins destinataires", idOrig) Then
                Return Windows.Forms.DialogResult.Abort
            End If
            lblDestT.Text = gMagSelector.Title
            tTip.SetToolTip(lblDestT, lblDestT.Text)
        Else
            st = Nothing
            idOrig = gIdDepot
            If Not gMagSelector.SelectOneElem(st, idOrig, "Magasin destinataire") Then
                Return Windows.Forms.DialogResult.Abort
            End If
            lblDestT.Text = st

            If Not gMagSelector.SelectMultiElem("Magasins expéditeurs", idOrig) Then
                Return Windows.Forms.DialogResult.Abort
            End If
            lblExpT.Text = gMagSelector.Title
            tTip.SetToolTip(lblExpT, lblExpT.Text)

        End If

        dtpDate.Value = Now

        ' Only FacturationInt and Avoir set a title and icon; other types keep the form's
        ' defaults.
        Select Case typeBonFinal
            Case TypeFact.FacturationInt
                Text = "Facturation automatique"
                SetIcon(My.Resources.Fact_Int_16)
            Case TypeFact.Avoir

                Text = "Avoirs automatiques"
                SetIcon(My.Resources.Avoir_Int_16)
        End Select

        ' The label keeps its designed text when the post's mention is "T.P.".
        If slBase.defs.MyPoste.MentionTaxeFacture <> "T.P." Then
            lblMentiontaxeFacture.Text = slBase.defs.MyPoste.MentionTaxeFacture
        End If


        Return MyBase.ShowDialog()
    End Function


    Private Sub Process()
        Me.Cursor = Cursors.WaitCursor
        Dim i, j As Integer
        Dim iList As New List(Of Integer)


        UcPrinterList1.SetPrinter()

        tbLog.Clear()
        ucDateSel.Store()
        Dim dvDest = gMagSelector.SelectedElemList

        For i = 0 To gMagSelector.SelectedElemCount - 1
            ' Lets the form repaint and show log lines while a long batch runs.
            Application.DoEvents()

            idCurrentDest = dvDest(i)("id")
            DSRechBLInterne.Clear()
            DSRechBLInterne.Fill()

            ' A store with no matching delivery note is logged and skipped, so no empty document
            ' is created.
            If dvLivrInterne.Count = 0 Then
                AddLog(String.Format("Magasin {0}: aucun bon trouvé", dvDest(i)("raison_sociale")))
                Continue For
            End If

            iList.Clear()
            For j = 0 To dvLivrInterne.Count - 1
                iList.Add(dvLivrInterne(j)("id"))
            Next

            Dim CreateFactInterne = New cCreateFactInterne(idOrig, idCurrentDest, iList)
            ' The tbPTP value is scaled by 100, so 2.5 is passed as 250. On failure nothing is
            ' printed and the loop moves on to the next store.
            If Not CreateFactInterne.Create(typeBonFinal, dtpDate.Value, True, CDbl(tbPTP.Value) * 100) Then
                AddLog(String.Format("Magasin {0}: Erreur de création du bon", dvDest(i)("raison_sociale")))
                Continue For
            End If

            AddLog(CreateFactInterne.Trace)
            CreateFactInterne.Print(tbNbrPrint.Value)
        Next

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub AddLog(txt As String)
        tbLog.AppendText(txt)
        tbLog.AppendText(vbCrLf)

        ' Keeps the newest log line in view.
        tbLog.ScrollToCaret()
    End Sub

    Private Sub DSRechBLInterne_BeforeFill(sender As Object, e As FillEventArgs) Handles DSRechBLInterne.BeforeFill

        If typeBonFinal = TypeFact.FacturationInt Then
            e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "idDest=" & CStr(idCurrentDest)))
            e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "idMag=" & CStr(idOrig)))
        Else
            e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "idDest=" & CStr(idOrig)))
            e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "idMag=" & CStr(idCurrentDest)))
        End If
        ' Only delivery notes not yet invoiced, with pointe set to 1 and of internal type, are
        ' picked up.
        e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "idFact IS NULL"))
        e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "pointe = 1"))
        e.Filter.Add(New FilterCondition(DSRechBLInterne, dvLivrInterne.TableViewName, "type=" & CStr(TypeBL.Interne)))

    End Sub

    Private Sub btStart_Click(sender As System.Object, e As System.EventArgs) Handles btStart.Click
        Process()
    End Sub
    Protected Overrides Sub SaveDialogOptions()
        ' Options are stored as strings; LoadDialogOptions converts them back, falling back to 1
        ' copy and 0 when nothing is stored.
        slBase.defs.gDialogOptMgr.SetOption(Me, "nbrPrint", CStr(CInt(tbNbrPrint.Value)))
        slBase.defs.gDialogOptMgr.SetOption(Me, "tp", CStr(CDbl(tbPTP.Value)))
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        tbNbrPrint.Value = CInt(slBase.defs.gDialogOptMgr.GetOption(Me, "nbrPrint", "1"))
        tbPTP.Value = CDbl(slBase.defs.gDialogOptMgr.GetOption(Me, "tp", "0"))
    End Sub


End Class
