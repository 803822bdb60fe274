''' <summary>
''' Base panel whose RefreshData does nothing unless a subclass overrides it.
''' </summary>
Public Class ucBasePanelControl

    Public Overridable Sub RefreshData()
    End Sub
End Class
