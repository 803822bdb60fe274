''' <summary>
''' Preview of a documnent
''' </summary>
Public Class frmPrev

    ''' <summary>
    ''' Document to review
    ''' </summary>
    ''' <returns></returns>
    Public Property Document() As Object
        Get
            Return previewCtrl.Document
        End Get
        Set(ByVal Value As Object)
            previewCtrl.Document = Value
        End Set
    End Property


    ''' <summary>
    ''' Printer to use for print; Change the printer that is selected in page layout dialog
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Property PrinterName() As String
        Get
            Return previewCtrl.PreviewPane.PrinterSettings.PrinterName
        End Get
        Set(ByVal Value As String)
            previewCtrl.PreviewPane.PrinterSettings.PrinterName = Value
        End Set
    End Property

    ''' <summary>
    ''' Ouverture de la feuille
    ''' </summary>
    ''' <returns>dialog result</returns>
    Public Overloads Function ShowDialog() As DialogResult
        ' This hides rather than overrides the base method, so calling it through a Form-typed
        ' reference skips setting the icon.
        Me.SetIcon(My.Resources.print_preview_16)
        Return MyBase.ShowDialog()
    End Function


    Private Sub frmPrev_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F5
                ' If printing throws, Close is not reached and the dialog stays open.
                Me.previewCtrl.PreviewPane.Print()
                Me.Close()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Replaces the designer's action flags wholesale, so an action enabled in the designer must be
    ''' added here too or it disappears in this mode.
    ''' </summary>
    Public Sub ModeNoPrint()
        previewCtrl.AvailablePreviewActions = CType(1886519040, C1.Win.C1Preview.C1PreviewActionFlags)
    End Sub

End Class
