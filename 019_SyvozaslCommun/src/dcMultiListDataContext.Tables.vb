' LINQ to SQL context exposing the frItem table; OnCreated is an empty extension point that
' partial declarations elsewhere may fill in.
Partial Public Class dcMultiListDataContext
    Inherits System.Data.Linq.DataContext
    
    #Region "Extensibility Method Definitions"
    Partial Private Sub OnCreated()
    End Sub
    #End Region
    
    Public ReadOnly Property frItems() As System.Data.Linq.Table(Of EMultiList.frItem)
        Get
            Return Me.GetTable(Of EMultiList.frItem)
        End Get
    End Property
    
End Class
