' Holds the address, legal and tax details of one FournMag row and writes them into C1 RenderTable
' cells for printed documents. The id constructor loads every field with one query on the shared
' connection inside the current transaction. The Fill methods then write one line per non-empty
' value, so a missing value lets the next line move up. The client delivery variant fetches its
' address through the GetClientInfo procedure instead of these fields. It lays the address out
' next to a document-number block and swaps the rows of the two blocks according to whether a logo
' image is shown.
Imports Syvoza.slBase
Imports C1.C1Report
Imports C1.C1Preview
Imports Syvoza.slConnect
Imports System.Math

Public Class cFournMagInfo
    Public id As Integer
    Public type As DestType
    Public nom As String
    Public adress As String
    Public adress2 As String
    Public codeP As String
    Public ville As String
    Public pays As String
    Public tel As String
    Public fax As String
    Public societe, initiales As String
    Public remise As Double
    Public siret As String
    Public codeTVA As String
    Public codeAPE As String
    Public capital As String
    Public eMail As String
    Public mentionFacture As String
    Public typeTVA As TypeTVA
    Public eMailFacturation As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the FournMag row of this id (supplier, shop or client) and its invoice mention. An
    ''' unknown id leaves the fields empty.
    ''' </summary>
    Public Sub New(ByVal id As Integer)
        Me.id = id
        Using cmd As New SqlClient.SqlCommand("SELECT f.type, f.raison_sociale, f.societe, f.initiales, f.adresse, f.adresse2, f.code_postal, f.ville, f.pays, " &
                                              "f.telephone1, f.telecopie, f.email, f.emailFacturation, f.remise, f.siret, f.codeTVA, f.codeAPE, f.capital, f.typeTVA, m.mention " &
                                              "FROM FournMag f LEFT OUTER JOIN MentionFacture m ON m.id = f.idMentionFacture WHERE f.id = @id", gTxMgr.cx)
            ' SqlClient requires a command on a connection with an open transaction to be enlisted
            ' in it, otherwise ExecuteReader throws.
            cmd.Transaction = gTxMgr.CurrentTransaction
            cmd.Parameters.AddWithValue("@id", id)
            Using rd As SqlClient.SqlDataReader = cmd.ExecuteReader()
                ' When no row matches, the string fields stay Nothing rather than empty.
                If Not rd.Read() Then Return
                ' txt maps a NULL column to an empty string, so every text field is non-Nothing
                ' after a successful read.
                Dim txt = Function(i As Integer) If(rd.IsDBNull(i), "", CStr(rd(i)))
                ' type, remise and typeTVA are converted with no NULL check, so a NULL in any of
                ' those columns makes the conversion throw.
                type = CType(CInt(rd(0)), DestType)
                nom = txt(1) : societe = txt(2) : initiales = txt(3)
                adress = txt(4) : adress2 = txt(5) : codeP = txt(6) : ville = txt(7) : pays = txt(8)
                tel = txt(9) : fax = txt(10) : eMail = txt(11) : eMailFacturation = txt(12)
                remise = CDbl(rd(13))
                siret = txt(14) : codeTVA = txt(15) : codeAPE = txt(16) : capital = txt(17)
                typeTVA = CType(CInt(rd(18)), TypeTVA)
                mentionFacture = txt(19)
            End Using
        End Using
    End Sub

    Public Shared Sub FillSimpleAdressTable(ByVal adressTable As RenderTable, ByVal nom As String, ByVal adress As String)
        ' Starts on the table's last existing row in column 2, and the counter advances only for
        ' non-empty values, so a missing name lets the address take its row.
        Dim l As Integer = adressTable.Rows.Count - 1

        If Not String.IsNullOrEmpty(nom) Then
            adressTable.Cells(l, 2).Text = nom
            l += 1
        End If
        If Not String.IsNullOrEmpty(adress) Then
            adressTable.Cells(l, 2).Text = adress
            l += 1
        End If
    End Sub

    Public Enum FillAddressTablePosition
        Expediteur
        Destinataire
        ' Names used by the callers: the sender block is the first one, on the left.
        Left = Expediteur
        First = Expediteur
        TopLeft = Expediteur
        Last = Destinataire
        TopRight = Destinataire
    End Enum
    Public Sub FillAdressTable(ByVal adressTable As RenderTable, ByVal position As FillAddressTablePosition)
        ' On preformatted paper nothing is written in the sender position when this entity is a
        ' client.
        If MyPoste.UsePreformatedPaper AndAlso position = FillAddressTablePosition.Expediteur AndAlso Me.type = DestType.Client Then Return
        Dim l, c As Integer

        ' The sender block goes in the first column, starting at the last existing row; the
        ' recipient block goes in the last column, from row 0 when a logo is placed and from row 6
        ' otherwise.
        If position = FillAddressTablePosition.Expediteur Then
            c = 0
            l = adressTable.Rows.Count - 1
        Else
            c = adressTable.Cols.Count - 1
            If gGlobalOptions.LogoPosition <> LogoPos.None Then
                l = 0
            Else
                l = 6
            End If
        End If

        If Not String.IsNullOrEmpty(nom) Then
            adressTable.Cells(l, c).Text = nom
            adressTable.Cells(l, c).Style.FontBold = True
            ' The size grows relative to the cell's current style, so filling the same cell twice
            ' enlarges it again.
            adressTable.Cells(l, c).Style.FontSize += 2
            l += 1
        End If
        If Not String.IsNullOrEmpty(societe) Then
            adressTable.Cells(l, c).Text = societe
            l += 1
        End If
        If Not String.IsNullOrEmpty(adress) Then
            adressTable.Cells(l, c).Text = adress
            l += 1
        End If
        If Not String.IsNullOrEmpty(adress2) Then
            adressTable.Cells(l, c).Text = adress2
            l += 1
        End If
        ' Postcode and town share one line; if only one is set the line keeps the joining space,
        ' e.g. "75001 ".
        If (Not String.IsNullOrEmpty(codeP)) OrElse (Not String.IsNullOrEmpty(ville)) Then
            adressTable.Cells(l, c).Text = String.Format("{0} {1}", codeP, ville)
            l += 1
        End If
        If Not String.IsNullOrEmpty(pays) Then
            adressTable.Cells(l, c).Text = pays
            l += 1
        End If
        ' Phone, fax and mail lines appear only in the sender block.
        If position = FillAddressTablePosition.Expediteur Then
            If Not String.IsNullOrEmpty(tel) Then
                adressTable.Cells(l, c).Text = "Tél: " & tel
                l += 1
            End If
            If Not String.IsNullOrEmpty(fax) Then
                adressTable.Cells(l, c).Text = "Fax: " & fax
                l += 1
            End If
            If Not String.IsNullOrEmpty(eMail) Then
                adressTable.Cells(l, c).Text = "Mail: " & eMail
                l += 1
            End If
        End If
    End Sub
    Public Sub FillClientLivrAdressTable(ByVal adressTable As RenderTable, ByVal numBon As String, _
                                         ByVal dateBon As String, ByVal hasLogoImage As Boolean)
        Using pr As New cProcExec("GetClientInfo")
            pr.AddParam("idClient", id, ParameterDirection.Input)
            pr.AddParam("adr", "", 50, ParameterDirection.Output)
            pr.AddParam("adr2", "", 50, ParameterDirection.Output)
            pr.AddParam("codeP", "", 10, ParameterDirection.Output)
            pr.AddParam("vil", "", 32, ParameterDirection.Output)
            pr.AddParam("pay", "", 20, ParameterDirection.Output)
            pr.AddParam("numCli", "", 15, ParameterDirection.Output)
            pr.Exec()
            ' Both blocks write values in column 2 on separate rows. With a logo the address takes
            ' rows 0 to 5 and the document block starts at 6. Without one, the document block with
            ' a date fills rows 0 to 5 (number, date, client, VAT and two blanks) and the address
            ' starts at 6.
            If hasLogoImage Then
                Me.FillAddressInfo(pr, adressTable, 0)
                Me.FillBonInfo(adressTable, 6, dateBon, numBon, pr.StrParamValue("numCli", False))
            Else
                Me.FillBonInfo(adressTable, 0, dateBon, numBon, pr.StrParamValue("numCli", False))
                Me.FillAddressInfo(pr, adressTable, 6)
            End If
        End Using
    End Sub
    Private Sub FillBonInfo(ByVal adressTable As RenderTable, ByVal r As Integer, ByVal dateBon As String, _
                            ByVal numBon As String, ByVal numCli As String)

        ' Number and date lines are written only when a date is given; otherwise the block opens
        ' with the client number.
        If dateBon.Length <> 0 Then
            adressTable.Cells(r, 1).Text = "N°:"
            adressTable.Cells(r, 2).Text = numBon
            r += 1
            adressTable.Cells(r, 1).Text = "Date:"
            adressTable.Cells(r, 2).Text = dateBon
            r += 1
        End If
        adressTable.Cells(r, 1).Text = "N° client:"
        adressTable.Cells(r, 2).Text = numCli
        r += 1
        adressTable.Cells(r, 1).Text = "N° T.V.A.:"
        adressTable.Cells(r, 2).Text = codeTVA
        r += 1
        ' Two blank rows close the block, so with a date it covers rows r to r + 5.
        adressTable.Cells(r, 1).Text = " "
        r += 1
        adressTable.Cells(r, 1).Text = " "
    End Sub
    Private Sub FillAddressInfo(ByVal pr As cProcExec, ByVal adressTable As RenderTable, ByVal r As Integer)
        If nom.Length <> 0 Then
            adressTable.Cells(r, 2).Text = nom
            adressTable.Cells(r, 2).Style.FontBold = True
            adressTable.Cells(r, 2).Style.FontSize += 2
            r += 1
        End If
        If (Not String.IsNullOrEmpty(societe)) Then
            adressTable.Cells(r, 2).Text = societe
            r += 1
        End If
        ' Address parts come from the procedure's output parameters, not from this object's
        ' fields; only the name and company come from the fields.
        If pr.StrParamValue("adr", False).Length <> 0 Then
            adressTable.Cells(r, 2).Text = pr.StrParamValue("adr", False)
            r += 1
        End If
        If pr.StrParamValue("adr2", False).Length <> 0 Then
            adressTable.Cells(r, 2).Text = pr.StrParamValue("adr2", False)
            r += 1
        End If
        If (pr.StrParamValue("codeP", False) & pr.StrParamValue("vil", False)).Length <> 0 Then
            adressTable.Cells(r, 2).Text = _
                Trim(pr.StrParamValue("codeP", False)) & " " & pr.StrParamValue("vil", False)
            r += 1
        End If
        If pr.StrParamValue("pay", False).Length <> 0 Then
            adressTable.Cells(r, 2).Text = pr.StrParamValue("pay", False)
        End If
    End Sub
    Public Sub AddInfoToFooter(ByVal cp As CGridPrinter)
        ' On preformatted paper the legal footer (capital, SIRET, VAT, APE) is not added.
        If MyPoste.UsePreformatedPaper Then Return
        cp.AddInfoToFooter(Me.capital, Me.siret, Me.codeTVA, Me.codeAPE)
    End Sub
    Public Sub AddClientFactInfo(ByVal adressTable As RenderTable)
        If Not String.IsNullOrEmpty(codeTVA) Then
            ' Row index Rows.Count points just past the last existing row, in the last column, so
            ' each line is placed below the current table content.
            adressTable.Cells(adressTable.Rows.Count, adressTable.Cols.Count - 1).Text = _
                "N° TVA intra: " & codeTVA
        End If

        ' Looks up the client number linked to this FournMag id; the line is added only when a
        ' non-empty number comes back.
        Dim numCli As String = SqlUtils.GetStringFromBase("SELECT numClient FROM client WHERE idFournMag = " & id)
        If Not String.IsNullOrEmpty(numCli) Then
            adressTable.Cells(adressTable.Rows.Count, adressTable.Cols.Count - 1).Text = _
                "N° Client: " & numCli
        End If
    End Sub
End Class
