''' <summary>
''' Declares a class that only code within the same assembly can reference.
''' </summary>
Friend Class frmControlRef

End Class
