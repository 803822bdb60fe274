Imports Syvoza.slCommun
Imports System.Text

''' <summary>
''' Recap of a register: sales count, total and the total of each payment type. The base works
''' on no register (the back office holds one, the till's offline mode too).
''' </summary>
Public Class cBaseCaisseRecap

    ''' <summary>
    ''' Register the recap works on. It is -1 when built without one, and any value of 0 or below is
    ''' returned unchanged by RecapIdCaisse, so GetRecap answers "Aucune caisse" and PrintRecap
    ''' prints nothing.
    ''' </summary>
    Protected idCaisse As Integer

    Public Sub New()
        Me.New(-1)
    End Sub

    Public Sub New(ByVal idCaisse As Integer)
        Me.idCaisse = idCaisse
    End Sub

    Public ReadOnly Property CurrentIdCaisse As Integer
        Get
            Return idCaisse
        End Get
    End Property

    ''' <summary>The register the recap is for: this one, or with previous the shop's register before it.</summary>
    Protected Function RecapIdCaisse(ByVal previous As Boolean) As Integer
        ' Without previous, or without a register, the id is returned unchanged and the database
        ' is not read.
        If Not previous OrElse idCaisse <= 0 Then Return idCaisse
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' A register id that is not in the table gives -1, which callers treat as no register.
            Dim mine As Caisse = dc.Caisses.FirstOrDefault(Function(x) x.id = idCaisse)
            If mine Is Nothing Then Return -1
            ' The previous register is the one of the same shop (idMag) with the latest date
            ' strictly before this one's. For example, if shop 2 has registers dated the 3rd and
            ' the 5th, the one of the 5th gives the id of the 3rd, and the one of the 3rd gives
            ' -1.
            Dim prev As Caisse = dc.Caisses.Where(Function(x) x.idMag = mine.idMag AndAlso x.date < mine.date).OrderByDescending(Function(x) x.date).FirstOrDefault
            If prev Is Nothing Then Return -1
            Return prev.id
        End Using
    End Function

    ''' <summary>Lines of the recap (label, amount) of a register.</summary>
    Public Function GetRecapLines(ByVal id As Integer, ByRef nbTickets As Integer) As List(Of KeyValuePair(Of String, Decimal))
        Dim lines As New List(Of KeyValuePair(Of String, Decimal))
        nbTickets = 0
        ' An id of 0 or below gives an empty list with nbTickets 0 and no query.
        If id <= 0 Then Return lines
        Using cx As New SqlClient.SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            ' An aggregate without GROUP BY always returns one row, and ISNULL turns the sum of a
            ' register with no tickets into 0. So "Total des ventes" is always the first line,
            ' even when it is 0.
            Using cmd As New SqlClient.SqlCommand("SELECT COUNT(*), ISNULL(SUM(montant), 0) FROM dbo.Ticket WHERE idCaisse = @idCaisse", cx)
                cmd.Parameters.AddWithValue("@idCaisse", id)
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader
                    If r.Read Then
                        nbTickets = CInt(r(0))
                        lines.Add(New KeyValuePair(Of String, Decimal)("Total des ventes", CDec(r(1))))
                    End If
                End Using
            End Using
            ' Payments carry their ticket, not their register, so they are reached through Ticket.
            ' They come as one line per payment type id, in increasing order, after the total.
            Using cmd As New SqlClient.SqlCommand("SELECT tr.idTypeRegl, SUM(tr.montant) FROM dbo.TicketReglement tr INNER JOIN dbo.Ticket t ON t.id = tr.idTicket WHERE t.idCaisse = @idCaisse GROUP BY tr.idTypeRegl ORDER BY tr.idTypeRegl", cx)
                cmd.Parameters.AddWithValue("@idCaisse", id)
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader
                    While r.Read
                        ' Grouping is by type id, so Cheque and PlusieursCheques give two separate
                        ' lines that both read "Chèque".
                        lines.Add(New KeyValuePair(Of String, Decimal)(TypeReglLabel(CType(CInt(r(0)), TypeRegl)), CDec(r(1))))
                    End While
                End Using
            End Using
        End Using
        Return lines
    End Function

    ''' <summary>
    ''' Label of a payment type for recaps and reprinted tickets. A type without a case falls back
    ''' to its enum name.
    ''' </summary>
    Public Shared Function TypeReglLabel(ByVal t As TypeRegl) As String
        Select Case t
            Case TypeRegl.Especes : Return "Espèces"
            Case TypeRegl.Cheque, TypeRegl.PlusieursCheques : Return "Chèque"
            Case TypeRegl.CarteCredit : Return "Carte bancaire"
            Case TypeRegl.Acompte : Return "Acompte"
            Case TypeRegl.Devise : Return "Devise"
            Case TypeRegl.Differe : Return "Différé"
            Case TypeRegl.Avoir : Return "Avoir"
            Case TypeRegl.CarteCadeau : Return "Carte cadeau"
            Case Else : Return t.ToString
        End Select
    End Function

    ''' <summary>The recap as text.</summary>
    Public Overridable Function GetRecap(ByVal previous As Boolean) As String
        ' Same data as PrintRecap, but as text: the ticket count first, then each line with two
        ' decimals.
        Dim id As Integer = RecapIdCaisse(previous)
        If id <= 0 Then Return "Aucune caisse"
        Dim nb As Integer
        Dim sb As New StringBuilder
        Dim lines As List(Of KeyValuePair(Of String, Decimal)) = GetRecapLines(id, nb)
        sb.AppendLine(String.Format("Nombre de tickets : {0}", nb))
        For Each l As KeyValuePair(Of String, Decimal) In lines
            sb.AppendLine(String.Format("{0} : {1:N2}", l.Key, l.Value))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Prints the recap on the ticket printer.</summary>
    Public Overridable Sub PrintRecap(ByVal previous As Boolean)
        Dim id As Integer = RecapIdCaisse(previous)
        If id <= 0 Then Exit Sub
        Dim nb As Integer
        Dim lines As List(Of KeyValuePair(Of String, Decimal)) = GetRecapLines(id, nb)
        Using tp As New cTicketPrinter
            tp.PrintLn("Récapitulatif de caisse")
            tp.PrintLn(Now.ToString)
            tp.PrintLn(String.Format("Nombre de tickets : {0}", nb))
            tp.PrintSepLine()
            For Each l As KeyValuePair(Of String, Decimal) In lines
                ' The printer takes Double amounts, so each Decimal is converted here.
                tp.PrintArt(l.Key, CDbl(l.Value))
            Next
            tp.EndTicket()
        End Using
    End Sub

End Class

''' <summary>Recap of the till's register of the day.</summary>
Public Class cCaisseRecap
    Inherits cBaseCaisseRecap

    ''' <summary>
    ''' Only passes the register id through; every behaviour comes from the base.
    ''' </summary>
    Public Sub New(ByVal idCaisse As Integer)
        MyBase.New(idCaisse)
    End Sub

End Class
