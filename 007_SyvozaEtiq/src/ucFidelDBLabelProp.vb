' Panel for a cFidelDBLabel that shows its full text read-only and lets the maximum character
' count be edited.
Imports Syvoza.slEtiq

Public Class ucFidelDBLabelProp
    Inherits ucLabelProp

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal etiqCtrl As cEtiqControl)
        MyBase.New(etiqCtrl)
        InitializeComponent()
        ' The text comes from GetFullText and is not user-editable here.
        Me.tbTexte.Enabled = False
    End Sub

    Public Overrides Sub ChangeControlData()
        tbTexte.Value = CType(m_etiqCtrl, cFidelDBLabel).GetFullText
        tbNbChars.Value = CType(m_etiqCtrl, cFidelDBLabel).MaxSize
        MyBase.ChangeControlData()
    End Sub


    Private Sub tbNbChars_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNbChars.Validated
        CType(m_etiqCtrl, cFidelDBLabel).MaxSize = CInt(tbNbChars.Value)
        ' The displayed text depends on MaxSize, so it is rebuilt after each change.
        m_etiqCtrl.WindowsControl.Text = CType(m_etiqCtrl, cFidelDBLabel).GetDisplayText
        Me.SendChangeControlDisplay()
    End Sub
End Class
