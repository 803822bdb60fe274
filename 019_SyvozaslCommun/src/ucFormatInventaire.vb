' Edits the description of an inventory file format. Initialize parses a format string with
' cFormatInventaire and loads it into the radio buttons and inputs. Data reads the inputs back
' into a new cFormatInventaire and returns its Format string. Switching the radio buttons shows
' only the panel for the chosen layout.
Imports System.ComponentModel
Imports slTools

Public Class ucFormatInventaire

  Public Sub New()
    InitializeComponent()
  End Sub

  Sub Initialize(formuleStr As String)
    Using Formula As New cFormatInventaire
      Formula.Initialize(formuleStr)
      ' Any format other than fixedSize selects the separator option.
      If Formula.formatInvent = cFormatInventaire.formatType.fixedSize Then
        rbFixedSize.Checked = True
      Else
        rbSeparator.Checked = True
      End If
      tbFileMask.Text = Formula.fileMask
      tbPosCode.Value = Formula.posCode
      tbSizeCode.Value = Formula.sizeCode
      tbPosQte.Value = Formula.posQte
      tbSizeQte.Value = Formula.sizeQte
      tbSepChar.Text = Formula.sepChar
    End Using
  End Sub
  Public ReadOnly Property Data As String
    Get
      Using Formula As New cFormatInventaire
        If rbFixedSize.Checked Then
          Formula.formatInvent = cFormatInventaire.formatType.fixedSize
        Else
          Formula.formatInvent = cFormatInventaire.formatType.separator
        End If
        Formula.fileMask = tbFileMask.Text
        Formula.posCode = CInt(tbPosCode.Value)
        Formula.sizeCode = CInt(tbSizeCode.Value)
        Formula.posQte = CInt(tbPosQte.Value)
        Formula.sizeQte = CInt(tbSizeQte.Value)
        ' A "|" separator is replaced by ";" in the text box itself, so the user sees the change.
        If tbSepChar.Text = "|" Then tbSepChar.Text = ";"

        ' CChar keeps only the first character of the text.
        Formula.sepChar = CChar(tbSepChar.Text)
        Return Formula.Format
      End Using
    End Get
  End Property

  ''' <summary>
  ''' Both radio handlers call this, so each panel is visible only while its option is checked.
  ''' </summary>
  Private Sub CheckedChanged()
    pnlFixedSize.Visible = rbFixedSize.Checked
    pnlSep.Visible = rbSeparator.Checked
  End Sub

  Private Sub rbFixedSize_CheckedChanged(sender As Object, e As EventArgs) Handles rbFixedSize.CheckedChanged
    CheckedChanged()
  End Sub

  Private Sub rbSeparator_CheckedChanged(sender As Object, e As EventArgs) Handles rbSeparator.CheckedChanged
    CheckedChanged()
  End Sub
End Class
