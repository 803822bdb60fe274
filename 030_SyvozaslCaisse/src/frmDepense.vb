Imports System.IO
Imports System.Globalization

''' <summary>
''' A cash withdrawal (expense) of the register: amount and reason, saved by the procedure
''' AddDepense; offline in Data\DepyyMMdd.dat, replayed by SaveLocaDataToDB.
''' </summary>
Public Class frmDepense
    Inherits Form

    ''' <summary>
    ''' Shop id passed to SaveDepense; it is set by ShowDialog(idMag) just before the form shows,
    ''' and stays 0 when the base ShowDialog is used.
    ''' </summary>
    Private idMag As Integer
    Private lblMontant As New Label With {.Text = "Montant :", .Location = New Point(12, 18), .Size = New Size(80, 20)}
    Private WithEvents tbMontant As New TextBox With {.Name = "tbMontant", .Location = New Point(95, 15), .Size = New Size(100, 22), .TabIndex = 0}
    Private lblLibelle As New Label With {.Text = "Motif :", .Location = New Point(12, 50), .Size = New Size(80, 20)}
    ''' <summary>
    ''' MaxLength caps what the user can type as the reason at 100 characters.
    ''' </summary>
    Private WithEvents tbLibelle As New TextBox With {.Name = "tbLibelle", .Location = New Point(95, 47), .Size = New Size(260, 22), .TabIndex = 1, .MaxLength = 100}
    Private WithEvents btValider As New Button With {.Name = "btValider", .Text = "Valider", .Location = New Point(170, 85), .Size = New Size(90, 28), .TabIndex = 2}
    ''' <summary>
    ''' Its DialogResult closes the modal dialog with Cancel without any click handler.
    ''' </summary>
    Private WithEvents btAnnuler As New Button With {.Name = "btAnnuler", .Text = "Annuler", .Location = New Point(265, 85), .Size = New Size(90, 28), .TabIndex = 3, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Sortie de caisse"
        ClientSize = New Size(370, 125)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {lblMontant, tbMontant, lblLibelle, tbLibelle, btValider, btAnnuler})
        ' Escape triggers Annuler, and Enter triggers btValider_Click, even while the focus is in
        ' a text box.
        CancelButton = btAnnuler
        AcceptButton = btValider
    End Sub

    ''' <summary>
    ''' Stores the shop before showing the modal dialog, so btValider_Click saves against it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idMag As Integer) As DialogResult
        Me.idMag = idMag
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Builds the AddDepense call. SaveDepense and the replay both use this builder, so a line
    ''' written offline has the parameter names and order that the replay template expects.
    ''' </summary>
    Private Shared Function ProcDepense(ByVal idMag As Integer, ByVal montant As Decimal, ByVal libelle As String, ByVal dateDep As Date) As slConnect.cProcExec
        Dim pe As New slConnect.cProcExec("AddDepense")
        pe.AddParam("idMag", idMag)
        pe.AddParam("montant", montant)
        pe.AddParam("libelle", libelle)
        pe.AddParam("dateDepense", dateDep)
        Return pe
    End Function

    ''' <summary>Records the withdrawal (database, or the offline file when disconnected).</summary>
    Public Shared Sub SaveDepense(ByVal idMag As Integer, ByVal montant As Decimal, ByVal libelle As String)
        ' The call is built in both cases: online it runs, offline its values are written as one
        ' line.
        Using pe As slConnect.cProcExec = ProcDepense(idMag, montant, libelle, Now)
            If slConnect.defs.gTxMgr.isConnected Then
                pe.Exec()
            Else
                Directory.CreateDirectory(LocalDataPath)
                ' Opened in append mode, so each day has one file and every offline withdrawal
                ' adds a line to it.
                Using sw As New StreamWriter(Path.Combine(LocalDataPath, "Dep" & Now.ToString("yyMMdd", CultureInfo.InvariantCulture) & ".dat"), True, System.Text.Encoding.UTF8)
                    pe.WriteProcValues(sw)
                End Using
            End If
        End Using
    End Sub

    ''' <summary>Writes the withdrawals of an offline file into the database, then deletes it.</summary>
    Public Shared Function SaveLocaDataToDB(ByVal file As String) As Boolean
        Try
            ' The whole file is read at once, and blank lines are skipped.
            For Each line As String In IO.File.ReadAllLines(file, System.Text.Encoding.UTF8)
                If line.Length = 0 Then Continue For
                ' The placeholder values only give the call its parameter layout; ReadProcValues
                ' replaces them with the saved ones.
                Using pe As slConnect.cProcExec = ProcDepense(0, 0D, "", Now)
                    pe.ReadProcValues(line)
                    pe.Exec()
                End Using
            Next
            ' Reached only when every line has run, so on an exception the file stays on disk and
            ' False is returned.
            IO.File.Delete(file)
            Return True
        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, "Synchronisation des dépenses", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub btValider_Click(sender As Object, e As EventArgs) Handles btValider.Click
        Dim montant As Decimal
        ' Accepts a dot as the decimal mark in any culture, for example "12.50" becomes "12,50" in
        ' a comma culture. Text that does not parse, zero and negative amounts are refused.
        If Not Decimal.TryParse(tbMontant.Text.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), montant) OrElse montant <= 0 Then
            SyvozaMessage.Show("Montant invalide", Text)
            tbMontant.Select()
            Exit Sub
        End If
        If tbLibelle.Text.Trim.Length = 0 Then
            SyvozaMessage.Show("Indiquez le motif de la sortie", Text)
            tbLibelle.Select()
            Exit Sub
        End If
        ' The withdrawal is saved before the dialog closes with OK, so Cancel never saves
        ' anything.
        SaveDepense(idMag, montant, tbLibelle.Text.Trim)
        DialogResult = DialogResult.OK
    End Sub

End Class

''' <summary>The cash withdrawals of a period.</summary>
Public Class frmSortieCaisse
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Sorties de caisse", True)
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' Adding one day to DateFin and using a strict "<" keeps every time of day on the last day
        ' of the period. The LEFT JOIN keeps withdrawals whose shop row is missing, with Magasin
        ' left empty.
        Return Query("SELECT d.dateDepense AS [Date], f.raison_sociale AS Magasin, d.montant AS Montant, d.libelle AS Motif FROM dbo.Depense d LEFT JOIN dbo.FournMag f ON f.id = d.idMag WHERE d.dateDepense >= @debut AND d.dateDepense < @fin ORDER BY d.dateDepense DESC",
                     "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

End Class
