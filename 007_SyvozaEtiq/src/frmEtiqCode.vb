' Dialog for choosing how a value is encoded: Normal, Envers, or a custom ten-character code.
' ShowDialog preselects the matching radio button and closes with the base dialog's result. The
' caller then reads the choice through CodeType, CodeStr and IsDefaultCode. The OK handler keeps
' the form open while a custom code is invalid.
Option Explicit On 

Imports slBase = Syvoza.slBase
Imports slTools = Syvoza.slTools
Imports Syvoza.slEtiq

Public Class frmEtiqCode
  Inherits Syvoza.slBase.frmBaseDlg

  ''' <summary>
  ''' Neither ByRef argument is written back, and the incoming code is shown only for the Code type.
  ''' </summary>
  Public Overloads Function ShowDialog(ByRef codeType As codeTypeEnum, ByRef code As String) As DialogResult
    Select Case codeType
      Case codeTypeEnum.Normal
        rbNormal.Checked = True
      Case codeTypeEnum.Envers
        rbEnvers.Checked = True
      Case codeTypeEnum.Code
        tbCode.Text = code
        rbCode.Checked = True
    End Select
    Return MyBase.ShowDialog()
  End Function

  Public ReadOnly Property CodeType() As codeTypeEnum
    Get
      ' If no button is checked, the getter falls through and returns the enum's zero value.
      If rbNormal.Checked Then
        Return codeTypeEnum.Normal
      ElseIf rbEnvers.Checked Then
        Return codeTypeEnum.Envers
      ElseIf rbCode.Checked Then
        Return codeTypeEnum.Code
      End If
    End Get
  End Property

  Public ReadOnly Property CodeStr() As String
    Get
      Return tbCode.Text
    End Get
  End Property

  Public ReadOnly Property IsDefaultCode() As Boolean
    Get
      Return chkDefault.Checked
    End Get
  End Property

  Private Function IsValidCode() As Boolean
    ' Ten distinct characters are required: "ABCDEFGHIA" fails because 'A' is found at index 0 and
    ' last at 9.
    If tbCode.Text.Length <> 10 Then Return False
    For Each c As Char In tbCode.Text
      If tbCode.Text.IndexOf(c) <> tbCode.Text.LastIndexOf(c) Then Return False
    Next
    Return True
  End Function

  Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
    If rbCode.Checked AndAlso Not IsValidCode() Then
      slTools.SyvozaMessage.Show("Le code doit contenir 10 caractères différents.", "Erreur de code")
      ' Resetting DialogResult to None keeps the form open so the code can be corrected.
      MyBase.DialogResult = Windows.Forms.DialogResult.None
    End If
  End Sub

  Private Sub tbCode_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCode.Validated
    If IsValidCode() Then
      ' Preview shown after leaving the box: 12.25 encoded with the typed code.
      lblCodeSample.Text = "12,25 € -> " & Utils.EncodeValue(12.25, codeTypeEnum.Code, tbCode.Text)
    Else
      lblCodeSample.Text = "Code invalide"
    End If
  End Sub

  Private Sub rbNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNormal.CheckedChanged
    ' The code box is editable only while the Code option is selected.
    tbCode.Enabled = False
  End Sub

  Private Sub rbEnvers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbEnvers.CheckedChanged
    tbCode.Enabled = False
  End Sub

  Private Sub rbCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCode.CheckedChanged
    tbCode.Enabled = True
  End Sub
End Class
