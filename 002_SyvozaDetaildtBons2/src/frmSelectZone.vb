Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.Detail.dtCateg

''' <summary>
''' Choice of the transport zone of a client delivery note among the zones of the carriers'
''' price grids (dtCateg transport manager); SelectedZone is Nothing for no zone.
''' </summary>
Public Class frmSelectZone
    Inherits frmBaseDlg

    Private lblZone As New Label With {.Text = "Zone de transport :", .Location = New Point(12, 15), .AutoSize = True}
    Private cbZone As New ComboBox With {.Location = New Point(130, 12), .Size = New Size(280, 21), .DropDownStyle = ComboBoxStyle.DropDownList, .Name = "cbZone"}
    Private btOK As New Button With {.Text = "OK", .Location = New Point(254, 48), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private btCancel As New Button With {.Text = "Annuler", .Location = New Point(335, 48), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' The ID 0 belongs to "(aucune)" and returns Nothing, as does no selection.
    ''' </summary>
    Public ReadOnly Property SelectedZone As Integer?
        Get
            Dim it = TryCast(cbZone.SelectedItem, ListItem)
            If it Is Nothing OrElse it.ID = 0 Then Return Nothing
            Return it.ID
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.Text = "Zone de transport"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' The height fits the buttons, whose bottom edge is at 48 + 25 = 73, plus a 12 margin.
        Me.ClientSize = New Size(422, 85)
        Me.Controls.AddRange({lblZone, cbZone, btOK, btCancel})
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
    End Sub

    Public Overloads Function ShowDialog(ByVal idZone As Integer?) As DialogResult
        ' The list is rebuilt on each call with "(aucune)" first and selected, so an idZone that
        ' is Nothing or unknown leaves no zone chosen.
        cbZone.Items.Clear()
        cbZone.Items.Add(New ListItem("(aucune)", 0))
        cbZone.SelectedIndex = 0
        Dim tm = dtCateg.defs.gTransportManager
        ' The list walks each carrier, then each of its price grids, then each zone, and shows
        ' them as "carrier - grid - zone".
        For Each t In tm.GetTransporteurList()
            For Each g In tm.GetTarifsTransporteur(t.Key)
                For Each z In tm.GetZonesTarif(g.id)
                    Dim i = cbZone.Items.Add(New ListItem(String.Format("{0} - {1} - {2}", t.Value, g.Nom, z.Nom), z.id))
                    ' When the same zone id appears under several grids, the last match stays
                    ' selected.
                    If idZone.HasValue AndAlso idZone.Value = z.id Then cbZone.SelectedIndex = i
                Next
            Next
        Next
        Return ShowDialog()
    End Function
End Class
