Imports Syvoza.slConnect.defs

''' <summary>
''' Entry of a document by barcode scan (code + Enter), or from a code file (CodeFileName: one
''' "code;quantité" line per article). Validation writes the note as pending (tempo) and opens it
''' (DisplayBon); OK there validates it, otherwise it is deleted. Orders are saved at once.
''' </summary>
Public Class frmSaisieCB

    ''' <summary>
    ''' Set by ShowDialog. It drives the title, the partner list, whether SaveBon numbers and logs
    ''' the document as an order, which detail screen DisplayBon opens, and whether btOK_Click
    ''' deletes the saved document.
    ''' </summary>
    Protected typeDeBon As TypeBon
    ''' <summary>
    ''' Written by SaveBon. DisplayBon, PrintBon and the deletion in btOK_Click all read it, so
    ''' SaveBon must run before them.
    ''' </summary>
    Protected IdBon As Integer
    ''' <summary>
    ''' Holds one entry per distinct code, in the same order as the rows of fgScan. Entry i sits on
    ''' grid row i + 1 because row 0 is the header, and AddCode relies on this to update a quantity
    ''' cell.
    ''' </summary>
    Protected lignes As New List(Of cBonEntry.Ligne)
    Public Property CodeFileName As String = ""
    Public Property IdDest As Integer = -1
    Public Property IdMag As Integer = -1
    ''' <summary>
    ''' When it stays NonDefini, SaveBon keeps the prices found by FindArticle.
    ''' SansChangerPAMDestinataire also makes DisplayBon open the internal note with UpdatePADest
    ''' off.
    ''' </summary>
    Public Property InitialTypeRetro As TypeRetro = TypeRetro.NonDefini
    Public Property MargeRetro As Double

    Public Sub New()
        InitializeComponent()
        tbQte.Value = 1D
    End Sub

    ''' <summary>
    ''' The lists get their DataSource before IdMag and IdDest are applied, because SelectedValue
    ''' can only match an item already in the list. The grid is reset before LoadCodeFile, whose
    ''' AddCode appends rows under the header and reads cbMag.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal typeBon As TypeBon) As DialogResult
        typeDeBon = typeBon
        Me.Text = frmCommande.TitreBon(typeBon) & " (lecture code-barre)"
        dtpDate.Value = Today : dtpDateLivr.Value = Today : tbRemise.Value = 0D
        Using dc As New dcBonsDataContext(gDBConfigMgr.cxString)
            cbMag.DisplayMember = "raison_sociale" : cbMag.ValueMember = "id"
            cbMag.DataSource = (From f In dc.FournMags Where f.type = DestType.Mag Order By f.raison_sociale Select f).ToList()
            Dim td = frmCommande.TypeDest(typeBon)
            cbFourn.DisplayMember = "raison_sociale" : cbFourn.ValueMember = "id"
            cbFourn.DataSource = (From f In dc.FournMags Where f.type = td Order By f.raison_sociale Select f).ToList()
            ' A type whose TypeDest is -1 has no partner: the list is disabled and SaveBon saves 0
            ' as the partner id.
            cbFourn.Enabled = td <> -1
        End Using
        ' Only positive ids are applied, so the default -1 leaves the lists as bound.
        If IdMag > 0 Then cbMag.SelectedValue = IdMag
        If IdDest > 0 Then cbFourn.SelectedValue = IdDest
        ' A single row is kept, the header, so the first article lands on row 1.
        fgScan.Cols.Count = 3 : fgScan.Rows.Count = 1
        fgScan(0, 0) = "Code" : fgScan(0, 1) = "Désignation" : fgScan(0, 2) = "Quantité"
        If CodeFileName.Length <> 0 Then LoadCodeFile(CodeFileName)
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Reads "code;quantité" lines; returns the number of unknown codes.</summary>
    Public Function LoadCodeFile(ByVal fileName As String) As Integer
        Dim missing As Integer
        ' Each line is split on ';' and lines with an empty code are skipped. "123;2.5" adds 2.5,
        ' parsed in the invariant culture, and "123" alone adds 1. With "123;x", TryParse fails
        ' and sets qte to 0.
        For Each line In IO.File.ReadAllLines(fileName)
            Dim parts = line.Split(";"c)
            If parts(0).Trim.Length = 0 Then Continue For
            Dim qte As Decimal = 1D
            If parts.Length > 1 Then Decimal.TryParse(parts(1).Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, qte)
            ' Each unknown occurrence is counted, so a bad code read twice counts 2.
            If Not AddCode(parts(0).Trim, qte) Then missing += 1
        Next
        If missing <> 0 Then lblInfo.Text = String.Format("{0} code(s) inconnu(s) dans le fichier", missing)
        Return missing
    End Function

    ''' <summary>Adds a scanned code; the same article again adds to its quantity.</summary>
    Public Function AddCode(ByVal code As String, ByVal qte As Decimal) As Boolean
        ' Duplicates are matched on the exact code string before any lookup. Scanning "A" with
        ' quantity 2 and then "A" with quantity 3 gives one row with 5.
        Dim existing = lignes.FirstOrDefault(Function(l) l.code = code)
        If existing IsNot Nothing Then
            existing.quantite += qte
            fgScan(lignes.IndexOf(existing) + 1, 2) = existing.quantite
            Return True
        End If
        ' The article is looked up for the store selected on screen, falling back to IdMag when
        ' none is selected.
        Dim idM = If(cbMag.SelectedValue IsNot Nothing, CInt(cbMag.SelectedValue), IdMag)
        Dim art = cBonEntry.FindArticle(code, idM)
        If art Is Nothing Then
            lblInfo.Text = "Article inconnu: " & code
            Return False
        End If
        art.quantite = qte
        lignes.Add(art)
        ' The row is appended right after lignes.Add, which keeps grid row = list index + 1.
        Dim r = fgScan.Rows.Add()
        r(0) = code : r(1) = art.designation : r(2) = qte
        lblInfo.Text = ""
        Return True
    End Function

    Private Sub tbCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key press keeps the Enter from being passed on to the text box.
            e.SuppressKeyPress = True
            ' An empty quantity field counts as 1. Both fields are reset afterwards, so each scan
            ' starts again at quantity 1.
            If tbCode.Text.Trim.Length <> 0 Then AddCode(tbCode.Text.Trim, CDec(If(IsDBNull(tbQte.Value), 1D, tbQte.Value)))
            tbCode.Text = "" : tbQte.Value = 1D
        End If
    End Sub

    Private Sub btLoadFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLoadFile.Click
        Using dlg As New OpenFileDialog
            If dlg.ShowDialog() = DialogResult.OK Then LoadCodeFile(dlg.FileName)
        End Using
    End Sub

    ''' <summary>Writes the pending document; its id goes to IdBon.</summary>
    Public Function SaveBon() As Boolean
        ' Nothing is written when no article was read.
        If lignes.Count = 0 Then
            SyvozaMessage.Show("Aucun article n'a été lu.", Me.Text)
            Return False
        End If
        Dim idMag = CInt(cbMag.SelectedValue)
        ' The partner id is 0 when the list is disabled or nothing is selected.
        Dim idFourn = If(cbFourn.Enabled AndAlso cbFourn.SelectedValue IsNot Nothing, CInt(cbFourn.SelectedValue), 0)
        ' The discount is a percentage. With lines of 2 × 5 and 1 × 20 and a discount of 10, the
        ' logged amount is 30 × 0.9 = 27.
        Dim remise = CDec(If(IsDBNull(tbRemise.Value), 0D, tbRemise.Value))
        ' The pricing picked on the replenishment screens (frmReassortRetro), priced for the receiving store.
        If InitialTypeRetro <> TypeRetro.NonDefini Then cBonEntry.PrixRetro(lignes, InitialTypeRetro, MargeRetro, idFourn)
        ' An order is numbered and logged here, as the order entry does; a note when it is validated.
        Dim numero As String = If(cBonEntry.IsCommande(typeDeBon), frmCommande.NumBon(typeDeBon, idMag), "")
        ' The last argument is True for notes and False for orders.
        IdBon = cBonEntry.Save(typeDeBon, idMag, idFourn, numero, CDate(dtpDate.Value), remise, tbMotif.Text, lignes, Not cBonEntry.IsCommande(typeDeBon))
        If cBonEntry.IsCommande(typeDeBon) Then
            Syvoza.slCommun.Utils.LogOperation(idMag, String.Format("Création {0} N°{1}", frmCommande.TitreBon(typeDeBon), numero), CDbl(lignes.Sum(Function(l) l.quantite * l.prixAchat) * (1 - remise / 100)),
                                               lignes.Sum(Function(l) l.quantite), TypeOperation.BC, IdBon, False, False)
        End If
        Return True
    End Function

    ''' <summary>Opens the pending note for validation; True when validated.</summary>
    Protected Overridable Function DisplayBon() As Boolean
        ' Orders open the order screens, retro notes the internal note screen, and every other
        ' type the delivery note screen.
        Dim frm As frmDetailBon
        If cBonEntry.IsCommande(typeDeBon) Then
            frm = If(typeDeBon = TypeBon.CommandeRetro, New frmDetailBCInterne, New frmDetailBC)
        ElseIf typeDeBon = TypeBon.Retro Then
            frm = New frmDetailBLInterne With {.UpdatePADest = InitialTypeRetro <> TypeRetro.SansChangerPAMDestinataire}
        Else
            frm = New frmDetailBL
        End If
        Using frm
            ' The screen is put in barcode-entry mode before it is shown.
            frm.SetSaisieCBMode()
            Return frm.ShowDialog(IdBon, Syvoza.slBaseGrid.defs.AutoPrintMode.Disabled) = DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' Opens the document on the delivery-note detail screen in printer mode, whatever typeDeBon
    ''' is.
    ''' </summary>
    Protected Overridable Sub PrintBon()
        Using frm As New frmDetailBL
            frm.ShowDialog(IdBon, Syvoza.slBaseGrid.defs.AutoPrintMode.Printer)
        End Using
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Try
            If Not SaveBon() Then Exit Sub
            ' An order closes the dialog at once. A note closes it only when its detail screen
            ' returns OK.
            If cBonEntry.IsCommande(typeDeBon) OrElse DisplayBon() Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                ' Otherwise the pending document is removed without touching stock. The dialog
                ' stays open with its lines, so a new OK saves a new document and a new IdBon.
                Using cpe As New cProcExec("DeleteBL")
                    cpe.AddParam("idBon", IdBon)
                    cpe.AddParam("deleteStock", False)
                    cpe.Exec()
                End Using
            End If
        Catch ex As Exception
            ' A failure in saving, display or deletion is shown, and the dialog stays open.
            SyvozaMessage.Show(ex.Message, Me.Text)
        End Try
    End Sub

End Class
