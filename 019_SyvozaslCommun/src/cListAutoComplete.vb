''' <summary>
''' Extends a dropdown list so a row choice can be confirmed from the keyboard or mouse: pressing
''' Enter, or clicking the same row twice within 250 ms, raises EnterPressed with no event
''' arguments. RefreshCols hides every column except the display column and the one named by ExtCol.
''' </summary>
Public Class cListAutoComplete

    Public Event EnterPressed As System.EventHandler

    Private _extCol As String = ""

    Property ExtCol() As String
        Set(ByVal value As String)
            _extCol = value
        End Set
        Get
            Return _extCol
        End Get
    End Property

    Private Sub InitializeProperties()
        Me.AutoCompletion = True
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.CaptionVisible = False
        Me.ColumnHeaders = False
        Me.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me.ExtendRightColumn = True
        Me.LimitToList = True
        Me.RowTracking = False
        Me.SuperBack = True
    End Sub

    Public Sub RefreshCols()
        For i As Integer = 0 To Me.Columns.Count - 1
            ' Columns hidden here are never shown again by this method, and index i must point to
            ' the same column in both Columns and the first split's DisplayColumns.
            If (Me.Columns.Item(i).DataField <> Me.DisplayMember AndAlso Me.Columns.Item(i).DataField <> ExtCol) Then
                Splits(0).DisplayColumns(i).Visible = False
            End If
        Next
        Me.SelectAll()
    End Sub

    Private Sub cListAutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Enter Then
            RaiseEvent EnterPressed(Me, Nothing)
            ' Marking the key handled keeps the base control from also acting on Enter.
            e.Handled = True
        End If

    End Sub

    Const WM_CLICK = &H21

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Static CurrentTime As Date = Now
        Static LastRow As Integer = -1
        Dim Row As Integer = -1

        Select Case m.Msg
            ' Utiliser le click-double de la souris comme validation
            Case WM_CLICK
                Row = MyBase.RowContaining(PointToClient(Control.MousePosition).Y() - Me.Top - MyBase.RowTop(1))
                If Row >= 0 Then
                    ' Example: clicks on row 3 at 0 ms and at 180 ms raise the event. A click
                    ' outside any row stores -1, so it cannot pair with the next click.
                    If Now.Subtract(CurrentTime).TotalMilliseconds < 250 AndAlso Row = LastRow Then
                        RaiseEvent EnterPressed(Me, Nothing)
                    End If
                End If
                CurrentTime = Now
                LastRow = Row
        End Select

        MyBase.WndProc(m)
    End Sub

End Class
