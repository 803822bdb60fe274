' Imports a semicolon-separated file into one of the three alarm thresholds of the StockMag table.
' The OK click runs CheckUI first and calls StartImport only if it passes. StartImport builds a
' single UPDATE statement for the shops picked in gMagSelector. It then runs that statement once
' per file line, showing a status window until it finishes or fails.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports System.IO
Public Class frmImportSeuil

    Private Sub frmImportSeuil_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Swaps the designer control for a ucMagSel built from it, then re-adds it so it appears
        ' in the form.
        Me.Controls.Remove(Me.elemSel)
        Me.elemSel = New ucMagSel(Me.elemSel)
        Me.Controls.Add(Me.elemSel)
        Me.elemSel.InitSelectionMode()
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        If Me.CheckUI Then
            StartImport()
        End If

    End Sub
    Private Sub StartImport()
        Dim line As String()
        Dim SQLstr As String

        ' The threshold radio button only picks the column; {0} receives the value and {1}
        ' receives the article id at execution time.
        SQLstr = "UPDATE StockMag"
        If rbSeuil1.Checked Then
            SQLstr &= " SET alarm1={0}"
        ElseIf rbSeuil2.Checked Then
            SQLstr &= " SET alarm2={0}"
        ElseIf rbSeuil3.Checked Then
            SQLstr &= " SET alarm3={0}"
        End If

        Dim sep As Syvoza.slTools.cStringSeparator = New slTools.cStringSeparator(",")
        sep.AddElements(gMagSelector.SelectedElemListOfInt)
        ' The shop list is joined with commas into the statement itself, e.g. shops 3 and 7 give
        ' "idMag IN (3,7)".
        SQLstr &= " WHERE idArt = {1} And idMag IN (" & sep.Build & ")"
        Dim lineNr As Integer = 0
        Dim frm As New frmStatus

        frm.Show("Mise a jour des seuils ...")
        Using sr As New StreamReader(UcFileSelector1.FileName)
            Using dc As New dcStockDataContext(gDBConfigMgr.cxString)
                Do While Not sr.EndOfStream
                    lineNr += 1
                    line = sr.ReadLine.Split(";")
                    ' A blank line ends reading, so any lines after it are ignored.
                    If line.Length = 0 OrElse (line.Length = 1 AndAlso line(0).Length = 0) Then Exit Do
                    ' Each line must be "article;value", e.g. "123;5.5" sets the chosen alarm to
                    ' 5.5 for article 123 in the selected shops.
                    If line.Length <> 2 Then
                        frm.Hide()
                        SyvozaMessage.Show(String.Format("Erreur ligne {0}: ne contient pas deux valeurs", lineNr), "Erreur d'import")
                        Exit Sub
                    End If
                    Try
                        ' Each line is executed separately, so when a later line fails, the rows
                        ' updated by earlier lines stay updated.
                        dc.ExecuteCommand(SQLstr, line(1), line(0))
                    Catch ex As Exception
                        frm.Hide()
                        SyvozaMessage.Show(String.Format("Erreur ligne {0}: {1}", lineNr, ex), "Erreur d'import")
                        Exit Sub
                    End Try
                Loop
            End Using
        End Using
        frm.Hide()
        Call SyvozaMessage.Show("Opération effectuée", String.Format("{0} lignes importées", lineNr), "Import seuils")
    End Sub

    Private Function CheckUI() As Boolean
        ' At least one threshold and a file name are required before StartImport may run.
        If (Not Me.rbSeuil1.Checked) And (Not Me.rbSeuil2.Checked) And (Not Me.rbSeuil3.Checked) Then
            Call SyvozaMessage.Show("Veuillez choisir un seuil", "Import seuils")
            Return False
        End If
        If Me.UcFileSelector1.FileName.Length = 0 Then
            Call SyvozaMessage.Show("Veuillez choisir un fichier d'import", "Import seuils")
            Return False
        End If
        Return True
    End Function
End Class
