' Stock filter dialog: on load it fills the lookup data and binds the colour, size and, when the
' length option is on, length combo boxes, giving the colour and size lists a blank-named entry.
' GetFilter turns the selected ids into a row-filter expression plus a readable text. Clearing, F3
' or Enter on the last visible combo closes the dialog with OK, so GetFilter is meaningful after
' the dialog returns.
Imports Syvoza.slCommun.defs
Imports C1.Data

Public Class frmStockFilter
    Inherits Syvoza.slBase.frmBaseDlg

    Private Sub frmStockFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DSCT.Fill()

        ' A row named with a single space is appended so the list shows an empty choice; the
        ' length list gets no such row.
        Dim item As C1DataRow = dvCoul.AddNew()
        item("nom") = " "
        item.EndEdit()

        cbCouleur.DisplayMember = "nom"
        cbCouleur.ValueMember = "id"
        cbCouleur.DataSource = dvCoul

        item = dvTail.AddNew()
        item("nom") = " "
        item.EndEdit()

        cbTail.DisplayMember = "nom"
        cbTail.ValueMember = "id"
        cbTail.DataSource = dvTail

        If gGlobalOptions.UseLongueur Then
            cbLong.DisplayMember = "nom"
            cbLong.ValueMember = "id"
            cbLong.DataSource = dvLong
        Else
            pnLongueur.Visible = False
        End If
    End Sub

    Public Function GetFilter(ByRef readableStr As String) As String
        Dim f As String = ""
        readableStr = ""

        ' Each criterion adds a clause only when its id is above zero; clauses are joined with AND
        ' and readable lines with CRLF, so colour 3 and size 5 give "idCoul=3 AND idTail=5".
        If (CInt(cbCouleur.SelectedValue) > 0) Then
            f = "idCoul=" & CInt(cbCouleur.SelectedValue)
            readableStr = String.Format(My.Resources.TxtFormatCoul0, cbCouleur.Text)
        End If

        If (CInt(cbTail.SelectedValue) > 0) Then
            If (f.Length <> 0) Then
                f = f & " AND "
                readableStr = readableStr & vbCrLf
            End If
            f = f & "idTail=" & CInt(cbTail.SelectedValue)
            readableStr = readableStr & String.Format(My.Resources.TxtFormatTail0, cbTail.Text)
        End If

        ' Length is read only when the option is on, because its combo is left unbound otherwise.
        If gGlobalOptions.UseLongueur AndAlso CInt(cbLong.SelectedValue) > 0 Then
            If (f.Length <> 0) Then
                f = f & " AND "
                readableStr = readableStr & vbCrLf
            End If
            f = f & "idLong=" & CInt(cbLong.SelectedValue)
            readableStr = readableStr & String.Format(My.Resources.TxtFormatLong0, cbLong.Text)
        End If

        Return f
    End Function

    ''' <summary>
    ''' With all three ids at zero, GetFilter then returns an empty string and an empty readable
    ''' text.
    ''' </summary>
    Private Sub EmptyAll()
        cbCouleur.SelectedValue = 0
        cbTail.SelectedValue = 0
        cbLong.SelectedValue = 0
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btVider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btVider.Click
        EmptyAll()
    End Sub

    Private Sub frmStockFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then
            EmptyAll()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus from colour to size to length, and closes with OK after the last visible
    ''' combo; Handled stops the key's default processing.
    ''' </summary>
    Private Sub frmStockFilter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = vbCr Then
            If Me.ActiveControl Is cbCouleur Then
                Me.ActiveControl = cbTail
                e.Handled = True
            ElseIf Me.ActiveControl Is cbTail Then
                ' Visible is false when the length panel was hidden on load.
                If cbLong.Visible Then
                    Me.ActiveControl = cbLong
                    e.Handled = True
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    e.Handled = True
                End If
            ElseIf Me.ActiveControl Is cbLong Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                e.Handled = True
            End If
        End If
    End Sub
End Class
