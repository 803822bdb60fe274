''' <summary>
''' The model filter whose cache (Data\DBProdFilter.xml) a distant poste refreshes when it syncs
''' its data: the model filter panel of slStVt.
''' </summary>
Public Class ucModelFilter2
    Inherits slStVt.ucProdFilter

    Public Sub New()
        MyBase.New()
    End Sub
End Class
