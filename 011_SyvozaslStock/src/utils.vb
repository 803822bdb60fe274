Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public NotInheritable Class Utils

    ''' <summary>
    ''' Only shared members; no instances.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns False only when the code is invalid, after showing a message. Pass idArt -1 to take
    ''' the article from the procedure's output. selectedArt 0 opens the view in sale mode. On OK,
    ''' selectedArt receives the chosen article; the default -1 discards it.
    ''' </summary>
    Public Shared Function DisplayStockArt(ByVal idArt As Long, Optional ByRef selectedArt As Long = -1) As Boolean
        Dim idMod As Integer

        Using infoProc As New cProcExec("GetModFromArtVisible")
            infoProc.AddParam("idArt", idArt, ParameterDirection.InputOutput)
            infoProc.AddParam("codeEAN", "", 15, ParameterDirection.InputOutput)
            infoProc.AddParam("idMod", 0, ParameterDirection.Output)
            infoProc.AddParam("idCoul", 0, ParameterDirection.Output)
            infoProc.AddParam("idTail", 0, ParameterDirection.Output)
            infoProc.AddParam("idLong", 0, ParameterDirection.Output)
            infoProc.Exec()
            idMod = infoProc.IntParamValue("idMod")

            If idMod = -1 Then
                SyvozaMessage.Show(My.Resources.ErrorLeCodeEstInvalide, My.Resources.TitleErreurDeSaisie)
                Return False
            End If

            If idArt = -1 Then
                idArt = infoProc.LngParamValue("idArt")
            End If

            Using fModDisplay As New frmStockConsult
              If selectedArt = 0 Then
                fModDisplay.ModeVente = True
              End If
                ' Output values are read while infoProc is still open.
                fModDisplay.SetModelData(idMod, idArt, infoProc.IntParamValue("idCoul"), infoProc.IntParamValue("idTail"), infoProc.IntParamValue("idLong"))
                If fModDisplay.ShowDialog(True) = System.Windows.Forms.DialogResult.OK Then
                    selectedArt = fModDisplay.SelectedArtCode
                End If
            End Using
        End Using

        Return True
    End Function

    ''' <summary>
    ''' The returned id comes from the procedure's InputOutput idArt, so it can differ from the id
    ''' GetIdArtFromCode returned. The message is shown only when displayMessage is True.
    ''' </summary>
    Public Shared Function CheckCode(ByVal codeB As String, Optional ByVal displayMessage As Boolean = True) As Long
        ' Return code_article.id from code_barre
        ' idArt = -1 if error

        Dim codeEan As String = Nothing

        Dim idArt As Long = slCommun.Utils.GetIdArtFromCode(codeB, codeEan)
        Dim idMod As Integer

        Using infoProc As New cProcExec("GetModFromArtVisible")
            infoProc.AddParam("idArt", idArt, ParameterDirection.InputOutput)
            ' The EAN parameter is sized to 15 characters.
            infoProc.AddParam("codeEAN", codeEan, 15, ParameterDirection.InputOutput)
            infoProc.AddParam("idMod", 0, ParameterDirection.Output)
            infoProc.AddParam("idCoul", 0, ParameterDirection.Output)
            infoProc.AddParam("idTail", 0, ParameterDirection.Output)
            infoProc.AddParam("idLong", 0, ParameterDirection.Output)
            infoProc.Exec()
            idMod = infoProc.IntParamValue("idMod")

            If idMod = -1 Then
                If displayMessage Then
                    SyvozaMessage.Show(My.Resources.ErrorLeCodeEstInvalide, My.Resources.TitleErreurDeSaisie)
                End If
                Return -1
            Else
                Return infoProc.LngParamValue("idArt")
            End If

        End Using
    End Function


    ''' <summary>
    ''' Writes "code;quantity" lines of a grid in the workstation's scanner (PHL) file layout: the rows
    ''' firstRow to lastRow, only those whose checkCol box is ticked (checkCol -1: every row), rows with
    ''' the same article summed. With no file name the file is asked for. skipZero leaves out
    ''' quantities of 0; showMessage tells how many lines were written.
    ''' </summary>
    Public Shared Sub ExportToPHL(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal firstRow As Integer, ByVal lastRow As Integer,
                                  ByVal idArtCol As Integer, ByVal qttCol As Integer, Optional ByVal fileName As String = Nothing,
                                  Optional ByVal checkCol As Integer = 0, Optional ByVal skipZero As Boolean = True,
                                  Optional ByVal showMessage As Boolean = True)
        Dim artTable As New SortedList
        For r As Integer = firstRow To lastRow
            If fg.Rows(r).IsNode OrElse fg.Item(r, idArtCol) Is Nothing OrElse IsDBNull(fg.Item(r, idArtCol)) Then Continue For
            If checkCol >= 0 AndAlso Not CBool(If(fg.Item(r, checkCol), False)) Then Continue For
            Dim idArt As Long = CLng(fg.Item(r, idArtCol))
            Dim qtt As Decimal = If(fg.Item(r, qttCol) Is Nothing OrElse IsDBNull(fg.Item(r, qttCol)), 0D, CDec(fg.Item(r, qttCol)))
            If skipZero AndAlso qtt = 0 Then Continue For
            If artTable.ContainsKey(idArt) Then
                artTable(idArt) = CDec(artTable(idArt)) + qtt
            Else
                artTable.Add(idArt, qtt)
            End If
        Next

        Using o As New slCommun.cFormatInventaire
            If slBase.defs.MyPoste.FormatInventaire = "" Then
                o.Initialize(slCommun.defs.gGlobalOptions.FormatInventaire)
            Else
                o.Initialize(slBase.defs.MyPoste.FormatInventaire)
            End If
            If fileName Is Nothing Then fileName = o.SelectSaveFile()
            If fileName Is Nothing Then Return
            Try
                Using sw As New IO.StreamWriter(fileName, False)
                    For Each c As Long In artTable.Keys
                        sw.WriteLine(o.FormatLine(c, CDec(artTable(c))))
                    Next
                End Using
            Catch ex As Exception
                SyvozaMessage.Show("Erreur d'écriture du fichier. Vérifiez que le fichier n'est pas ouvert dans une autre application.", ex.Message, "Exportation", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        End Using
        If showMessage Then
            SyvozaMessage.Show(String.Format("{0} article(s) exporté(s).", artTable.Count), "Exportation")
        End If
    End Sub

End Class

Public Class PrintStockOpt
    Inherits cPrinterOpt

    Public expandMag As Boolean
    Public expandModel As Boolean

End Class
