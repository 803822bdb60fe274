' Lets the user edit six contiguous value ranges stored in the Bornes table. Before the dialog
' opens, ReadData seeds six default ranges if the table is empty and then shows each range's lower
' bound in a text box. On validation, the six boxes are parsed. Each range then gets its box's
' value as its minimum and the next box's value as its maximum, and is saved row by row.
Imports Syvoza.slBase
Imports Syvoza.slConnect

Public Class frmRepartBornes
    Inherits frmBaseDlg

    ''' <summary>
    ''' Shadows rather than Overrides, so data is loaded before display only when the call goes
    ''' through a frmRepartBornes reference.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        ReadData()
        Return MyBase.ShowDialog()
    End Function

    Private Sub ReadData()
        Using dc As New dcBornesDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Seeding happens only on an empty table, giving ranges 0–10, 10–20 and so on up to
            ' 50–10000000.
            If dc.Bornes.Count = 0 Then
                dc.Bornes.InsertOnSubmit(New Borne() With {.id = 1, .valeurMin = 0, .valeurMax = 10})
                dc.Bornes.InsertOnSubmit(New Borne() With {.id = 2, .valeurMin = 10, .valeurMax = 20})
                dc.Bornes.InsertOnSubmit(New Borne() With {.id = 3, .valeurMin = 20, .valeurMax = 30})
                dc.Bornes.InsertOnSubmit(New Borne() With {.id = 4, .valeurMin = 30, .valeurMax = 40})
                dc.Bornes.InsertOnSubmit(New Borne() With {.id = 5, .valeurMin = 40, .valeurMax = 50})
                dc.Bornes.InsertOnSubmit(New Borne() With {.id = 6, .valeurMin = 50, .valeurMax = 10000000})
                dc.SubmitChanges()
            End If

            ' Only lower bounds are shown, because upper bounds are rebuilt from the next box when
            ' the user validates.
            TextBox1.Text = dc.Bornes.Where(Function(b) b.id = 1).First.valeurMin.Value
            TextBox2.Text = dc.Bornes.Where(Function(b) b.id = 2).First.valeurMin.Value
            TextBox3.Text = dc.Bornes.Where(Function(b) b.id = 3).First.valeurMin.Value
            TextBox4.Text = dc.Bornes.Where(Function(b) b.id = 4).First.valeurMin.Value
            TextBox5.Text = dc.Bornes.Where(Function(b) b.id = 5).First.valeurMin.Value
            TextBox6.Text = dc.Bornes.Where(Function(b) b.id = 6).First.valeurMin.Value
        End Using
    End Sub

    Private Sub btValid_Click(sender As Object, e As EventArgs) Handles btValid.Click
        Dim v1, v2, v3, v4, v5, v6 As Integer
        ' Any non-numeric or out-of-range entry leaves the sub before any row is written.
        Try
            v1 = CInt(TextBox1.Text)
            v2 = CInt(TextBox2.Text)
            v3 = CInt(TextBox3.Text)
            v4 = CInt(TextBox4.Text)
            v5 = CInt(TextBox5.Text)
            v6 = CInt(TextBox6.Text)
        Catch ex As InvalidCastException
            Exit Sub
        Catch ex As OverflowException
            Exit Sub
        End Try
        ' For example, boxes 0 and 15 make row 1 span 0–15, and row 2 then starts at 15.
        UpdateBorne(1, v1, v2)
        UpdateBorne(2, v2, v3)
        UpdateBorne(3, v3, v4)
        UpdateBorne(4, v4, v5)
        UpdateBorne(5, v5, v6)
        UpdateBorne(6, v6, 10000000)
    End Sub

    Private Sub UpdateBorne(index As Integer, valeurMin As Integer, valeurMax As Integer)
        Using dc As New dcBornesDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' First throws if no row has this id.
            Dim b = dc.Bornes.Where(Function(x) x.id = index).First

            b.valeurMin = valeurMin
            b.valeurMax = valeurMax
            dc.SubmitChanges()
        End Using
    End Sub
End Class
