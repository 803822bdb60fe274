Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmOrderMag

    Private Sub frmOrderMag_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        slCommun.SqlUtils.FillListBox(lstMag, "SELECT FournMag.id, FournMag.raison_sociale FROM FournMag LEFT OUTER JOIN MagOrder ON FournMag.id = MagOrder.idMag WHERE(FournMag.type = 2) ORDER BY MagOrder.rang, FournMag.raison_sociale")
    End Sub

#Region "Privates Subs and function"

    ''' <summary>
    ''' Moves the selected entry one place up by removing it and reinserting it one index lower,
    ''' then reselects it so repeated clicks keep moving the same entry; for example index 2 goes to
    ''' 1, and nothing happens with no selection or at index 0.
    ''' </summary>
    Private Sub MoveMagUp()
        Dim index As Integer
        Dim li As ListItem

        If lstMag.SelectedIndex >= 0 Then
            index = lstMag.SelectedIndex
            If index = 0 Then
                Exit Sub
            End If

            li = lstMag.SelectedItem
            lstMag.Items.RemoveAt(index)
            lstMag.Items.Insert(index - 1, li)
            lstMag.SelectedIndex = index - 1
        End If
    End Sub

    ''' <summary>
    ''' Mirror of MoveMagUp: moves the selected entry one index down, and exits on the last index so
    ''' the insert never goes past the end.
    ''' </summary>
    Private Sub MoveMagDown()
        Dim index As Integer
        Dim li As ListItem

        If lstMag.SelectedIndex >= 0 Then
            index = lstMag.SelectedIndex
            If index = lstMag.Items.Count - 1 Then
                Exit Sub
            End If

            li = lstMag.SelectedItem
            lstMag.Items.RemoveAt(index)
            lstMag.Items.Insert(index + 1, li)
            lstMag.SelectedIndex = index + 1
        End If
    End Sub

    Private Sub SaveData()
        Dim li As ListItem
        Dim rank As Integer = 1

        ' Writes the current list order as ranks starting at 1, so three entries get 1, 2 and 3;
        ' an empty list executes nothing.
        Using proc As New cProcExec("ChangeMagOrder")
            ' Parameters are added once with placeholder values, then only their values change per
            ' item before each Exec.
            proc.AddParam("idMag", 0)
            proc.AddParam("rang", 0)

            For Each li In lstMag.Items
                proc.ChangeParamValue("idMag", li.ID)
                proc.ChangeParamValue("rang", rank)
                proc.Exec()
                rank = rank + 1
            Next
        End Using
    End Sub
#End Region

#Region "Events for Buttons"

    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        ' Up and Down reorder only the on-screen list; only OK stores the order.
        SaveData()
    End Sub

    Private Sub btUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUp.Click
        MoveMagUp()
    End Sub

    Private Sub btDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDown.Click
        MoveMagDown()
    End Sub

#End Region
End Class
