Imports Syvoza.slBase
Imports Syvoza.slConnect.defs

''' <summary>
''' Choice of the unpaid invoices of a client that a payment settles: each checked invoice gets
''' what it still owes, up to what is left of the payment (ListNewFactRegl: invoice id, amount);
''' the invoices already on the payment (ListFactSkip) are not offered.
''' </summary>
Public Class frmReglRechFact
    Inherits frmBaseDlg

    ''' <summary>
    ''' The caller fills this before ShowDialog; these invoices are left out of the list.
    ''' </summary>
    Public ListFactSkip As New List(Of Integer)
    ''' <summary>
    ''' Filled only on OK and cleared each time OK is pressed. Keys are invoice ids.
    ''' </summary>
    Public ListNewFactRegl As New Dictionary(Of Integer, Double)

    Private lblInfo As New Label With {.Location = New Point(12, 9), .Size = New Size(400, 18), .Name = "lblInfo"}
    Private lstFact As New CheckedListBox With {.Location = New Point(12, 30), .Size = New Size(400, 220), .CheckOnClick = True, .Name = "lstFact",
                                                 .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    Private WithEvents btOK As New Button With {.Name = "btOK", .Text = "OK", .Location = New Point(256, 260), .Size = New Size(75, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Private btCancel As New Button With {.Text = "Annuler", .Location = New Point(337, 260), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    ''' <summary>
    ''' The payment amount to spread, which btOK_Click starts from.
    ''' </summary>
    Private _montant As Double

    ''' <summary>
    ''' ToString returns text, which is what the CheckedListBox shows.
    ''' </summary>
    Private Class FactItem
        Public id As Integer
        Public reste As Double
        Public text As String
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    Public Sub New()
        MyBase.New()
        Me.Text = "Factures à régler"
        Me.ClientSize = New Size(424, 297)
        Me.Controls.AddRange({lblInfo, lstFact, btOK, btCancel})
        Me.CancelButton = btCancel
    End Sub

    Public Overloads Function ShowDialog(ByVal idClient As Integer, ByVal montant As Double) As DialogResult
        _montant = montant
        lblInfo.Text = String.Format("Montant à répartir : {0:c}", montant)
        lstFact.Items.Clear()
        Dim factIds As List(Of Integer)
        Using dc As New dcClientDataContext(gDBConfigMgr.cxString)
            ' The client's invoices are found through the client's delivery and return notes that
            ' carry an invoice, and Distinct removes invoices shared by several notes.
            factIds = (From l In dc.LivraisonRetours Where l.idFourn = idClient AndAlso l.idFact IsNot Nothing Select CInt(l.idFact)).Distinct().ToList()
        End Using
        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            ' Sorted by date, so the oldest invoices come first and take the payment first.
            For Each f In (From fa In dc.FactureAvoirs
                           Where factIds.Contains(fa.id) AndAlso (fa.type = TypeFact.FactureClient OrElse fa.type = TypeFact.AvoirClient) AndAlso fa.etat <> EtatFactureClient.Regle
                           Order By fa.dateFact Select fa).ToList()
                If ListFactSkip.Contains(f.id) Then Continue For
                Dim fid = f.id
                ' A Sum over nullable values returns Nothing when there is no row, which the next
                ' line treats as 0.
                Dim regle = (From rf In dc.Regl_Facts Where rf.idFact = fid Select CType(rf.montant, Decimal?)).Sum()
                Dim reste = CDbl(f.montant) - CDbl(If(regle, 0D))
                ' A credit note's remainder is made negative: a credit of 100 with nothing settled
                ' gives -100.
                If f.type = TypeFact.AvoirClient Then reste = -reste
                lstFact.Items.Add(New FactItem With {.id = f.id, .reste = reste,
                                  .text = String.Format("{0}  du {1:dd/MM/yy}  {2:c}  reste {3:c}", f.numero, f.dateFact, f.montant, reste)})
            Next
        End Using
        Return ShowDialog()
    End Function

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Dim left = _montant
        ListNewFactRegl.Clear()
        For Each it As FactItem In lstFact.CheckedItems
            ' A credit note takes its full negative remainder, which raises what is left. An
            ' invoice takes its remainder or what is left, whichever is smaller. Example with
            ' 1000: invoices of 600 then 700 receive 600 then 400, and a third checked invoice
            ' would receive 0.
            Dim part = If(it.reste < 0 OrElse it.reste <= left, it.reste, left)
            ListNewFactRegl(it.id) = Math.Round(part, 2)
            left = Math.Round(left - part, 2)
        Next
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
