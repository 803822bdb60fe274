''' <summary>Credit notes, deposits or gift cards (by payment type) of the shops, used or not.</summary>
Public Class frmAvAc
    Inherits frmCaisseListe

    ''' <summary>
    ''' Credit notes by default, so the inherited ShowDialog() without a type lists them.
    ''' </summary>
    Private typeAvAc As TypeRegl = TypeRegl.Avoir

    Public Sub New()
        MyBase.New("Avoirs", True)
    End Sub

    ''' <summary>
    ''' The type must be set before the base ShowDialog, whose Load runs LoadData with it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal type As TypeRegl) As DialogResult
        typeAvAc = type
        Text = Select_(type)
        Return MyBase.ShowDialog()
    End Function

    Private Shared Function Select_(ByVal type As TypeRegl) As String
        Select Case type
            Case TypeRegl.Acompte : Return "Acomptes"
            Case TypeRegl.CarteCadeau : Return "Cartes cadeau"
            Case Else : Return "Avoirs"
        End Select
    End Function

    ''' <summary>Gift cards carry isCadeau; deposits the barcode (idArt) of the deposit; credit notes neither.</summary>
    Public Shared Function KindCondition(ByVal type As TypeRegl) As String
        ' The three conditions split AvAc with no overlap. A row with isCadeau 1 is a gift card.
        ' Otherwise, idArt > 0 without isBonMairie is a deposit, and every other row (no idArt, or
        ' isBonMairie 1) is a credit note.
        Select Case type
            Case TypeRegl.CarteCadeau : Return "ISNULL(isCadeau, 0) = 1"
            Case TypeRegl.Acompte : Return "ISNULL(isCadeau, 0) = 0 AND ISNULL(isBonMairie, 0) = 0 AND ISNULL(idArt, 0) > 0"
            Case Else : Return "ISNULL(isCadeau, 0) = 0 AND (ISNULL(idArt, 0) <= 0 OR ISNULL(isBonMairie, 0) = 1)"
        End Select
    End Function

    Protected Overrides Function LoadData() As DataTable
        ' The end of the period is moved to the next day and compared with <, so records of the
        ' last day at any hour are included.
        Return Query("SELECT id AS [N°], idArt AS Code, dateAvAc AS [Date], montant AS Montant, client AS Client, idTicket AS Ticket, idTicketUtil AS [Utilisé ticket], obs AS Observations FROM dbo.AvAc WHERE " & KindCondition(typeAvAc) &
                     " AND dateAvAc >= @debut AND dateAvAc < @fin ORDER BY dateAvAc DESC", "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

End Class
