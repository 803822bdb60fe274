' Edits six contiguous discount brackets stored through a LINQ to SQL data context. Before the
' dialog appears, ReadData seeds default brackets if the table is empty, then shows each bracket's
' lower bound in its own text box. On validation, the six boxes are converted and UpdateBorne
' rewrites each bracket in its own context and commit. Upper bounds are never shown; they are
' derived from the next box.
Imports Syvoza.slConnect.defs


Public Class frmRepartBornesRemises
    Inherits slBase.frmBaseDlg

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Declared Overloads rather than Overrides, so the data is loaded only when the call is made
    ''' on a frmRepartBornesRemises reference.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        ReadData()
        Return MyBase.ShowDialog()
    End Function

#End Region

    Private Sub ReadData()
        Using dcBornes As New dcBornesDataContext(gDBConfigMgr.cxString)
            ' Seeding happens only on an empty table; if rows exist but one of ids 1–6 is missing,
            ' the First calls below throw InvalidOperationException.
            If dcBornes.BornesRemises.Count = 0 Then
                dcBornes.BornesRemises.InsertOnSubmit(New BornesRemise With {.id = 1, .valeurMin = 0, .valeurMax = 5})
                dcBornes.BornesRemises.InsertOnSubmit(New BornesRemise With {.id = 2, .valeurMin = 5, .valeurMax = 10})
                dcBornes.BornesRemises.InsertOnSubmit(New BornesRemise With {.id = 3, .valeurMin = 10, .valeurMax = 15})
                dcBornes.BornesRemises.InsertOnSubmit(New BornesRemise With {.id = 4, .valeurMin = 15, .valeurMax = 25})
                dcBornes.BornesRemises.InsertOnSubmit(New BornesRemise With {.id = 5, .valeurMin = 25, .valeurMax = 40})
                dcBornes.BornesRemises.InsertOnSubmit(New BornesRemise With {.id = 6, .valeurMin = 40, .valeurMax = 10000000})
                dcBornes.SubmitChanges()
            End If
            ' A null valeurMin makes .Value throw, so every seeded or saved row must keep a lower
            ' bound.
            TextBox1.Text = CStr(dcBornes.BornesRemises.Where(Function(b) b.id = 1).First.valeurMin.Value)
            TextBox2.Text = CStr(dcBornes.BornesRemises.Where(Function(b) b.id = 2).First.valeurMin.Value)
            TextBox3.Text = CStr(dcBornes.BornesRemises.Where(Function(b) b.id = 3).First.valeurMin.Value)
            TextBox4.Text = CStr(dcBornes.BornesRemises.Where(Function(b) b.id = 4).First.valeurMin.Value)
            TextBox5.Text = CStr(dcBornes.BornesRemises.Where(Function(b) b.id = 5).First.valeurMin.Value)
            TextBox6.Text = CStr(dcBornes.BornesRemises.Where(Function(b) b.id = 6).First.valeurMin.Value)
        End Using
    End Sub


    Private Sub btValid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btValid.Click
        ' Each bracket's upper bound is the next box's lower bound, so brackets stay contiguous
        ' (e.g. 5 and 10 give bracket 2 = 5–10). Every call commits on its own, so all boxes
        ' are converted before any bracket is saved.
        Dim v1, v2, v3, v4, v5, v6 As Integer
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
        UpdateBorne(1, v1, v2)
        UpdateBorne(2, v2, v3)
        UpdateBorne(3, v3, v4)
        UpdateBorne(4, v4, v5)
        UpdateBorne(5, v5, v6)
        ' The last bracket's upper bound is a constant rather than taken from a box.
        UpdateBorne(6, v6, 100000)
    End Sub

    Private Sub UpdateBorne(ByVal index As Integer, ByVal valeurMin As Integer, ByVal valeurMax As Integer)
        Using dcBornes As New dcBornesDataContext(gDBConfigMgr.cxString)
            ' Throws if no row carries this id, leaving later brackets unchanged while earlier
            ' ones are already committed.
            Dim b As BornesRemise = dcBornes.BornesRemises.First(Function(x) x.id = index)
            b.valeurMin = valeurMin
            b.valeurMax = valeurMax
            dcBornes.SubmitChanges()
        End Using
    End Sub
End Class
