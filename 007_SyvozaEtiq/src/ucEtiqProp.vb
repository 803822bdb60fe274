' Panel that loads a page into its embedded page-layout control when built with one.
Imports Syvoza.slEtiq

Public Class ucEtiqProp

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal etiqPage As cEtiqPage)
        Me.New()
        Me.UcPageLayout1.LoadEtiq(etiqPage)
    End Sub

End Class
