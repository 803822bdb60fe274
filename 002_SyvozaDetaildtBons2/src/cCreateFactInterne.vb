' Builds one internal invoice or credit note from a set of delivery notes, all inside one database
' transaction. The constructor turns the given note ids into a row filter and sets up a dataset
' and view. Create then loads those rows, sums amounts, quantities and TVA in the shared TVA
' manager, writes the document through the AddFact procedure and links every note to it through
' UpdateBL. Display and Print work only after Create has stored a positive document id.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slConnect

Friend Class cCreateFactInterne
    Private ReadOnly idMag As Integer
    Private ReadOnly idDest As Integer
    Private bliFilter As String = ""
    Private ReadOnly DSFactBLInterne As New C1.Data.C1DataSet
    Private ReadOnly dvListBLInterne As New C1.Data.C1DataView

    Public ReadOnly Property Trace As String

    Public Sub New(ByVal idMag As Integer, ByVal idDest As Integer, ByVal lstBLI As List(Of Integer))
        Me.idMag = idMag
        Me.idDest = idDest

        ' Joins one clause per id, e.g. ids 5 and 9 give "idLivr=5 or idLivr=9".
        Dim sep As New cStringSeparator(" or ")
        For Each i As Integer In lstBLI
            sep.AddElementFormat("idLivr={0}", i)
        Next
        bliFilter = sep.Build

        With DSFactBLInterne
            .DataLibrary = "slDataLibrary"
            .DataSetDef = "DSFactBLInterne"
            .FillOnRequest = False
            .Locale = New System.Globalization.CultureInfo("fr-FR")
            .Name = "DSFactBLInterne"
            .SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        End With

        With dvListBLInterne
            .AllowAddNew = False
            .AllowDelete = False
            .DataSet = DSFactBLInterne
            .ReadOnly = True
            .TableName = ""
            .TableViewName = "ListeBLInterne"
        End With
    End Sub


    ''' <summary>
    ''' Returns True only after commit; any failure rolls back and is rethrown as a SyvozaException,
    ''' so False is never returned.
    ''' </summary>
    Public Function Create(ByVal typeBonfinal As TypeFact, ByVal dateFact As Date, ByVal autoValidate As Boolean, ByVal tp As Double) As Boolean
        Dim retVal As Boolean = False
        Dim cte As Integer
        Dim obs As String = ""
        Dim montant As Double

        mTypeBonFinal = typeBonfinal

        ' Lecture de la liste des BL
        DSFactBLInterne.Fill(New C1.Data.FilterCondition(DSFactBLInterne, dvListBLInterne.TableViewName, bliFilter), False)

        Dim qte As Integer = 0
        Dim mttva As Double
        Dim somTVA As Double = 0

        ' The TVA manager is shared global state, so it is reset before this invoice's amounts are
        ' added to it.
        slCommun.defs.gTVAMgr.InitTVATable()
        With dvListBLInterne
            For i As Integer = 0 To .Count - 1
                With .RowAt(i)
                    ' A nonzero totAtypique replaces the row's HT amount and adds no TVA to the
                    ' manager.
                    If CDbl(.Item("totAtypique")) = 0 Then
                        mttva = CDbl(.Item("txTVA")) / 100
                        slCommun.defs.gTVAMgr.AddAmount(mttva, CDbl(.Item("montantTVA")))
                        somTVA += CDbl(.Item("montantHT"))
                    Else
                        somTVA += CDbl(.Item("totAtypique"))
                    End If
                    qte += CInt(.Item("quantite"))
                    ' A nonzero length converts to True, so empty remarks are skipped.
                    If CStr(.Item("obs")).Length Then
                        obs &= CStr(.Item("obs")) & vbNewLine
                    End If
                End With
            Next
        End With

        ' Calcul des remises et pénalités
        Dim cf As New cCalcFact(idDest, somTVA, qte)
        ' Without TVA for this destination, the amounts just gathered are cleared, so the TVA
        ' parameters below are written as zeros.
        If Not cf.HasTVA Then
            slCommun.defs.gTVAMgr.InitTVATable()
        End If

        ' Pré-validation
        If autoValidate Then
            Dim sTVA As Double
            Dim tvaG As Double = 0

            ' Worked example: 1000 HT, 10% remise, 2% escompte, tp 1 gives 1000 × 0.9 × 0.98 ×
            ' 1.01 = 890.82.
            montant = somTVA * (1 - cf.PRemise / 100)
            montant *= 1 - cf.PEscompte / 100
            montant *= 1 + tp / 100
            If cf.HasTVA Then
                ' Each TVA amount gets the same three factors, and the sum is rounded to cents
                ' before it is added to the total.
                For Each m As Double In slCommun.defs.gTVAMgr.GetAmounts()
                    sTVA = m * (1 - cf.PRemise / 100)
                    sTVA *= 1 - cf.PEscompte / 100
                    sTVA *= 1 + tp / 100
                    tvaG += sTVA
                Next
            End If
            montant += Math.Round(tvaG, 2)

            ' Transport
            If typeBonfinal = TypeFact.FA Then
                ' Transport is added with its own TVA rate, for type FA only.
                montant += cf.Transport * (1 + cf.PTVATransport / 100)
            End If

        End If

        Try
            slConnect.defs.gTxMgr.StartTransaction()

            ' Without auto-validation the document is saved with number -1 and a total of 0, but
            ' the HT sum is still written.
            Dim numFact As Integer = -1
            If autoValidate Then
                If typeBonfinal = TypeFact.FA Then
                    ' FA numbers come from the source store's sequence; other types use the
                    ' destination's sequence.
                    numFact = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Facture, idMag)
                Else
                    numFact = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Facture, idDest)
                End If
            End If

            Using cp As New cProcExec("AddFact")
                cp.AddParam("type", typeBonfinal)
                cp.AddParam("numero", CStr(numFact))
                cp.AddParam("date", dateFact.ToShortDateString)
                cp.AddParam("montant", montant)
                cp.AddParam("montantht", somTVA)
                cp.AddParam("ech", 0)
                cte = 0
                ' One tva parameter per TVA amount: with two amounts, tva1 and tva2 are set, and
                ' the loop below pads tva3 to tva5 with 0.
                For Each m As Double In slCommun.defs.gTVAMgr.GetAmounts()
                    cte += 1
                    cp.AddParam("tva" & cte, m)
                Next
                For i As Integer = cte To 4
                    cp.AddParam("tva" & i + 1, 0)
                Next
                cp.AddParam("remise", cf.PRemise)
                cp.AddParam("escompte", cf.PEscompte)
                cp.AddParam("taxePara", tp)
                If typeBonfinal = TypeFact.FA Then
                    cp.AddParam("transportHT", cf.Transport)
                Else
                    cp.AddParam("transportHT", 0)
                End If
                cp.AddParam("transportTVA", cf.PTVATransport)
                cp.AddParam("tvaFixe", 0)
                ' The procedure returns the new document id through this output parameter, and
                ' Display and Print rely on it.
                cp.AddParam("id", 0, Data.ParameterDirection.Output)
                cp.Exec()
                idFact = CInt(cp.IntParamValue("id"))
            End Using

            ' Mise à jour des BL 
            Using cp As New cProcExec("UpdateBL")
                ' One command is reused: only idBL changes per row, and every listed note gets the
                ' new document id.
                cp.AddParam("idBL", 0)
                cp.AddParam("idFact", idFact)
                cp.AddParam("num", "")
                For ix As Integer = 0 To dvListBLInterne.Count - 1
                    cp.ChangeParamValue("idBL", dvListBLInterne.RowAt(ix).Item("idLivr"))
                    cp.Exec()
                Next
            End Using

            If autoValidate Then
                Dim txtFact As String
                If typeBonfinal = TypeFact.FA Then
                    txtFact = My.Resources.TxtFactureInterne
                Else
                    txtFact = My.Resources.TxtAvoirInterne
                End If
                Dim nomMag As String = slCommun.defs.gMagSelector.ElemName(idDest)
                ' The logged text carries no amount; the amount is added to Trace only after
                ' logging.
                _Trace = String.Format("Création {0} N°{1} ({2})", txtFact, numfact, nomMag)

                slCommun.Utils.LogOperation(idMag, Trace, montant, qte, TypeOperation.FF, idFact, False, False)
                _Trace &= String.Format(" - {0:c}", montant)
            End If

            slConnect.defs.gTxMgr.CommitTransaction()

            retVal = True
        Catch ex As Exception
            slConnect.defs.gTxMgr.RollbackTransaction()
            Throw New cTools.SyvozaException("Erreur de pré-sauvegarde de la piece", ex)
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Stays 0 until Create has run the AddFact procedure, and Display and Print do nothing while
    ''' it is 0.
    ''' </summary>
    Private idFact As Integer
    Private mTypeBonFinal As TypeFact

    Public Function Display() As Boolean
        If idFact > 0 Then
            Using frm As New FrmDetailFa
                ' Returns True only when the detail form closes with OK.
                If frm.ShowDialog(idFact, slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK Then
                    Return True
                End If
            End Using
        End If
        Return False
    End Function

    Public Sub Print(ByVal nbr As Integer)
        If idFact > 0 Then
            Using frm As New FrmDetailFa
                ' Direct auto-print mode prints the document nbr times through the form.
                frm.NbrPrint = nbr
                frm.ShowDialog(idFact, slBaseGrid.defs.AutoPrintMode.Direct)
            End Using
        End If
    End Sub

End Class
