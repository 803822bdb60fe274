''' <summary>
''' Edits a fidelity formula by pairing a mode combo box with a panel that hosts one mode-specific
''' editor control. Initialize fills the combo and selects the formula's mode, which raises
''' SelectedIndexChanged and builds the editor. The formula accessors delegate to that editor, so
''' they need Initialize to have run first.
''' </summary>
Public Class ucFormuleFidel
    Private currentFidelControl As ucBaseFidel = Nothing
    Private formuleFidel As String
    Private initializing As Boolean

    Public ReadOnly Property ApplyFormuleImmediatly() As Boolean
        Get
            Return currentFidelControl.ApplyFormuleImmediatly
        End Get
    End Property
    Public Sub Initialize(ByVal formule As String)
        ' The flag stays set while the next steps select the mode, so the editor built during that
        ' selection receives the stored formula; editors built after a later user change start
        ' from Nothing.
        initializing = True
        Me.formuleFidel = formule
        cbTypeFormuleFidel.Items.AddRange(defs.modeFidelEnumStr)
        cbTypeFormuleFidel.SelectedIndex = utils.GetModeFidel(Me.formuleFidel)
        initializing = False
    End Sub
    Public Function GetFormule() As String
        Return currentFidelControl.GetFormule()
    End Function
    Public Function GetReadableFormule() As String
        Return currentFidelControl.GetReadableFormule(False)
    End Function
    Private Sub DisplayControl()
        ' The previous editor is removed and disposed before utils.GetFidel replaces it, so the
        ' panel holds just the latest editor.
        If currentFidelControl IsNot Nothing Then
            Me.pnlFormuleFidel.Controls.Remove(currentFidelControl)
            currentFidelControl.Dispose()
        End If

        utils.GetFidel(currentFidelControl, cbTypeFormuleFidel.SelectedIndex)
        Me.pnlFormuleFidel.Controls.Add(currentFidelControl)
        currentFidelControl.Location = New System.Drawing.Point(0, 0)
        currentFidelControl.Name = "currentFidelControl"
        If initializing Then
            currentFidelControl.Initialize(formuleFidel)
        Else
            currentFidelControl.Initialize(Nothing)
        End If
    End Sub
    Private Sub cbTypeFormuleFidel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTypeFormuleFidel.SelectedIndexChanged
        DisplayControl()
    End Sub
End Class
