Imports Syvoza.slConnect
Imports Syvoza.slTools

''' <summary>
''' Stock-threshold entry (back office cmd_StockSeuilSaisie). A code (article id or EAN) gives
''' its model, whose thresholds per colour/size/store are edited in frmSeuilConsult (saved by
''' UpdateSeuilArt); frmModifSeuils sets one value on thresholds 1-3 of every article of the
''' model at once, the clearing button empties one level everywhere (CleanSeuil), and the
''' import reads a file of "code;quantity" lines (frmImportSeuil).
''' </summary>
Public Class frmSeuilSaisie
    Inherits Syvoza.slBase.frmBaseDlg

    Friend WithEvents lblCode As New Label With {.Name = "lblCode", .Text = "Code article :", .Location = New Point(12, 15), .Size = New Size(90, 20)}
    Friend WithEvents tbCode As New TextBox With {.Name = "tbCode", .Location = New Point(105, 12), .Size = New Size(170, 20), .TabIndex = 0}
    Friend WithEvents btSaisie As New Button With {.Name = "btSaisie", .Text = "Saisir les seuils", .Location = New Point(285, 10), .Size = New Size(140, 24), .TabIndex = 1}
    Friend WithEvents btModif As New Button With {.Name = "btModif", .Text = "Modifier en série", .Location = New Point(12, 45), .Size = New Size(135, 24), .TabIndex = 2}
    Friend WithEvents btClean As New Button With {.Name = "btClean", .Text = "Effacer un niveau", .Location = New Point(150, 45), .Size = New Size(135, 24), .TabIndex = 3}
    Friend WithEvents btImport As New Button With {.Name = "btImport", .Text = "Importer", .Location = New Point(290, 45), .Size = New Size(135, 24), .TabIndex = 4}
    Friend WithEvents lblInfo As New Label With {.Name = "lblInfo", .Location = New Point(12, 80), .Size = New Size(413, 20)}
    Friend WithEvents btClose As New Button With {.Name = "btClose", .Text = "Fermer", .Location = New Point(335, 108), .Size = New Size(90, 24), .TabIndex = 5, .DialogResult = DialogResult.Cancel}

    Private idMod As Integer = -1
    Private idArt As Long

    Public Sub New()
        MyBase.New()
        Me.Name = "frmSeuilSaisie"
        Me.Text = "Saisie des seuils de stock"
        Me.ClientSize = New Size(440, 145)
        Me.Controls.AddRange(New Control() {lblCode, tbCode, btSaisie, btModif, btClean, btImport, lblInfo, btClose})
        Me.AcceptButton = btSaisie
        Me.CancelButton = btClose
        Me.SetIcon(My.Resources.StockSeuil_16)
    End Sub

    ''' <summary>
    ''' Looks the code up (article id, else EAN) among the visible articles; False and a message
    ''' when it is unknown.
    ''' </summary>
    Private Function FindModel() As Boolean
        Dim code As String = tbCode.Text.Trim
        If code.Length = 0 Then
            lblInfo.Text = "Code invalide"
            Return False
        End If
        Using proc As New cProcExec("GetModFromArtVisible")
            If code.Length < 13 AndAlso cTools.IsInteger(code) Then
                proc.AddParam("idArt", CLng(code), ParameterDirection.InputOutput)
                proc.AddParam("codeEAN", "", ParameterDirection.InputOutput)
            Else
                proc.AddParam("idArt", -1L, ParameterDirection.InputOutput)
                proc.AddParam("codeEAN", code, ParameterDirection.InputOutput)
            End If
            proc.AddParam("idMod", 0, ParameterDirection.Output)
            proc.AddParam("idCoul", 0, ParameterDirection.Output)
            proc.AddParam("idTail", 0, ParameterDirection.Output)
            proc.AddParam("idLong", 0, ParameterDirection.Output)
            proc.Exec()
            idMod = proc.IntParamValue("idMod")
            If idMod = -1 Then
                lblInfo.Text = "Code inexistant"
                Return False
            End If
            idArt = proc.LngParamValue("idArt")
            lblInfo.Text = ""
            Return True
        End Using
    End Function

    Private Sub btSaisie_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSaisie.Click
        If Not FindModel() Then Return
        Using frm As New frmSeuilConsult
            frm.Level = 1
            frm.ModeVisu = Syvoza.slBase.ModeVisualisation.edit
            frm.SetModelData(idMod)
            frm.ShowDialog(True)
        End Using
    End Sub

    ''' <summary>
    ''' One value on the checked thresholds (CodeSeuil: 013 = levels 1 and 3) of every article of
    ''' the model, in every store.
    ''' </summary>
    Private Sub btModif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btModif.Click
        If Not FindModel() Then Return
        Using frm As New frmModifSeuils
            If frm.ShowDialog(False, 0) <> DialogResult.OK Then Return
            Dim levels As String = CStr(frm.CodeSeuil)
            Dim n As Integer = SetModelThresholds(idMod, levels.Contains("1"), levels.Contains("2"), levels.Contains("3"), CDec(frm.ValueSeuil))
            lblInfo.Text = String.Format("{0} seuil(s) modifié(s)", n)
        End Using
    End Sub

    ''' <summary>
    ''' Sets the chosen thresholds of all the articles of a model in every store; returns the
    ''' number of stock rows changed.
    ''' </summary>
    Friend Shared Function SetModelThresholds(ByVal idMod As Integer, ByVal level1 As Boolean, ByVal level2 As Boolean, ByVal level3 As Boolean, ByVal value As Decimal) As Integer
        Using ctx As New dcStockDataContext(gDBConfigMgr.cxString)
            Return ctx.ExecuteCommand("UPDATE StockMag SET alarm1 = CASE WHEN {1} = 1 THEN {4} ELSE alarm1 END, " &
                "alarm2 = CASE WHEN {2} = 1 THEN {4} ELSE alarm2 END, alarm3 = CASE WHEN {3} = 1 THEN {4} ELSE alarm3 END " &
                "WHERE idArt IN (SELECT id FROM Article WHERE idMod = {0})",
                idMod, If(level1, 1, 0), If(level2, 1, 0), If(level3, 1, 0), value)
        End Using
    End Function

    Private Sub btClean_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClean.Click
        Using frm As New frmSeuilSelectLevel
            If frm.ShowDialog() <> DialogResult.OK Then Return
            If SyvozaMessage.Show(String.Format("Effacer le seuil {0} de tous les articles ?", frm.Level), "Seuils", SyvozaMessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            Using proc As New cProcExec("CleanSeuil")
                proc.AddParam("level", frm.Level)
                proc.Exec()
            End Using
            lblInfo.Text = String.Format("Seuil {0} effacé", frm.Level)
        End Using
    End Sub

    Private Sub btImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btImport.Click
        Using frm As New frmImportSeuil
            frm.ShowDialog()
        End Using
    End Sub
End Class
