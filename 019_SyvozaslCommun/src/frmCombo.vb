Imports System.Collections.Generic

''' <summary>
''' Dialog to pick one item from a drop-down list, where only the item can be chosen.
''' </summary>
Public Class frmCombo

  'Cette classe permet de sélectionner un item dans une liste déroulante
  'Le code est beaucoup plus simple queçà de sélection 2-4-6, il n'y a pas de
  'pictos et on n'utilise pas de fonctionnalité de c1combo propre au c1combo
  'la sélection possible uniquement sur l'item, pas ligne par ligne

  Public Sub New()

    'cet appel est requis par le concepteur.
    InitializeComponent()

  End Sub

  'champs privés
  Private mDefaultSelection As Object
  'propriétés publiques
  Public Property DefaultSelection() As Object
    Private Get
      Return mDefaultSelection
    End Get
    Set(ByVal Value As Object)
      mDefaultSelection = Value
    End Set
  End Property

  Public Property Description() As String
    Private Get
      Return lblText.Text
    End Get
    Set(ByVal Value As String)
      lblText.Text = Value
    End Set
  End Property

  Private _SelectedText As String
  Private _SelectedValue As Object

  Public ReadOnly Property Result() As String
    Get
      Return _SelectedText
    End Get
  End Property
  Public ReadOnly Property ResultValue() As Object
    Get
      Return _SelectedValue
    End Get
  End Property

  Private mExtendedWidth As Boolean
  Public WriteOnly Property ExtendedWidth() As Boolean
    Set(ByVal Value As Boolean)
      ' True triples the width once; False brings it back to the normal width.
      If Value <> mExtendedWidth Then
        If Value Then
          Me.Width = Me.Width * 3
        Else
          Me.Width = Me.Width \ 3
        End If
        mExtendedWidth = Value
      End If
    End Set
  End Property

  Public Overloads Function ShowDialog(ByVal titre As String, ByVal source As List(Of slTools.ListItem)) As DialogResult

    ' List items show their Value property and return their ID.
    Return ShowDialog(titre, source, "Value", "ID")

  End Function

  Public Overloads Function ShowDialog(ByVal titre As String, ByVal source As Object, ByVal disp As String, ByVal value As String) As DialogResult

    Me.Text = titre
    cbList.DisplayMember = disp
    cbList.ValueMember = value
    cbList.DataSource = source
    cbList.RefreshCols()

    ' ListCount is used as a Boolean: zero skips the default selection, so an empty list starts
    ' with nothing chosen.
    If cbList.ListCount Then
      If DefaultSelection Is Nothing Then
        cbList.SelectedIndex = 0
      Else
        cbList.SelectedValue = DefaultSelection
      End If
    End If

    ' Without a description the label is hidden and the list moves up into its place, growing by
    ' the label height.
    If Description.Length = 0 Then
      lblText.Visible = False
      cbList.Top = lblText.Top
      cbList.Height += lblText.Height
    End If

    Return MyBase.ShowDialog()

  End Function

  Protected Overridable Sub ProcessOK()
    If cbList.Text Is Nothing OrElse cbList.Text.Length = 0 Then
      ' btOK closes with OK by default; None keeps the dialog open while nothing is chosen.
      Me.DialogResult = DialogResult.None
    Else
      _SelectedText = cbList.Text
      _SelectedValue = cbList.SelectedValue
      Me.DialogResult = DialogResult.OK
    End If
  End Sub

  Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click

    ProcessOK()

  End Sub
  ''' <summary>
  ''' Enter, double-click and OK all go through the same check.
  ''' </summary>
  Private Sub cbList_EnterPressed(ByVal sender As Object, ByVal e As EventArgs) Handles cbList.EnterPressed

    ProcessOK()

  End Sub
  'on abandonne si on tappe sur échap
  Private Sub frmCombo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

    If e.KeyCode = System.Windows.Forms.Keys.Escape Then
      Me.DialogResult = DialogResult.Cancel
      e.Handled = True
    End If

  End Sub

  Private Sub cbList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbList.DoubleClick
    ProcessOK()
  End Sub

End Class
