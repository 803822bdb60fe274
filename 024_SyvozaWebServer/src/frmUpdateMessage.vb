''' <summary>
''' A public class whose body declares no members or logic.
''' </summary>
Public Class frmUpdateMessage

End Class
