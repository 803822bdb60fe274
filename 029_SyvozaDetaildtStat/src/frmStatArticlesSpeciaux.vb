''' <summary>
''' The till lines of one kind of special article (TicketLigne.typeSpecial: gift cheque, service,
''' surcharge...) sold in the selected stores during the period.
''' </summary>
Public Class frmStatArticlesSpeciaux

    ''' <summary>
    ''' This is the kind of special article, set by ShowDialog(type) and sent to the procedure as
    ''' typeSpecial.
    ''' </summary>
    Private typeArticle As TypeArticleSpecial

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The screen must be opened through this overload so that the kind is set before the search; a
    ''' kind outside the three cases keeps the designer title.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal type As TypeArticleSpecial) As DialogResult
        typeArticle = type
        Select Case type
            Case TypeArticleSpecial.ChequeCadeau : Me.Text = "Statistiques des chèques cadeaux"
            Case TypeArticleSpecial.Service : Me.Text = "Statistiques des services"
            Case TypeArticleSpecial.Majoration : Me.Text = "Statistiques des majorations"
        End Select
        Return Me.ShowDialog()
    End Function

    ''' <summary>
    ''' The graph columns are not overridden, so they stay at −1 and the base adds no "Graphique"
    ''' menu to this screen.
    ''' </summary>
    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Date", cGridColDesc.gridColType.tDateTime), Col("Magasin", cGridColDesc.gridColType.tString),
            Col("Ticket", cGridColDesc.gridColType.tInteger), Col("Vendeur", cGridColDesc.gridColType.tString),
            Col("Quantité", cGridColDesc.gridColType.tDecimal, True), Col("Montant", cGridColDesc.gridColType.tMoney, True)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_ArticlesSpeciaux"
        End Get
    End Property

    Protected Overrides Sub AddParams(params As List(Of KeyValuePair(Of String, Object)))
        ' The kind is sent as its integer value.
        params.Add(New KeyValuePair(Of String, Object)("typeSpecial", CInt(typeArticle)))
    End Sub
End Class
