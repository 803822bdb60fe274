' Label property panel with a disabled text box, refilled from GetFullText before the base refresh
' runs.
Imports Syvoza.slEtiq
Public Class ucColisDBLabelProp
    Inherits ucLabelProp

    Public Sub New(ByVal etiqCtrl As cEtiqControl)
        MyBase.New(etiqCtrl)

        InitializeComponent()
        tbTexte.Enabled = False
    End Sub

    Public Overrides Sub ChangeControlData()
        tbTexte.Value = CType(m_etiqCtrl, cColisDBLabel).GetFullText
        MyBase.ChangeControlData()
    End Sub

End Class
