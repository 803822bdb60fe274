' Dialog for viewing or editing three loyalty detail values: Passant, GrosGrain and Ajustement.
' Callers exchange them as a flat JSON object of strings through Complement. Setting it fills the
' boxes, and reading it after closing re-serializes their current text.
Imports Newtonsoft.Json

Public Class frmFidelDetailComplement

    Public Property Complement As String
        Get
            Return BuildJson()
        End Get
        Set(value As String)
            ' A null or empty value leaves the boxes as they are instead of being deserialized.
            If Not String.IsNullOrEmpty(value) Then
                SetData(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Show detail link to fidelite
    ''' </summary>
    ''' <param name="isReadOnly">True to prevent updates</param>
    ''' <returns></returns>
    Overloads Function ShowDialog(isReadOnly As Boolean) As DialogResult
        SetIcon(My.Resources.info_16)
        ' Read-only mode hides OK and relabels Cancel, so the boxes only display their values.
        If isReadOnly Then
            Me.btOK.Visible = False
            Me.btCancel.Text = My.Resources.Fermer
            tbAjustement.ReadOnly = True
            tbGrosGrain.ReadOnly = True
            tbPassant.ReadOnly = True
        End If

        Return MyBase.ShowDialog()
    End Function

    Private Sub SetData(json As String)
        Dim jObj = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(json)

        ' The Dictionary indexer throws when Ajustement, Passant or GrosGrain is missing from the
        ' JSON.
        tbAjustement.Text = jObj!Ajustement
        tbPassant.Text = jObj!Passant
        tbGrosGrain.Text = jObj!GrosGrain

    End Sub
    Private Function BuildJson() As String

        ' All three keys are always written, even for empty boxes, so SetData can read this output
        ' back.
        Dim jObj = New Dictionary(Of String, String)
        jObj.Add("Passant", tbPassant.Text)
        jObj.Add("GrosGrain", tbGrosGrain.Text)
        jObj.Add("Ajustement", tbAjustement.Text)

        Return JsonConvert.SerializeObject(jObj)
    End Function

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' End works as an OK shortcut; setting DialogResult on a modal form closes it.
        If e.KeyCode = Keys.End Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            e.Handled = True
        End If
    End Sub

End Class
