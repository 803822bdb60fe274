' SCRATCH ONLY (not delivered): placeholders for parts that do not compile yet, to run detail.exe.
Namespace Global.Syvoza.slStock
    Public Class FakeDlg
        Inherits System.Windows.Forms.Form
        Public Overloads Function ShowDialog(ParamArray a() As Object) As System.Windows.Forms.DialogResult
            Return MyBase.ShowDialog()
        End Function
    End Class
    Public Class frmModeleRech : Inherits FakeDlg : End Class
    Public Class frmArticleRecherche : Inherits FakeDlg : End Class
    Public Class frmPrepareInvent : Inherits FakeDlg : End Class
    Public Class frmInventStock : Inherits FakeDlg : End Class
    Public Class frmInvent : Inherits FakeDlg : End Class
    Public Class frmStyles : Inherits FakeDlg : End Class
    Public Class Utils
        Public Shared Sub DisplayStockArt(a As Object, b As Object)
        End Sub
    End Class
End Namespace
Namespace Global.Syvoza.Detail.dtStock
    Public Class frmHistArt
        Inherits Syvoza.slStock.FakeDlg
        Public Event ShowBonClient As EventHandler(Of Syvoza.slBons.ShowBonClientEventArgs)
        Public Event ShowInvent As EventHandler(Of Syvoza.slBons.ShowInventEventArgs)
    End Class
    Public Class frmHistMod
        Inherits Syvoza.slStock.FakeDlg
        Public Event ShowBonClient As EventHandler(Of Syvoza.slBons.ShowBonClientEventArgs)
        Public Event ShowInvent As EventHandler(Of Syvoza.slBons.ShowInventEventArgs)
    End Class
    Public Class frmStockComRecherche : Inherits Syvoza.slStock.FakeDlg : End Class
    Public Class frmRepartStockComMag : Inherits Syvoza.slStock.FakeDlg : End Class
    Public Class frmRepartStockComClient : Inherits Syvoza.slStock.FakeDlg : End Class
    Public Class frmSeuilSaisie : Inherits Syvoza.slStock.FakeDlg : End Class
    Public Class frmSeuilRech : Inherits Syvoza.slStock.FakeDlg : End Class
    Public Class frmImportSeuil : Inherits Syvoza.slStock.FakeDlg : End Class
End Namespace
Namespace Global.Syvoza.slCaisse
    Public Class ucCaisseTBGraph : Inherits Syvoza.slCommun.ucBasePanelControl : End Class
    Public Class ucCaisseTBGrid
        Inherits Syvoza.slCommun.ucBasePanelControl
        Public Sub SetBackColor(c As System.Drawing.Color)
        End Sub
    End Class
End Namespace
Public Module FakePHLMod
    Public Sub FakePHL(ParamArray a() As Object)
    End Sub
End Module
