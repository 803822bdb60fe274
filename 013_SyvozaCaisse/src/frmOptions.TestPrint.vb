' Code-behind for the options dialog that tests the FTP settings entered on the form, prints a
' sample ticket, and wires a few dependent controls. TestPrint fills a cVentePrint with fixed
' header values and hands it two callbacks, GetTicketLineTest and GetTicketReglTest, which supply
' two sample article lines and two sample payments by index. When isFact is set, the same sample
' is printed in invoice mode with customer fields added. The remaining handlers filter the post
' data set, keep the quantity-entry and amount-entry checkboxes exclusive, open the mail options
' dialog and enable the card terminal panel.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools
Imports Syvoza.slBons
Imports Syvoza.slCaisse


Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

    Private Sub btCheckFTPConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCheckFTPConnection.Click
        ' The FTP test runs only when CheckFTPParameters accepts the form values, and the port
        ' text is converted with CInt before being passed.
        If CheckFTPParameters() Then
            If cCaissePassageMgr.TestFTP(Me.tbFTPAdresse.Text, CInt(Me.tbFTPPort.Text), Me.tbFTPUser.Text, Me.tbFTPPassword.Text, Me.tbFTPDirectory.Text) Then
                SyvozaMessage.Show(My.Resources.LesParamètresDuSiteFTPOntÉtéVérifiésAvecSuccès, My.Resources.TestSiteFTPCompteur)
                ' Returning here keeps the failure message below from also being shown after a
                ' successful test.
                Return
            End If
            SyvozaMessage.Show(My.Resources.ErreurLorsDeLaVérificationDesParamètresFTP, My.Resources.VérifiezVosParamètresEtVotreConnexionInternet, My.Resources.TestSiteFTPCompteur)
        End If
    End Sub

    '*******************************************************************************************************************
    '* Renvoi la ligne demandé dans un ticket de test
    '*******************************************************************************************************************
    Private Function GetTicketLineTest(ByVal i As Integer, _
                            ByRef idArt As Long, ByRef catStr As String, ByRef sCatStr As String, _
                            ByRef modStr As String, ByRef fournStr As String, ByRef coulStr As String, ByRef tailStr As String, _
                            ByRef qte As Double, ByRef pv As Double, ByRef pvUnitTTC As Double, ByRef remise As Double, _
                            ByRef motifRemise As String, ByRef txTVA As Double) As Boolean


        ' Line callback for cVentePrint: indices 0 and 1 fill the ByRef outputs and return True,
        ' and any other index returns False without assigning anything.
        Select Case i
            Case 0
                idArt = 12345
                modStr = "Modele1"
                catStr = "Categ1"
                sCatStr = "SS Categ11"
                fournStr = "Fourn1"
                coulStr = "coul1"
                tailStr = "Tail1"
                pv = 10
                motifRemise = ""
                txTVA = 0.196
                qte = 2
                remise = 0


            Case 1

                idArt = 45678
                modStr = "Modele2"
                catStr = "Categ2"
                sCatStr = "SS Categ21"
                fournStr = "Fourn2"
                coulStr = "coul2"
                tailStr = "Tail2"
                pv = 115.35
                ' Only this second line carries a discount (10) with a reason, so the sample shows
                ' both a plain and a discounted line.
                motifRemise = "Soldes"
                txTVA = 0.196
                qte = 1
                remise = 10


            Case Else
                Return False
        End Select
        Return True
    End Function

    '*******************************************************************************************************************
    '* Renvoi la ligne demandée de règlement dans un ticket de test
    '*******************************************************************************************************************
    Private Function GetTicketReglTest(ByVal tp As cTicketPrinter, ByVal i As Integer, _
                            ByRef mode As String, ByRef montant As Double) As Integer

        Select Case i
            Case 0
                ' The cash label is built with False for the ASCII flag, while the cheque label
                ' below follows gTicketOptMgr.ForceASCIIPrinter.
                mode = slBase.Utils.GetTypeReglStr(TypeRegl.Especes, False)
                montant = 50
            Case 1
                ' The cheque label carries a date one month after the current date, formatted in
                ' the short date format.
                mode = slBase.Utils.GetTypeReglStr(TypeRegl.Cheque, gTicketOptMgr.ForceASCIIPrinter) & " (" & Now.AddMonths(1).ToShortDateString() & ")"
                montant = 75.35
            Case Else
                ' Payment callback: returns 0 for indices 0 and 1 and -1 for anything beyond,
                ' leaving mode and montant untouched in that case.
                Return -1
        End Select
        Return 0
    End Function


    '*******************************************************************************************************************
    '* Imprime un ticket de test
    '*******************************************************************************************************************
    Private Sub TestPrint(ByVal isFact As Boolean)
        ' Using disposes the printer object after Print, and the two AddressOf callbacks are how
        ' it obtains its lines and payments.
        Using cvp As New cVentePrint(AddressOf GetTicketLineTest, AddressOf GetTicketReglTest)
            cvp.dateStr = Now().ToShortDateString
            cvp.timeStr = Now().ToShortTimeString
            cvp.vendeur = "test"
            cvp.numTicket = 0
            ' The total equals the two sample payments: 50 + 75.35 = 125.35.
            cvp.total = 125.35
            cvp.gRemise = 10
            cvp.gPourcentRemiseStr = "7,97 %"
            cvp.gRemiseStr = "Solde"
            cvp.cadeau = False
            ' Invoice fields are set only in invoice mode, so the plain ticket keeps
            ' factureModeTicket at its default.
            If isFact Then
                cvp.factureModeTicket = True
                cvp.factNum = "num facture"
                cvp.factNom = "nom client"
                cvp.factPrenom = "prenom"
                cvp.factAdr = "3 rue des tests" & vbCrLf & "75000 Paris"
            End If
            cvp.Print()
        End Using

    End Sub

    Private Sub DSPoste_BeforeFill(ByVal sender As System.Object, ByVal e As C1.Data.FillEventArgs) Handles DSPoste.BeforeFill
        ' Each fill of DSPoste is restricted to rows whose idMag is not NULL.
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSPoste, Me.dvPoste.TableViewName, "not idMag is NULL"))
    End Sub

    Private Sub chkSaisieQuantite_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSaisieQuantite.CheckedChanged
        ' Checking one entry mode unchecks the other; the other handler then sees an unchecked box
        ' and does nothing, so the two handlers do not loop.
        If Me.chkSaisieQuantite.Checked = True Then
            Me.chkSaisieMontant.Checked = False
        End If
    End Sub

    Private Sub chkSaisieMontant_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSaisieMontant.CheckedChanged
        If Me.chkSaisieMontant.Checked = True Then
            Me.chkSaisieQuantite.Checked = False
        End If
    End Sub

    Private Sub btMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btMail.Click
        Using mailOptionsFrm As New slCommun.frmMailOptions
            mailOptionsFrm.ShowDialog()
        End Using
    End Sub

    Private Sub chkUseCBTerminal_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseCBTerminal.CheckedChanged
        ' The card terminal panel is editable only while its checkbox is checked.
        Me.pnlTPE.Enabled = Me.chkUseCBTerminal.Checked
    End Sub


End Class
