''' <summary>
''' Dialog for entering the EAN code of one colour and size. ShowDialog loads the labels, the
''' current code and an optional list of codes already used, then shows the form modally. btOK_Click
''' validates the input, and on any error it shows a message and resets DialogResult to None so the
''' form stays open. The caller reads Result, the box's value as a string, after the dialog closes.
''' </summary>
Public Class frmEnterEAN

  Private _currentCode As String
  Private _extendedDuplicateList As List(Of String)

  Public Sub New()

    'cet appel est requis par le concepteur.
    InitializeComponent()

  End Sub

  '30/09/2024 : le code existant n'est plus bloquant (tant qu'il respecte
  'd'éventuelles autres spécifications

  Public Overloads Function ShowDialog(ByVal color As String, ByVal size As String, ByVal currentCode As String, Optional extendedDuplicateList As List(Of String) = Nothing) As DialogResult

    Me.SetIcon(My.Resources.Barcode_16)

    ' Unless free codes are allowed, the mask limits input to 13 digits.
    If Not gGlobalOptions.FreeEanCode Then
      tbEAN.EditMask = "#############"
    End If

    ' When this is Nothing, btOK_Click skips the extra duplicate check.
    _extendedDuplicateList = extendedDuplicateList

    btDelete.Visible = False

    lblCoul.Text = color
    lblTaille.Text = size
    _currentCode = currentCode

    tbEAN.Value = currentCode
    lblError.Visible = False

    Me.HelpIndex = slBase.HelpPage.CollectionsParamètres
    Return MyBase.ShowDialog()

  End Function

  Public ReadOnly Property Result() As String
    Get
      Return CStr(tbEAN.Value)
    End Get
  End Property

  Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click

    Dim saisie = TryCast(tbEAN.Value, String)

    ' An unchanged code only needs to pass CheckSyvozaEAN, so an existing code is accepted again
    ' without the duplicate checks.
    If saisie = _currentCode Then

      If Not CheckSyvozaEAN(saisie) Then
        Beep()
        lblError.Text = My.Resources.CodeEANInvalide
        lblError.Visible = True
        Me.DialogResult = Windows.Forms.DialogResult.None
        Exit Sub
      End If

    Else

      ' CompleteCheckEAN returns an error message, or Nothing when the code passes.
      Dim err = CompleteCheckEAN(saisie, False)

      If err IsNot Nothing Then
        Beep()
        lblError.Text = err
        lblError.Visible = True
        Me.DialogResult = Windows.Forms.DialogResult.None
        Exit Sub
      End If

      If _extendedDuplicateList IsNot Nothing AndAlso _extendedDuplicateList.Contains(saisie) Then
        Beep()
        lblError.Text = My.Resources.CodeDéjàEntréDansCeBon
        lblError.Visible = True
        Me.DialogResult = Windows.Forms.DialogResult.None
        Exit Sub
      End If

    End If

  End Sub

  Private Sub btDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelete.Click
    ' Clearing the value makes Result return an empty string while closing with OK.
    tbEAN.Value = ""
    Me.DialogResult = Windows.Forms.DialogResult.OK
  End Sub

End Class
