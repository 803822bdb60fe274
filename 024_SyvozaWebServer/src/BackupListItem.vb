''' <summary>
''' A row of the backup list: name, last run, result and next run. The text passed in holds the
''' first columns separated by commas, as saved in the configuration, e.g.
''' "Sauvegarde complète,14/12/26 10:00, Succès".
''' </summary>
Friend Class BackupListItem
    Inherits System.Windows.Forms.ListViewItem

    Public Sub New(ByVal text As String)
        MyBase.New(SplitColumns(text))
    End Sub

    Private Shared Function SplitColumns(ByVal text As String) As String()
        Dim parts() As String = If(text, "").Split(","c)
        Dim columns(3) As String
        For i As Integer = 0 To 3
            columns(i) = If(i < parts.Length, parts(i).Trim, "")
        Next
        Return columns
    End Function

    Public Property LastRun As String
        Get
            Return Me.SubItems(1).Text
        End Get
        Set(ByVal value As String)
            Me.SubItems(1).Text = value
        End Set
    End Property

    Public Property Result As String
        Get
            Return Me.SubItems(2).Text
        End Get
        Set(ByVal value As String)
            Me.SubItems(2).Text = value
        End Set
    End Property

    Public Property NextRun As String
        Get
            Return Me.SubItems(3).Text
        End Get
        Set(ByVal value As String)
            Me.SubItems(3).Text = value
        End Set
    End Property
End Class
