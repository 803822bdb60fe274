' Sets up a C1List combo as an auto-completing drop-down that accepts only list entries and, once
' RefreshCols runs, shows only the display column. Enter moves focus to the next control and a
' rejected entry beeps.
Imports C1.Win.C1List

Public Class cComboAutoComplete

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        InitProperties()
    End Sub

    ''' <summary>
    ''' Runs after InitializeComponent, so these values replace any the designer set.
    ''' </summary>
    Private Sub InitProperties()
        LimitToList = True
        SuperBack = True
        AutoCompletion = True
        FlatStyle = C1.Win.C1List.FlatModeEnum.System
        ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownCombo
        RowTracking = False
        CaptionVisible = False
        ColumnHeaders = False
        ExtendRightColumn = True
    End Sub

    ''' <summary>
    ''' Call after binding: it only walks columns that exist now, and it only hides columns, never
    ''' shows one again.
    ''' </summary>
    Public Sub RefreshCols()
        For i As Integer = 0 To Columns.Count - 1
            If Columns(i).DataField <> DisplayMember Then
                Splits(0).DisplayColumns(i).Visible = False
            End If
        Next
    End Sub

    Private Sub cComboAutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = vbCr Then
            Parent.SelectNextControl(Me, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    Private Sub cComboAutoComplete_Mismatch(ByVal sender As Object, ByVal e As C1.Win.C1List.MismatchEventArgs) Handles Me.Mismatch
        Beep()
    End Sub
End Class
