' Reads cash-register files made of fixed-length sale records and either shows them in a tree grid
' or writes them to the database through stored procedures. Display and Import follow the same
' path. InitMultipleFiles builds the file list, and CaisseOpenNextFile opens each file in turn and
' rolls the per-file counters into the totals. Records are then read one after another with
' FileGet until an exception ends the file. CaisseTerminateMultipleFile closes the last file and
' reports the totals. Each record is one ticket whose detail and payment blocks are cut into
' fixed-size substrings and decoded at fixed offsets. For a partial import, DeleteCaisses first
' removes the registers that fall in the files' date ranges.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports Syvoza.Import.ImpObj
Imports Syvoza.Import.ImpObj.defs
Imports Syvoza.Import.ImpObj.cConvert
Imports Syvoza.slTools.cTools
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports System.Data.SqlClient
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports System.Threading

Public Class cImportCaisse

    ''' <summary>
    ''' The record length is taken from the CVente structure so that random-access reads and the
    ''' progress count use the same size.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        recordLength = Len(New Import.CVente)
    End Sub

    ''' <summary>
    ''' Builds a three-level tree in the grid: level 0 is one node per file, level 1 is one node per
    ''' ticket, and level 2 holds the ticket's detail lines and payments. Nothing is written to the
    ''' database.
    ''' </summary>
    Public Overrides Sub Display(ByVal lsvResult As ListView, ByVal fgResult As C1FlexGrid)
        Dim vente As New Import.CVente
        ' FileGet needs a ValueType variable passed by reference to fill a structure, so each read
        ' goes into this boxed copy and is then copied back into vente.
        Dim boxedVente As ValueType = vente
        Dim currentRow, det As Integer
        Dim [option] As String
        Dim isAcompte As Boolean
        Dim numArticle As Integer
        Dim detail As String
        Dim sizeDet As Integer = Len(New CDetailVente)
        Dim regl As String
        Dim sizeReg As Integer = Len(New CReglVente)

        lsvResult.Visible = False
        MyBase.Display(fgResult)
        ' Nothing is shown if the file list cannot be built. CaisseTerminateMultipleFile is only
        ' reached inside this branch.
        If InitMultipleFiles(ImpObj.defs.caisseDir) Then
            ' Columns 1 to 7 describe the ticket, columns 8 to 13 a detail line, and columns 14 to
            ' 18 a payment, so each row fills only its own group.
            fgResult.Cols.Count = 19
            fgResult.Cols(0).Caption = "fichier"
            fgResult.Cols(0).TextAlign = TextAlignEnum.LeftCenter
            fgResult.Cols(1).Caption = "ticket"
            fgResult.Cols(2).Caption = "details"
            fgResult.Cols(3).Caption = "vendeur"
            fgResult.Cols(4).Caption = "montant"
            fgResult.Cols(5).Caption = "heure"
            fgResult.Cols(6).Caption = "type"
            fgResult.Cols(7).Caption = "option"
            fgResult.Cols(8).Caption = "code barre"
            fgResult.Cols(9).Caption = "pVente"
            fgResult.Cols(10).Caption = "remise"
            fgResult.Cols(11).Caption = "mesRemise"
            fgResult.Cols(12).Caption = "tva"
            fgResult.Cols(13).Caption = "pAchat"
            fgResult.Cols(14).Caption = "libelle"
            fgResult.Cols(15).Caption = "nature"
            fgResult.Cols(16).Caption = "montant"
            fgResult.Cols(17).Caption = "montantDev"
            fgResult.Cols(18).Caption = "date R."
            fgResult.BeginUpdate()
            Try
                While CaisseOpenNextFile()
                    currentRow += 1
                    fgResult.Rows.InsertNode(currentRow, 0)
                    fgResult(currentRow, 0) = SubstringAfter(currentFileName, "\")

                    ' The register date is made from the text after "." in the file name plus the
                    ' month and year given by GetFileMonthYear. Import builds the same string the
                    ' same way.
                    fgResult(currentRow, 2) = SubstringAfter(currentFileName, ".") & "/" & GetFileMonthYear(currentFileName)
                    ' Record numbering and the ticket counter restart for each file.
                    currentRecordNumber = 1
                    det = 0

                    Try ' Ticket level
                        Do
                            ' A record number of -1 reads the next record. The Do loop has no exit
                            ' test of its own, so reading past the last record raises the
                            ' exception that ends this file.
                            FileGet(currentFileNum, boxedVente, -1)
                            vente = boxedVente
                            DoStepProgress(-1)

                            currentRow += 1
                            fgResult.Rows.InsertNode(currentRow, 1)
                            det += 1
                            fgResult(currentRow, 1) = det

                            ' Only the first sVendeur characters of the fixed-width seller field
                            ' are meaningful.
                            fgResult(currentRow, 3) = vente.vendeur.Substring(0, vente.sVendeur)
                            fgResult(currentRow, 4) = commonFunc.RealToDouble(vente.montant)
                            fgResult(currentRow, 5) = vente.heure
                            ' A ticket with no detail lines is treated as a deposit. tdet is
                            ' forced to 1 so that the detail loop still shows the single line that
                            ' carries the deposit amount.
                            If vente.tdet = 0 Then
                                vente.tdet = 1
                                fgResult(currentRow, 6) = "acompte"
                                isAcompte = True
                            Else
                                fgResult(currentRow, 6) = ""
                                isAcompte = False
                            End If
                            [option] = ""
                            ' The time field also carries flags. A negative value means cancelled
                            ' and a value above 10000 means tax-exempt, and each flag is stripped
                            ' before the next test. For example, -11435 gives "Annulé  Détaxe" and
                            ' leaves 1435.
                            If vente.heure < 0 Then
                                [option] = "Annulé "
                                vente.heure = -vente.heure
                            End If
                            If vente.heure > 10000 Then
                                [option] += " Détaxe"
                                vente.heure -= 10000
                            End If
                            fgResult(currentRow, 7) = [option]

                            ' Detail i takes the slice starting at i*sizeDet of the detail block.
                            ' Inside it, bytes 4, 10, 18 and 24 start six-byte reals for price,
                            ' discount, VAT and purchase price, and bytes 16 and 17 hold a short
                            ' integer.
                            For i As Int32 = 0 To vente.tdet - 1 ' les détails
                                currentRow += 1
                                fgResult.Rows.InsertNode(currentRow, 2)
                                fgResult(currentRow, 2) = "Ligne " & i + 1
                                detail = vente.detail.Substring(i * sizeDet, sizeDet)
                                numArticle = CVI(detail.Substring(0, 4))
                                ' A deposit line with article 0 shows the ticket total as its
                                ' price, because the record has no priced detail.
                                If numArticle = 0 AndAlso isAcompte Then
                                    fgResult(currentRow, 8) = 0
                                    fgResult(currentRow, 9) = commonFunc.RealToDouble(vente.montant)
                                Else
                                    fgResult(currentRow, 8) = numArticle
                                    fgResult(currentRow, 9) = commonFunc.RealToDouble(detail.Substring(4, 6))
                                    fgResult(currentRow, 10) = commonFunc.RealToDouble(detail.Substring(10, 6))
                                    fgResult(currentRow, 11) = CVS(detail.Substring(16, 2))
                                    fgResult(currentRow, 12) = commonFunc.RealToDouble(detail.Substring(18, 6))
                                    fgResult(currentRow, 13) = commonFunc.RealToDouble(detail.Substring(24, 6))
                                End If
                            Next

                            ' Payment i takes the slice starting at i*sizeReg. Byte 0 is the label
                            ' length, the label starts at byte 1, byte 11 is the payment kind,
                            ' byte 12 starts the amount and byte 18 starts the currency amount.
                            For i As Int32 = 0 To vente.treg - 1 ' les reglements
                                currentRow += 1
                                fgResult.Rows.InsertNode(currentRow, 2)
                                fgResult(currentRow, 2) = "Reglement " & i + 1
                                regl = vente.reglement.Substring(i * sizeReg, sizeReg)
                                Dim lReg, lLibelle As Byte
                                lReg = Asc(regl.Substring(11, 1))
                                lLibelle = Asc(regl.Substring(0, 1))
                                ' Any kind other than 1 to 4 leaves columns 14, 15, 17 and 18
                                ' empty, but the amount in column 16 is still shown.
                                Select Case lReg
                                    Case 1 'Espece
                                        fgResult(currentRow, 14) = regl.Substring(1, lLibelle)
                                        ' A cash payment whose currency amount differs from its
                                        ' amount is shown as foreign currency. When the two are
                                        ' equal it is plain cash.
                                        If commonFunc.RealToDouble(regl.Substring(18, 6)) <> commonFunc.RealToDouble(regl.Substring(12, 6)) Then
                                            fgResult(currentRow, 15) = "Devise"
                                            fgResult(currentRow, 17) = commonFunc.RealToDouble(regl.Substring(18, 6))
                                        Else
                                            fgResult(currentRow, 15) = "Esp."
                                            fgResult(currentRow, 17) = 0
                                        End If
                                        fgResult(currentRow, 18) = ""
                                    Case 2 'Chèque
                                        fgResult(currentRow, 14) = "Chèque"
                                        fgResult(currentRow, 15) = "Chèque"
                                        fgResult(currentRow, 17) = 0
                                        fgResult(currentRow, 18) = regl.Substring(1, lLibelle)
                                    Case 3 'Carte
                                        fgResult(currentRow, 14) = regl.Substring(1, lLibelle)
                                        fgResult(currentRow, 15) = "Carte"
                                        fgResult(currentRow, 17) = 0
                                        fgResult(currentRow, 18) = ""
                                    Case 4 'Acompte
                                        fgResult(currentRow, 14) = regl.Substring(1, lLibelle)
                                        fgResult(currentRow, 15) = "Acompte/Avoir"
                                        fgResult(currentRow, 17) = 0
                                        fgResult(currentRow, 18) = ""
                                End Select
                                fgResult(currentRow, 16) = commonFunc.RealToDouble(regl.Substring(12, 6))
                            Next

                            ' stopNow is checked after each whole ticket, so a stop request never
                            ' leaves a ticket half shown.
                            If importMgr.stopNow Then Exit Do
                            ' When a refresh is requested, the batched update is closed and
                            ' reopened so the rows loaded so far get painted, and then the flag is
                            ' cleared.
                            If importMgr.refreshDisplay Then
                                fgResult.EndUpdate()
                                fgResult.Refresh()
                                fgResult.BeginUpdate()
                                importMgr.refreshDisplay = False
                            End If
                            ' Sleep(0) gives up the rest of the time slice so other threads can
                            ' run between tickets.
                            Thread.Sleep(0)
                        Loop
                    Catch ex As IOException
                    Catch ex As Exception
                        ' An IOException is caught silently and only ends the current file, after
                        ' which the next file is opened. Any other exception is reported and stops
                        ' all remaining files.
                        DoRaiseException(ex)
                        Exit While
                    End Try
                    If importMgr.stopNow Then Exit While

                End While

            Catch ex As Exception
                DoRaiseException(ex)
            End Try

            ' The wait cursor covers the column auto-sizing, which can take time on a large grid.
            Cursor.Current = Cursors.WaitCursor
            fgResult.AutoSizeCols()
            ' The levels shown here are the same levels used when the rows were inserted: files at
            ' 0 and tickets at 1.
            fgResult.Tree.Show(1)
            fgResult.Tree.Show(0)
            fgResult.EndUpdate()
            Cursor.Current = Cursors.Default

            ' Closes the last open file and reports the totals, or reports the interruption if the
            ' user stopped.
            CaisseTerminateMultipleFile()
        End If
    End Sub

    ''' <summary>
    ''' Creates one register per file, then for each record a ticket, its lines and its payments.
    ''' Each stored-procedure object is set up once and only has its values changed between calls,
    ''' so any value not reset for a row keeps its previous value.
    ''' </summary>
    Public Overrides Sub Import()
        Dim vente As New Import.CVente
        Dim boxedVente As ValueType = vente
        Dim idMag, idVendeur As Integer
        Dim nomVen As String

        Dim dateMontantCaisse As String
        Dim datePart As DateTime

        ' The procedure objects are built once before the loops so that each row only changes
        ' parameter values instead of rebuilding the commands.
        Dim spAddCaisse As New cProcExec("AddCaisse")
        Dim spAddTicket As New cProcExec("AddTicket")
        Dim spChangeTicketOption As New cProcExec("Import_ChangeTicketOption")
        Dim spAddTicketLigne As New cProcExec("AddTicketLigne")
        Dim spAddTicketReglement As New cProcExec("AddTicketReglement")

        Dim dateMontantTicket As DateTime
        Dim idCaisse As Int32
        Dim idTicket As Int32

        Dim [option] As Int32
        Dim numArticle As Integer
        Dim detail As String
        Dim sizeDet As Integer = Len(New CDetailVente)
        Dim regl As String
        Dim sizeReg As Integer = Len(New CReglVente)

        Dim lReg, lLibelle As Byte
        Dim montantReg, TVA As Double
        Dim isAcompte As Boolean
        Dim remiseManuelle As Double
        Dim idTypeRemise As Int32

        Dim isRemiseManuelle As Boolean

        Dim remises As Dictionary(Of Int32, String) = New Dictionary(Of Int32, String)

        MyBase.Import()
        If InitMultipleFiles(ImpObj.defs.caisseDir) Then
            Try
                ' Partial import works in two steps. The registers covering each file's date range
                ' are deleted first, so the re-import does not fail on registers that already
                ' exist.
                If importMgr.isPartial Then
                    DeleteCaisses()
                    DoAddWarning("Etape 2: import des caisses dans la plage de dates", warningLevelEnum.Verbose)
                End If

                ' Parameters are declared here with placeholder values. The real values are set
                ' with ChangeParamValue before each Exec, and the new row id comes back through
                ' the InputOutput "id" parameter.
                spAddCaisse.AddParam("idMag", 0)
                spAddCaisse.AddParam("date", "")
                spAddCaisse.AddParam("montantInit", 0D)
                spAddCaisse.AddParam("cloture", 1)
                spAddCaisse.AddParam("id", 0, ParameterDirection.InputOutput)

                spAddTicket.AddParam("idCaisse", 0)
                spAddTicket.AddParam("idVendeur", 0)
                spAddTicket.AddParam("montant", 0D)
                spAddTicket.AddParam("nomClient", "", 30, ParameterDirection.Input)
                spAddTicket.AddParam("optionTicket", 0)
                spAddTicket.AddParam("heure", 0)
                spAddTicket.AddParam("idFidel", 0)
                spAddTicket.AddParam("id", 0, ParameterDirection.InputOutput)

                spChangeTicketOption.AddParam("idTicket", 0)
                spChangeTicketOption.AddParam("option", 0)

                spAddTicketLigne.AddParam("idTicket", 0)
                spAddTicketLigne.AddParam("idArticle", 0)
                spAddTicketLigne.AddParam("pVente", 0D)
                spAddTicketLigne.AddParam("remise", 0D)
                spAddTicketLigne.AddParam("idTypeRemise", 0)
                spAddTicketLigne.AddParam("TVA", 0D)
                spAddTicketLigne.AddParam("pAchat", 0D)
                spAddTicketLigne.AddParam("idAncienArticle", 0)
                spAddTicketLigne.AddParam("quantite", 1)
                spAddTicketLigne.AddParam("id", 0, ParameterDirection.InputOutput)

                spAddTicketReglement.AddParam("idTicket", 0)
                spAddTicketReglement.AddParam("libelle", "", 30, ParameterDirection.Input)
                spAddTicketReglement.AddParam("idTypeReglement", 0)
                spAddTicketReglement.AddParam("montant", 0D)
                spAddTicketReglement.AddParam("montantDevise", 0D)
                spAddTicketReglement.AddParam("date", "", 10, ParameterDirection.Input)
                spAddTicketReglement.AddParam("id", 0, ParameterDirection.InputOutput)

                ' Loads the discount types once as id to name. Ids are read as Int16, so the id
                ' column must be a smallint. The dictionary is also updated later when new types
                ' are created.
                Using sqlCn As New SqlConnection(gDBConfigMgr.cxString)
                    sqlCn.Open()
                    Using sqlCmd As New SqlCommand("SELECT id, nom FROM TypeRemise", sqlCn)
                        Dim dr As SqlDataReader = sqlCmd.ExecuteReader
                        While dr.Read
                            remises(dr.GetInt16(0)) = dr.GetString(1)
                        End While
                        dr.Close()
                        dr = Nothing
                    End Using
                    sqlCn.Close()
                End Using

                ' An unknown shop only stops the run when stopOnFatalError is set. Otherwise the
                ' file is imported with the negative shop id.
                While CaisseOpenNextFile()
                    idMag = commonFunc.MagIdFromFileName(currentFileName, 6)
                    If idMag < 0 Then
                        DoAddWarning(String.Format("Magasin non trouvé dans la base. Fichier={0}{1}", currentFileName, ControlChars.CrLf), warningLevelEnum.Basic)
                        If importMgr.stopOnFatalError Then Exit While
                    End If

                    currentRecordNumber = 1

                    ' The date is parsed with the current culture. A name that does not give a
                    ' valid date throws, and this is caught by the outer handler, which ends all
                    ' files.
                    dateMontantCaisse = SubstringAfter(currentFileName, ".") & "/" & GetFileMonthYear(currentFileName)
                    datePart = DateTime.Parse(dateMontantCaisse)
                    ' If the register cannot be created, the whole file is skipped. The remaining
                    ' records are not read, and the next CaisseOpenNextFile call closes the file.
                    Try
                        spAddCaisse.ChangeParamValue("idMag", idMag)
                        spAddCaisse.ChangeParamValue("date", dateMontantCaisse)
                        spAddCaisse.Exec()
                        idCaisse = spAddCaisse.IntParamValue("id")
                    Catch ex As Exception
                        DoAddWarning("La caisse existe déjà pour ce magasin à cette date" & currentFileName, warningLevelEnum.Basic)
                        If importMgr.stopOnFatalError Then Exit While
                        If importMgr.stopNow Then Exit While
                        Continue While
                    End Try

                    spAddTicket.ChangeParamValue("idCaisse", idCaisse)
                    ' numTicket is the position of the ticket in the file and is used only in
                    ' warning messages.
                    Dim numTicket As Integer = 0
                    Try
                        Do
                            FileGet(currentFileNum, boxedVente, -1)
                            vente = boxedVente
                            DoStepProgress(-1)
                            numTicket += 1
                            nomVen = vente.vendeur.Substring(0, vente.sVendeur)
                            NormalizeString(nomVen)
                            ' The seller name is normalized and then looked up or created for this
                            ' shop, so the same seller maps to one id within a shop.
                            idVendeur = commonFunc.GetOrAddVendeur(nomVen, idMag)
                            spAddTicket.ChangeParamValue("idVendeur", idVendeur)
                            spAddTicket.ChangeParamValue("montant", commonFunc.RealToDouble(vente.montant))
                            ' The ticket option is a bit field. 4 means deposit, 2 cancelled, 1
                            ' tax-exempt, and 8 manual discount, which is added after the lines.
                            ' For example, -11435 gives 2+1=3.
                            [option] = 0
                            If vente.tdet = 0 Then
                                vente.tdet = 1
                                [option] += 4
                                isAcompte = True
                            Else
                                isAcompte = False
                            End If
                            If vente.heure < 0 Then
                                [option] += 2
                                vente.heure = -vente.heure
                            End If
                            If vente.heure > 10000 Then
                                [option] += 1
                                vente.heure -= 10000
                            End If
                            spAddTicket.ChangeParamValue("optionTicket", [option])
                            ' Once the flags are removed, the time is stored as HHMM. For example,
                            ' 1435 adds 14 hours (1435 \ 100) and 35 minutes (1435 Mod 100) to the
                            ' register date.
                            dateMontantTicket = datePart.AddHours(vente.heure \ 100)
                            dateMontantTicket = dateMontantTicket.AddMinutes(vente.heure Mod 100)
                            spAddTicket.ChangeParamValue("heure", dateMontantTicket)
                            spAddTicket.Exec()
                            idTicket = spAddTicket.IntParamValue("id")

                            ' addedRecords counts tickets only. Lines and payments are not
                            ' counted.
                            addedRecords += 1
                            spAddTicketLigne.ChangeParamValue("idTicket", idTicket)
                            ' This flag is reset for each ticket. Any line with a negative price
                            ' sets it.
                            isRemiseManuelle = False
                            For i As Int32 = 0 To vente.tdet - 1 ' les détails
                                detail = vente.detail.Substring(i * sizeDet, sizeDet)
                                ' The first four bytes of a detail, held in numArticle, are the
                                ' article number and are passed as idArticle.
                                numArticle = CVI(detail.Substring(0, 4))
                                ' For a deposit with article 0, every line parameter is set
                                ' explicitly. This clears values left over from the previous
                                ' ticket's line.
                                If numArticle = 0 AndAlso isAcompte Then
                                    spAddTicketLigne.ChangeParamValue("idTypeRemise", DBNull.Value)
                                    spAddTicketLigne.ChangeParamValue("TVA", 0)
                                    spAddTicketLigne.ChangeParamValue("idAncienArticle", DBNull.Value)
                                    spAddTicketLigne.ChangeParamValue("idArticle", 0)
                                    spAddTicketLigne.ChangeParamValue("pVente", commonFunc.RealToDouble(vente.montant))
                                    spAddTicketLigne.ChangeParamValue("remise", 0)
                                    spAddTicketLigne.ChangeParamValue("pAchat", 0)
                                Else
                                    ' A discount of zero stores no discount type. Otherwise the
                                    ' type id is read from bytes 16 and 17 of the line.
                                    remiseManuelle = commonFunc.RealToDouble(detail.Substring(10, 6))
                                    If remiseManuelle = 0 Then
                                        spAddTicketLigne.ChangeParamValue("idTypeRemise", DBNull.Value)
                                    Else
                                        idTypeRemise = CVS(detail.Substring(16, 2))
                                        ' Discount types missing from the table are created on the
                                        ' fly. If the plain label is already used by another id,
                                        ' "_" is added to keep labels distinct. For example, with
                                        ' id 7 missing and "7" already taken, the label is "7_".
                                        If Not remises.ContainsKey(idTypeRemise) Then
                                            If Not remises.ContainsValue(idTypeRemise.ToString) Then
                                                SqlUtils.ExecSimpleProc("AddTypeRemise", "id", idTypeRemise, "label", idTypeRemise.ToString)
                                                remises(idTypeRemise) = idTypeRemise.ToString
                                            Else
                                                SqlUtils.ExecSimpleProc("AddTypeRemise", "id", idTypeRemise, "label", idTypeRemise.ToString & "_")
                                                remises(idTypeRemise) = idTypeRemise.ToString & "_"
                                            End If
                                        End If
                                        spAddTicketLigne.ChangeParamValue("idTypeRemise", idTypeRemise)
                                    End If

                                    TVA = commonFunc.RealToDouble(detail.Substring(18, 6))
                                    ' A VAT value below 0 or above 100 is stored as 19.6 instead.
                                    If TVA < 0 Or TVA > 100 Then
                                        spAddTicketLigne.ChangeParamValue("TVA", 19.6D)
                                    Else
                                        spAddTicketLigne.ChangeParamValue("TVA", TVA)
                                    End If
                                    spAddTicketLigne.ChangeParamValue("idAncienArticle", DBNull.Value)
                                    spAddTicketLigne.ChangeParamValue("idArticle", numArticle)
                                    spAddTicketLigne.ChangeParamValue("pVente", commonFunc.RealToDouble(detail.Substring(4, 6)))
                                    spAddTicketLigne.ChangeParamValue("remise", remiseManuelle)
                                    spAddTicketLigne.ChangeParamValue("pAchat", commonFunc.RealToDouble(detail.Substring(24, 6)))
                                    ' A negative price marks the ticket as having a manual
                                    ' discount, which sets option bit 8 after the loop.
                                    If commonFunc.RealToDouble(detail.Substring(4, 6)) < 0 Then
                                        isRemiseManuelle = True
                                    End If

                                End If
                                ' If a line is rejected, it is stored again with article 0 and the
                                ' file's article number in idAncienArticle. A second failure goes
                                ' to the outer handler and ends this file.
                                Try
                                    spAddTicketLigne.Exec()
                                Catch ex As Exception
                                    DoAddWarning("Article inexistant: " & CVI(detail.Substring(0, 4)) & ". Ticket " & numTicket & ". Ligne " & i + 1, warningLevelEnum.Normal)
                                    spAddTicketLigne.ChangeParamValue("idAncienArticle", CVI(detail.Substring(0, 4)))
                                    spAddTicketLigne.ChangeParamValue("idArticle", 0)
                                    spAddTicketLigne.Exec()
                                End Try
                            Next
                            ' Bit 8 can only be known once all lines are written, so the option is
                            ' updated on the ticket that already exists rather than set when it is
                            ' created.
                            If isRemiseManuelle Then
                                [option] += 8
                                spChangeTicketOption.ChangeParamValue("idTicket", idTicket)
                                spChangeTicketOption.ChangeParamValue("option", [option])
                                spChangeTicketOption.Exec()
                            End If
                            spAddTicketReglement.ChangeParamValue("idTicket", idTicket)

                            ' Payments use the same slice layout as in Display. Every handled kind
                            ' sets libelle, type, date and currency amount, so no value carries
                            ' over from the previous payment.
                            For i As Int32 = 0 To vente.treg - 1 ' les reglements
                                regl = vente.reglement.Substring(i * sizeReg, sizeReg)

                                lReg = Asc(regl.Substring(11, 1))
                                lLibelle = Asc(regl.Substring(0, 1))
                                ' The amount is set before the kind is tested. Skipped kinds leave
                                ' it set, but no Exec runs for them.
                                montantReg = commonFunc.RealToDouble(regl.Substring(12, 6))
                                spAddTicketReglement.ChangeParamValue("montant", montantReg)

                                Select Case lReg
                                    Case 1 'Espece
                                        spAddTicketReglement.ChangeParamValue("libelle", regl.Substring(1, lLibelle))
                                        ' A cash payment whose currency amount at byte 18 differs
                                        ' from the amount at byte 12 is stored as foreign currency
                                        ' together with that amount.
                                        If commonFunc.RealToDouble(regl.Substring(18, 6)) <> montantReg Then
                                            spAddTicketReglement.ChangeParamValue("montantDevise", commonFunc.RealToDouble(regl.Substring(18, 6)))
                                            spAddTicketReglement.ChangeParamValue("idTypeReglement", TypeRegl.Devise)
                                        Else
                                            spAddTicketReglement.ChangeParamValue("montantDevise", 0)
                                            spAddTicketReglement.ChangeParamValue("idTypeReglement", TypeRegl.Espece)
                                        End If
                                        spAddTicketReglement.ChangeParamValue("date", DBNull.Value)
                                    Case 2 'Chèque
                                        spAddTicketReglement.ChangeParamValue("libelle", "CHEQUE")
                                        spAddTicketReglement.ChangeParamValue("idTypeReglement", TypeRegl.Cheque)
                                        ' For a cheque, the label text is used as the date, and an
                                        ' empty label stores a null date.
                                        If (lLibelle = 0) Then
                                            spAddTicketReglement.ChangeParamValue("date", DBNull.Value)
                                        Else
                                            spAddTicketReglement.ChangeParamValue("date", regl.Substring(1, lLibelle))
                                        End If
                                        spAddTicketReglement.ChangeParamValue("montantDevise", 0)
                                    Case 3 'Carte
                                        spAddTicketReglement.ChangeParamValue("libelle", regl.Substring(1, lLibelle))
                                        spAddTicketReglement.ChangeParamValue("idTypeReglement", TypeRegl.Carte)
                                        spAddTicketReglement.ChangeParamValue("date", DBNull.Value)
                                        spAddTicketReglement.ChangeParamValue("montantDevise", 0)
                                    Case 4 'Acompte
                                        spAddTicketReglement.ChangeParamValue("date", DBNull.Value)
                                        spAddTicketReglement.ChangeParamValue("montantDevise", 0)
                                        spAddTicketReglement.ChangeParamValue("libelle", "")
                                        ' A label of "acompte", in any letter case, marks a
                                        ' deposit. Any other label is treated as a credit note.
                                        If regl.Substring(1, lLibelle).ToLower = "acompte" Then
                                            spAddTicketReglement.ChangeParamValue("idTypeReglement", TypeRegl.Acompte)
                                        Else
                                            spAddTicketReglement.ChangeParamValue("idTypeReglement", TypeRegl.Avoir)
                                        End If
                                    Case 5 ' bon d'achat
                                        ' non importé
                                        Continue For
                                    ' Kind 5 and any unknown kind are skipped without a database
                                    ' call.
                                    Case Else
                                        Continue For

                                End Select
                                spAddTicketReglement.Exec()
                            Next
                            ' The record number counts processed tickets within the current file.
                            currentRecordNumber += 1

                            If importMgr.stopNow Then Exit Do
                            Thread.Sleep(0)
                        Loop

                    Catch ex As IOException
                    Catch ex As Exception
                        ' An IOException silently ends the current file. Any other failure is
                        ' reported, and the run stops only if stopOnFatalError is set.
                        DoRaiseException(ex)
                        If importMgr.stopOnFatalError Then Exit While
                    End Try

                    If importMgr.stopNow Then Exit While
                End While
            Catch ex As Exception
                DoRaiseException(ex)
            End Try
            ' Runs whether the loop ended normally or not, so the last file is closed and the
            ' totals are reported.
            CaisseTerminateMultipleFile()
        End If
    End Sub

#Region "import"

    ''' <summary>
    ''' For each file with a known shop, deletes every register of that shop whose date is between
    ''' the file's start and end dates. This clears the range before it is imported again.
    ''' </summary>
    Private Sub DeleteCaisses()
        Dim selectedFile As String
        Dim idMag As Int32
        Dim i As Int32

        Dim spDelCaisse As New cProcExec("DeleteCaisse")
        spDelCaisse.AddParam("idCaisse", 0)

        DoAddWarning("Etape 1: Effacement des caisses sur les périodes concernées", warningLevelEnum.Verbose)
        ' The register list is loaded once. The deletes go through the stored procedure and not
        ' through this data, so the view's count stays fixed while it is looped over.
        DSImportCaisse.Fill()
        For Each selectedFile In fileTable
            idMag = commonFunc.MagIdFromFileName(selectedFile, 6)
            If idMag >= 0 Then
                Try
                    ' The filter is first built with GetFileStartDate and GetFileEndDate passed
                    ' False. If that throws, it is built again with True.
                    dvCaisse.RowFilter = "idMag=" & idMag & " AND date >= Convert('" & GetFileStartDate(selectedFile, False) & "', 'System.DateTime') AND date <= Convert('" & GetFileEndDate(selectedFile, False) & "', 'System.DateTime')"
                Catch ex As Exception
                    dvCaisse.RowFilter = "idMag=" & idMag & " AND date >= Convert('" & GetFileStartDate(selectedFile, True) & "', 'System.DateTime') AND date <= Convert('" & GetFileEndDate(selectedFile, True) & "', 'System.DateTime')"
                End Try
                For i = 0 To dvCaisse.Count - 1
                    spDelCaisse.ChangeParamValue("idCaisse", dvCaisse(i).Item("id"))
                    spDelCaisse.Exec()
                Next
            End If
        Next
        spDelCaisse.Dispose()
        spDelCaisse = Nothing
    End Sub

    ''' <summary>
    ''' Moves to the next file in fileTable. Returns False after the last file, or when a file
    ''' cannot be opened, and that ends the caller's loop over files.
    ''' </summary>
    Protected Function CaisseOpenNextFile() As Boolean
        Dim lFileLen As Long

        ' The previous file's counters are added to the totals and reset here, so each file's
        ' counts start at zero.
        If currentFileNum <> -1 Then
            FileClose(currentFileNum)
            totalAddedRecords += addedRecords
            totalChangedRecords += changedRecords
            totalDeletedRecords += deletedRecords
            addedRecords = 0
            changedRecords = 0
            deletedRecords = 0
        End If
        currentFileIndex += 1
        ' currentFileNum is set to -1 at the end so that CaisseTerminateMultipleFile does not
        ' close a file that is already closed.
        If fileTable.Count = currentFileIndex Then
            currentFileNum = -1
            Return False
        End If

        currentFileName = CStr(fileTable(currentFileIndex))
        lFileLen = MyOpenFile(currentFileName, recordLength, currentFileNum)
        ' A negative length means the open failed. The caller then stops processing the remaining
        ' files.
        If lFileLen < 0 Then
            Return False
        End If
        ' The progress total is the number of records. For example, a 5000-byte file with 500-byte
        ' records gives 10 steps, or 9 when the first record is skipped.
        If skipFirstRecord Then lFileLen -= recordLength
        DoInitFileProgress(lFileLen / recordLength)
        DoSelectFile(CStr(fileTable(currentFileIndex)))
        DoAddWarning(currentFileName, warningLevelEnum.debug)
        Return True
    End Function

    ''' <summary>
    ''' Closes the file still open after an early exit from the loop, then reports either the
    ''' interruption or the totals. Changed and deleted counts are only reported for a partial
    ''' import.
    ''' </summary>
    Protected Sub CaisseTerminateMultipleFile()
        If currentFileNum <> -1 Then
            FileClose(currentFileNum)
        End If
        If importMgr.stopNow Then
            DoAddWarning("Interruption de l'utilisateur !", warningLevelEnum.Normal)
        Else
            DoAddWarning("Nombre d'enregistrements créés: " & totalAddedRecords, warningLevelEnum.debug)
            If importMgr.isPartial Then
                DoAddWarning("Nombre d'enregistrements modifiés: " & totalChangedRecords, warningLevelEnum.debug)
                DoAddWarning("Nombre d'enregistrements effacés: " & totalDeletedRecords, warningLevelEnum.debug)
            End If
        End If
        ' EndProcessing is called on both paths, after an interruption as well as after a normal
        ' end.
        EndProcessing()
    End Sub

#End Region

End Class
