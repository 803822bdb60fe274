Imports System.IO

''' <summary>
''' Special articles of the till: services (repairs, alterations) sold on a ticket and closed
''' (handed back) later. Offline, the closings wait in Data\ClotureService.dat.
''' </summary>
Public Class cArticleSpecialMgr

    Private Shared ReadOnly Property ClotureFile As String
        Get
            Return Path.Combine(LocalDataPath, "ClotureService.dat")
        End Get
    End Property

    ''' <summary>Closes a service (offline: keeps it for the next start connected).</summary>
    Public Sub ClotureService(ByVal idService As Integer, ByVal closed As Boolean)
        If slConnect.defs.gTxMgr.isConnected Then
            WriteCloture(idService, closed)
        Else
            Directory.CreateDirectory(LocalDataPath)
            File.AppendAllText(ClotureFile, String.Format("{0};{1}{2}", idService, If(closed, 1, 0), vbCrLf))
        End If
    End Sub

    Private Shared Sub WriteCloture(ByVal idService As Integer, ByVal closed As Boolean)
        Using pe As New slConnect.cProcExec("ClotureService")
            pe.AddParam("idService", idService)
            pe.AddParam("closed", closed)
            pe.Exec()
        End Using
    End Sub

    Public Shared Sub SaveLocalClotureDataToDB()
        If Not File.Exists(ClotureFile) Then Exit Sub
        For Each line As String In File.ReadAllLines(ClotureFile)
            Dim p() As String = line.Split(";"c)
            If p.Length = 2 Then WriteCloture(CInt(p(0)), p(1) = "1")
        Next
        File.Delete(ClotureFile)
    End Sub

End Class

''' <summary>Tax-free sales: the ticket gets its tax-free option bit (1).</summary>
Public Class cDetaxeMgr

    Public Sub ProcessDetaxe(ByVal idTicket As Integer, ByVal ask As Boolean)
        If idTicket <= 0 Then Exit Sub
        If ask AndAlso SyvozaMessage.Show("Cette vente est-elle une vente en détaxe ?", "Détaxe", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim t As Ticket = dc.Tickets.FirstOrDefault(Function(x) x.id = idTicket)
            If t Is Nothing Then Exit Sub
            t.optionTicket = If(t.optionTicket, 0) Or 1
            dc.SubmitChanges()
        End Using
    End Sub

End Class
