' Edits six hourly bands stored as BornesHoraires rows with ids 1 to 6, each holding a min and max
' hour. ShowDialog loads the rows before showing the form, seeding six default bands (0-10, 10-12,
' 12-14, 14-16, 16-18, 18-24) when the table is empty, and puts each band's lower bound in its own
' text box. On validation, each box becomes its band's min and the next box its max, with the last
' band ending at 24. Invalid input keeps the dialog open.
Option Strict Off
Option Explicit On
Imports System.Linq
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools

Public Class frmRepartBornesHoraires

#Region "Methods : Interface Publique"
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        ' The boxes are filled here, before the base dialog displays the form.
        Me.ReadData()

        Return MyBase.ShowDialog
    End Function
#End Region

#Region "Methods : Interface Privée"
    Private Sub ReadData()
        Using _dc As New dcBornesDataContext(gDBConfigMgr.cxString)
            ' Seeding happens only when the table has no rows at all; if rows exist but one of ids
            ' 1 to 6 is absent, First below throws.
            If _dc.BornesHoraires.Count = 0 Then
                _dc.BornesHoraires.InsertOnSubmit(New BornesHoraire With {.id = 1, .valeurMin = 0, .valeurMax = 10})
                _dc.BornesHoraires.InsertOnSubmit(New BornesHoraire With {.id = 2, .valeurMin = 10, .valeurMax = 12})
                _dc.BornesHoraires.InsertOnSubmit(New BornesHoraire With {.id = 3, .valeurMin = 12, .valeurMax = 14})
                _dc.BornesHoraires.InsertOnSubmit(New BornesHoraire With {.id = 4, .valeurMin = 14, .valeurMax = 16})
                _dc.BornesHoraires.InsertOnSubmit(New BornesHoraire With {.id = 5, .valeurMin = 16, .valeurMax = 18})
                _dc.BornesHoraires.InsertOnSubmit(New BornesHoraire With {.id = 6, .valeurMin = 18, .valeurMax = 24})
                _dc.SubmitChanges()
            End If
            ' Only lower bounds are shown, since each band's max is the next band's min. Option
            ' Strict Off lets the integer convert to text implicitly.
            Me.TextBox1.Text = _dc.BornesHoraires.Where(Function(b) b.id = 1).First().valeurMin
            Me.TextBox2.Text = _dc.BornesHoraires.Where(Function(b) b.id = 2).First().valeurMin
            Me.TextBox3.Text = _dc.BornesHoraires.Where(Function(b) b.id = 3).First().valeurMin
            Me.TextBox4.Text = _dc.BornesHoraires.Where(Function(b) b.id = 4).First().valeurMin
            Me.TextBox5.Text = _dc.BornesHoraires.Where(Function(b) b.id = 5).First().valeurMin
            Me.TextBox6.Text = _dc.BornesHoraires.Where(Function(b) b.id = 6).First().valeurMin
        End Using
    End Sub
#End Region

#Region "Methods : Interface Privée : EventHandler"
    Private Sub btValid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btValid.Click
        ' No band is written unless all six entries are integers in ascending order between 0 and 24.
        If (cTools.IsInteger(Me.TextBox1.Text) AndAlso cTools.IsInteger(Me.TextBox2.Text) AndAlso cTools.IsInteger(Me.TextBox3.Text) AndAlso cTools.IsInteger(Me.TextBox4.Text) AndAlso cTools.IsInteger(Me.TextBox5.Text) AndAlso cTools.IsInteger(Me.TextBox6.Text) AndAlso CInt(Me.TextBox1.Text) >= 0 AndAlso CInt(Me.TextBox1.Text) <= CInt(Me.TextBox2.Text) AndAlso CInt(Me.TextBox2.Text) <= CInt(Me.TextBox3.Text) AndAlso CInt(Me.TextBox3.Text) <= CInt(Me.TextBox4.Text) AndAlso CInt(Me.TextBox4.Text) <= CInt(Me.TextBox5.Text) AndAlso CInt(Me.TextBox5.Text) <= CInt(Me.TextBox6.Text) AndAlso CInt(Me.TextBox6.Text) <= 24) Then
            ' Entries 0, 8, 12, 14, 16, 20 give bands 0-8, 8-12, 12-14, 14-16, 16-20 and 20-24.
            Me.UpdateBorne(1, CInt(Me.TextBox1.Text), CInt(Me.TextBox2.Text))
            Me.UpdateBorne(2, CInt(Me.TextBox2.Text), CInt(Me.TextBox3.Text))
            Me.UpdateBorne(3, CInt(Me.TextBox3.Text), CInt(Me.TextBox4.Text))
            Me.UpdateBorne(4, CInt(Me.TextBox4.Text), CInt(Me.TextBox5.Text))
            Me.UpdateBorne(5, CInt(Me.TextBox5.Text), CInt(Me.TextBox6.Text))
            Me.UpdateBorne(6, CInt(Me.TextBox6.Text), 24)
        Else
            SyvozaMessage.Show(My.Resources.LesBornesDoiventÊtreDesValeursDHeuresValidesEntre0Et24, My.Resources.ErreurDeSaisie)
            ' Resetting the result to None keeps the form open so the user can correct the
            ' entries.
            Me.DialogResult = DialogResult.None
        End If
    End Sub
#End Region

#Region "Methods : Interface Privée"
    ''' <summary>
    ''' Each call uses its own data context and submission, so the six updates are saved one band at
    ''' a time.
    ''' </summary>
    Private Sub UpdateBorne(ByVal index As Integer, ByVal valeurMin As Integer, ByVal valeurMax As Integer)
        Using _dc As New dcBornesDataContext(gDBConfigMgr.cxString)
            Dim _b As BornesHoraire = _dc.BornesHoraires.Where(Function(x As BornesHoraire) x.id = index).First()
            _b.valeurMin = valeurMin
            _b.valeurMax = valeurMax
            _dc.SubmitChanges()
        End Using
    End Sub
#End Region

End Class
