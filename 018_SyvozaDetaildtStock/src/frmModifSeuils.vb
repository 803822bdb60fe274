' Dialog that collects a threshold value, which of the three thresholds to change and whether to
' apply to the current selection. The caller reads the result through the read-only properties
' after ShowDialog.
Imports Syvoza.slTools

Public Class frmModifSeuils

    Public ReadOnly Property ApplyToSelection() As Boolean
        Get
            Return Me.chkOnlySelected.Checked
        End Get
    End Property
    Public ReadOnly Property ValueSeuil() As Double
        Get
            Return CDbl(Me.tbSeuil.Value)
        End Get
    End Property
    Public ReadOnly Property CodeSeuil() As Integer
        Get
            ' Builds a digit string and parses it, e.g. thresholds 1 and 3 give "013", which is
            ' 13; none checked gives 0.
            Dim newCode As String
            newCode = "0"
            If Me.chkSeuil1.Checked Then newCode = newCode + "1"
            If Me.chkSeuil2.Checked Then newCode = newCode + "2"
            If Me.chkSeuil3.Checked Then newCode = newCode + "3"
            Return CType(newCode, Integer)
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal hasSel As Boolean, ByVal cnt As Integer) As System.Windows.Forms.DialogResult
        Me.SetIcon(My.Resources.StockSeuil_16)
        ' With a selection, applying to it is preselected; without one, the option is hidden.
        If hasSel Then
            Me.chkOnlySelected.Checked = True
            Me.lblRemiseTout.Visible = False
        Else
            Me.chkOnlySelected.Visible = False
        End If
        Return MyBase.ShowDialog()
    End Function


    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        If Me.CodeSeuil = 0 Then
            Call SyvozaMessage.Show("Vous devez sélectionner au moins un des trois seuils pour la mise à jour.", "Modification des seuils")
            ' Resetting to None keeps the dialog open when no threshold is checked.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If
    End Sub
End Class
