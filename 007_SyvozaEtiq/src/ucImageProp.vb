' Image panel that adds a border checkbox on top of the base size and position fields. The
' checkbox maps to the PictureBox's FixedSingle or None border style.
Imports Syvoza.slEtiq

Public Class ucImageProp
    Inherits ucCtrlProp

    Public Sub New(ByVal etiqCtrl As cEtiqControl)
        MyBase.New(etiqCtrl)
        InitializeComponent()
        'Lot 7658
        chkBorder.Visible = False
    End Sub

    Public Overrides Sub ChangeControlData()
        ' Set before the base call, while m_initializing is still True, so the CheckedChanged
        ' handler does not write back. WindowsControl must be a PictureBox or the cast throws.
        chkBorder.Checked = CType(m_etiqCtrl.WindowsControl, PictureBox).BorderStyle = BorderStyle.FixedSingle
        MyBase.ChangeControlData()
    End Sub

    Private Sub chkBorder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBorder.CheckedChanged
        ' Skips changes made while the fields are being loaded.
        If Not m_initializing Then
            If chkBorder.Checked Then
                CType(m_etiqCtrl.WindowsControl, PictureBox).BorderStyle = BorderStyle.FixedSingle
            Else
                CType(m_etiqCtrl.WindowsControl, PictureBox).BorderStyle = BorderStyle.None
            End If
            Me.SendChangeControlDisplay()
        End If
    End Sub
End Class
