''' <summary>
''' The statistics search of the IsToto database: the same search, with the grouping by the
''' model's reference added.
''' </summary>
Public Class frmStatRechercheCopyToto

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Function Groupes() As List(Of ListItem)
        Dim l As List(Of ListItem) = MyBase.Groupes()
        l.Add(New ListItem("Référence", 6))
        Return l
    End Function
End Class
