''' <summary>
''' Modal dialog that asks for a starting row and column on a sheet, plus a check box option whose
''' state is kept between uses. The caller uses the ShowDialog overload, which takes the row and
''' column limits and a count, and then reads FirstRow, FirstCol and SkipLastRow. Both the OK button
''' and Enter go through ValidateForm, which closes the dialog only when both values are within the
''' limits.
''' </summary>
Public Class frmStartEtiq

    Private _maxCol As Integer
    Private _maxRow As Integer


    Public ReadOnly Property FirstRow() As Integer
        Get
            ' Converted from the input control's Value with CInt; meant to be read after the
            ' dialog returns OK.
            Return CInt(tbRow.Value)
        End Get
    End Property

    Public ReadOnly Property FirstCol() As Integer
        Get
            Return CInt(tbCol.Value)
        End Get
    End Property

    Public ReadOnly Property SkipLastRow() As Boolean
        Get
            Return chkSkipLast.Checked
        End Get
    End Property

    ''' <summary>
    ''' Stores the limits for ValidateForm and fills the info labels from resource format strings
    ''' before showing the dialog modally.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal maxRow As Integer, ByVal maxCol As Integer, ByVal nbrEtiq As Integer) As System.Windows.Forms.DialogResult
        _maxRow = maxRow
        _maxCol = maxCol
        lblMaxRow.Text = String.Format(My.Resources.TxtFormatMax0, maxRow)
        lblMaxCol.Text = String.Format(My.Resources.TxtFormatMax0, maxCol)
        lblNbrEtiq.Text = String.Format(My.Resources.TxtFormatVousAllezImprimer0Etiquettes, nbrEtiq)
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Only the upper bounds are checked. Setting DialogResult closes the modal dialog; on an error
    ''' the dialog stays open with the offending field's text selected.
    ''' </summary>
    Private Sub ValidateForm()
        If CInt(tbRow.Value) > _maxRow Then
            slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLeNombreMaximumDeLigneDeLaPlancheEstDe0Etiquettes, _maxRow), My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            tbRow.SelectAll()
        ElseIf CInt(tbCol.Value) > _maxCol Then
            slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLeNombreMaximumDeColonnesDeLaPlancheEstDe0Etiquettes, _maxCol), My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            tbCol.SelectAll()
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub frmStartEtiq_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Enter in the row field moves focus to the column field. Anywhere else, it first commits
        ' the column's typed text with ValidateText so a value still being edited is checked.
        If e.KeyChar = vbCr Then
            If Me.ActiveControl Is tbRow Then
                Me.ActiveControl = tbCol
            Else
                tbCol.ValidateText()
                ValidateForm()
            End If
            ' Marks Enter as handled so it is not processed further.
            e.Handled = True
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        ' Saves the check box state through the shared option manager; LoadDialogOptions reads it
        ' back, using False as the default.
        Syvoza.slBase.defs.gDialogOptMgr.SetOption(Me, chkSkipLast)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        Syvoza.slBase.defs.gDialogOptMgr.GetOption(Me, chkSkipLast, False)
    End Sub

End Class
