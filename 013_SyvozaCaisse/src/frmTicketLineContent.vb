' Lets the user pick which fields appear on a ticket line and converts between a compact code
' string and that choice. Each field check box's CheckedChanged handler adds or removes the
' field's label text in lblSample, which acts as the shared state. ConfigString rebuilds the code
' from the first letter of each word in lblSample, so the code's letters follow the order the
' boxes were checked. ShowDialog(String) sets the boxes from an existing code before the form is
' shown.
Imports Syvoza.slCommun
Imports Syvoza.slCaisse

Public Class frmTicketLineContent

    Public Sub New()
        InitializeComponent()
        lblSample.Text = ""
    End Sub

    ''' <summary>
    ''' Boxes must be set before the base ShowDialog, because their change events fill lblSample
    ''' when the form opens.
    ''' </summary>
    Overloads Function ShowDialog(ByVal currentConfigStr As String) As DialogResult
        TransformConfigString(currentConfigStr)
        Return MyBase.ShowDialog()
    End Function

    ReadOnly Property ConfigString() As String
        Get
            ' An empty sample gives an empty code, which TransformConfigString maps back to
            ' chkAucun.
            If lblSample.Text.Length = 0 Then
                Return ""
            Else
                Dim str As String
                Dim result As String = ""

                ' The trailing space left by ProcessSample is trimmed so the split yields no empty
                ' word; for example "Taille couleur " gives "Tc".
                For Each str In lblSample.Text.Trim.Split(" "c)
                    result = result & str(0)
                Next
                Return result
            End If
        End Get
    End Property

    ReadOnly Property ReadableString() As String
        Get
            Return lblSample.Text
        End Get
    End Property

    Public Function TransformConfigString(ByVal value As String) As String
        ' Matching is case-sensitive, so "C" and "c" pick different boxes; letters without a case
        ' are skipped. Setting Checked on a box that is already checked raises no CheckedChanged
        ' event, so a repeated letter adds no second word.
        If value.Length = 0 Then
            chkAucun.Checked = True
        Else
            For Each car As Char In value
                Select Case car
                    Case "N"c
                        chkNumber.Checked = True
                    Case "M"c
                        chkModel.Checked = True
                    Case "C"c
                        chkCateg.Checked = True
                    Case "S"c
                        chkScat.Checked = True
                    Case "F"c
                        chkFourn.Checked = True
                    Case "c"c
                        chkCoul.Checked = True
                    Case "T"c
                        chkTail.Checked = True
                End Select
            Next
        End If
        ' This is the label text as filled in by the check box events fired above.
        Return lblSample.Text
    End Function

    Private Sub chkAucun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAucun.CheckedChanged
        ' Each unchecked box fires its own handler and removes its word; the label is then cleared
        ' in any case.
        If chkAucun.Checked Then
            chkCateg.Checked = False
            chkScat.Checked = False
            chkModel.Checked = False
            chkNumber.Checked = False
            chkFourn.Checked = False
            chkCoul.Checked = False
            chkTail.Checked = False
            lblSample.Text = ""
        End If

        ' The field boxes can be changed only while chkAucun is unchecked.
        chkModel.Enabled = Not chkAucun.Checked
        chkCateg.Enabled = Not chkAucun.Checked
        chkScat.Enabled = Not chkAucun.Checked
        chkNumber.Enabled = Not chkAucun.Checked
        chkFourn.Enabled = Not chkAucun.Checked
        chkCoul.Enabled = Not chkAucun.Checked
        chkTail.Enabled = Not chkAucun.Checked

    End Sub

    Private Sub ProcessSample(ByVal str As String, ByVal ctrl As CheckBox)
        If ctrl.Checked Then
            lblSample.Text &= str & " "
        Else
            ' Every occurrence of the word and its trailing space is removed, wherever it sits in
            ' the label.
            lblSample.Text = lblSample.Text.Replace(str & " ", "")
        End If
    End Sub

    Private Sub chkNumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumber.CheckedChanged
        ProcessSample(My.Resources.TxtNumero, CType(sender, CheckBox))
    End Sub
    Private Sub chkModel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkModel.CheckedChanged
        ProcessSample(My.Resources.TxtModele, CType(sender, CheckBox))
    End Sub
    Private Sub chkCateg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCateg.CheckedChanged
        ProcessSample(My.Resources.TxtCategorie, CType(sender, CheckBox))
    End Sub
    Private Sub chkScat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScat.CheckedChanged
        ProcessSample(My.Resources.TxtSousCategorie, CType(sender, CheckBox))
    End Sub
    Private Sub chkFourn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFourn.CheckedChanged
        ProcessSample("Fournisseur", CType(sender, CheckBox))
    End Sub
    Private Sub chkCoul_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCoul.CheckedChanged
        ProcessSample("couleur", CType(sender, CheckBox))
    End Sub
    Private Sub chkTail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTail.CheckedChanged
        ProcessSample("Taille", CType(sender, CheckBox))
    End Sub
End Class
