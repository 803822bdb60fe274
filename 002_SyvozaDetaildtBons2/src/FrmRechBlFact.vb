' Builds a supplier invoice or credit note from delivery or return notes that the user ticks on
' the search screen. ShowDialog sets the document type and captions; F8 or the button then runs
' ProcessFactAv. ProcessFactAv reloads the ticked notes through DSFactBL, whose BeforeFill handler
' limits the load to those notes. It then totals HT amounts and VAT per rate, creates the header
' with AddFact, and links every note to it with UpdateBL in one transaction. Finally it opens the
' new document in FrmDetailFa.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slConnect.cProcExec
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools


Public Class FrmRechBlFact

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        RequiredAccess = UserAccess.ModuleBonsA

    End Sub

    ''' <summary>
    ''' Stores the note type in typeBL, which later picks between Facture and Avoir, then sets the
    ''' captions to match. The invoice-link, all-suppliers and merge options are hidden, so the
    ''' search is always limited to the selected supplier or store.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal typeDeBL As TypeBonLivraison) As DialogResult

        SetModeSaisie()

        typeBL = typeDeBL : chkAvecFact.Visible = False : rbAllFournMag.Visible = False : rbFournMag.Checked = True : btMerge.Visible = False
        If typeBL = TypeBonLivraison.BLSortieEntrepot Then
            Me.Text = "Saisie de facture - Sélection des bons de livraison"
            btFactAv.Text = "Facture (F8)"
        ElseIf typeBL = TypeBonLivraison.BRSortieEntrepot Then
            Me.Text = "Saisie d'avoir - Sélection des bons de retour"
            btFactAv.Text = "Avoir (F8)"
        End If

        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' The invoice/credit button is enabled and disabled together with the base form's action
    ''' buttons.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)

        MyBase.EnableActionButtons(enable)
        btFactAv.Enabled = enable

    End Sub

    Private Sub ProcessFactAv()

        Dim SumHT, SumHTAvecRemise As Double
        Dim i, nbVte, idFact As Integer
        Dim remiseMoy As Double
        Dim dr As C1.Data.C1DataRow

        If Not HasRowChecked() Then
            SyvozaMessage.Show("Vous devez sélectionner au moins un bon.", "Sélection invalide") : Return
        End If

        ' Fill raises DSFactBL_BeforeFill, which narrows the load to the ticked rows, so the loop
        ' below only sees the notes being invoiced.
        DSFactBL.Fill()

        gTVAMgr.InitTVATable()
        For i = 0 To dvListBL.Count - 1
            dr = dvListBL(i)
            ' A note with a non-zero totAtypique counts that total for both gross and discounted
            ' HT and adds no VAT. Otherwise its HT amounts are summed and its VAT is filed under
            ' its rate, converted from percent to a fraction.
            If CDbl(dr("totAtypique")) = 0 Then
                Dim ht As Double = CDbl(dr("montantHT")), htar As Double = CDbl(dr("montantHTAvecRemise"))
                Dim tx As Double = CDbl(dr("txTVA")) / 100, tva As Double = CDbl(dr("montantTVA"))
                gTVAMgr.AddAmount(tx, tva)
                SumHT = SumHT + ht
                SumHTAvecRemise = SumHTAvecRemise + htar
                If CStr(dr("obs")).Length <> 0 Then nbVte = nbVte + 1
            Else
                SumHT = SumHT + CDbl(dr("totAtypique"))
                SumHTAvecRemise = SumHTAvecRemise + CDbl(dr("totAtypique"))
                If CStr(dr("obs")).Length <> 0 Then nbVte = nbVte + 1
            End If
        Next

        ' The average discount is a percentage. For example, SumHT 200 and SumHTAvecRemise 180
        ' give (1 − 0.9) × 100 = 10. The zero check avoids dividing by zero when every note totals
        ' 0.
        remiseMoy = If(SumHT = 0, 0, (1 - SumHTAvecRemise / SumHT) * 100)

        Using db As New slBons.dcBonsDataContext(slConnect.defs.gDBConfigMgr.cxString)
            If CType(db.FournMags.First(Function(f) f.id = idDest).typeTVA, Boolean?) Then gTVAMgr.InitTVATable()
        End Using

        Try

            ' The header creation and every note update share one transaction, so a failure
            ' part-way leaves no invoice and no note linked.
            slConnect.defs.gTxMgr.StartTransaction()

            Using cp = New cProcExec("AddFact")
                cp.AddParam("type", If(typeBL = TypeBonLivraison.BLSortieEntrepot, TypeFact.Facture, TypeFact.Avoir))
                cp.AddParam("numero", "")
                cp.AddParam("date", Now.ToShortDateString)
                cp.AddParam("montant", 0D)
                cp.AddParam("montantht", SumHT)
                cp.AddParam("ech", 0)
                Dim j As Integer = 0
                ' Each VAT amount from the manager fills tva1, tva2 and so on in order. The next
                ' loop sets the remaining slots up to tva5 to 0. With two amounts, tva3 to tva5
                ' are sent as 0.
                For Each x As Double In gTVAMgr.GetAmounts
                    j = j + 1
                    cp.AddParam("tva" & j, x)
                Next
                For j = j + 1 To 5 : cp.AddParam("tva" & j, 0) : Next
                cp.AddParam("remise", remiseMoy)
                cp.AddParam("escompte", 0)
                cp.AddParam("taxePara", 0)
                cp.AddParam("transportHT", 0)
                ' The base rate is scaled by 100, the reverse of the division applied to txTVA
                ' above.
                cp.AddParam("transportTVA", gTVAMgr.GetBaseTVA * 100)
                cp.AddParam("tvaFixe", 0)
                cp.AddParam("id", 0, ParameterDirection.Output)

                cp.Exec()

                ' The new document's id comes back through the output parameter and is used to
                ' link the notes and open the detail screen.
                idFact = cp.IntParamValue("id")
            End Using

            ' The parameters are declared once. Only idBL changes on each execution, once per
            ' loaded note.
            Using cfac = New cProcExec("UpdateBL")
                cfac.AddParam("idBL", 0)
                cfac.AddParam("idFact", idFact)
                cfac.AddParam("num", "")
                For i = 0 To dvListBL.Count - 1
                    cfac.ChangeParamValue("idBL", dvListBL(i)("idLivr"))
                    cfac.Exec()
                Next
            End Using

            slConnect.defs.gTxMgr.CommitTransaction()

        Catch ex As Exception
            slConnect.defs.gTxMgr.RollbackTransaction()
            ' The rollback runs before the error is rethrown wrapped, so the caller never sees a
            ' half-saved document.
            Throw New cTools.SyvozaException("Erreur de pré-sauvegarde de la piece", ex)
        End Try

        Using dlg As New FrmDetailFa()
            ' The search screen closes only when the detail screen returns OK. Otherwise the user
            ' stays on the selection.
            If dlg.ShowDialog(idFact, slBaseGrid.defs.AutoPrintMode.None) = Windows.Forms.DialogResult.OK Then Me.Close()
        End Using

    End Sub


    '--------------------------------------------------------------------------------
    '	
    '   Facture Bl
    '	
    '--------------------------------------------------------------------------------
    Private Sub btFactAv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFactAv.Click
        ProcessFactAv()
    End Sub

    '--------------------------------------------------------------------------------
    '	
    '	TOUCHES FONCTIONS CLAVIER
    '	
    ' 	F8			Facturer BL
    '	
    '--------------------------------------------------------------------------------
    Private Sub frmRechBLFact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 acts only while the button is visible and then marks the key as handled.
        If e.KeyCode = Keys.F8 And btFactAv.Visible = True Then ProcessFactAv() : e.Handled = True
    End Sub

    Private Sub DSFactBL_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSFactBL.BeforeFill

        ' Grid column 2 of each ticked row holds the note id. The ids are joined with " or ",
        ' giving for example "idLivr=5 or idLivr=9". A filled observation box also limits the load
        ' to observations starting with its text.
        Dim rows As New cStringSeparator(" or ")
        For Each r As C1.Win.C1FlexGrid.Row In CheckedRows()
            rows.AddElementFormat("idLivr={0}", r(2))
        Next
        e.Filter.Add(New C1.Data.FilterCondition(DSFactBL, dvListBL.TableViewName, rows.Build))
        If tbObs.Text.Length <> 0 Then e.Filter.Add(New C1.Data.FilterCondition(DSFactBL, dvListBL.TableViewName, PrepareSQLLikeSearch("obs", SearchMode.VeryStartingBy, tbObs.Text)))

    End Sub

End Class
