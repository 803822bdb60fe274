' Article lookup helpers built on the GetModFromArtVisible procedure. The procedure resolves an
' article into idMod plus idCoul, idTail and idLong, and reports idMod -1 for an invalid code.
' DisplayStockArt uses the result to open frmStockConsult on that model. CheckCode turns a scanned
' code into an article id. PrintStockOpt adds two flags to the printer options.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public NotInheritable Class Utils

    ''' <summary>
    ''' Private constructor: the class only carries shared functions.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Passing selectedArt = 0 opens the consultation in sale mode. If the user confirms with OK,
    ''' it receives the chosen article code. Returns False only for an invalid code; otherwise True,
    ''' whether or not anything was selected.
    ''' </summary>
    Public Shared Function DisplayStockArt(ByVal idArt As Long, Optional ByRef selectedArt As Long = -1) As Boolean
        Dim idMod As Integer

        Using infoProc As New cProcExec("GetModFromArtVisible")
            infoProc.AddParam("idArt", idArt, ParameterDirection.InputOutput)
            ' The EAN is sent empty, so the lookup relies on idArt. When idArt is -1 on entry, the
            ' procedure's returned id replaces it below.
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
                ' The article and its variant ids from the procedure preselect the matching entry
                ' in the model display.
                fModDisplay.SetModelData(idMod, idArt, infoProc.IntParamValue("idCoul"), infoProc.IntParamValue("idTail"), infoProc.IntParamValue("idLong"))
                If fModDisplay.ShowDialog(True) = System.Windows.Forms.DialogResult.OK Then
                    selectedArt = fModDisplay.SelectedArtCode
                End If
            End Using
        End Using

        Return True
    End Function

    Public Shared Function CheckCode(ByVal codeB As String, Optional ByVal displayMessage As Boolean = True) As Long
        ' Return code_article.id from code_barre
        ' idArt = -1 if error

        Dim codeEan As String = Nothing

        Dim idArt As Long = slCommun.Utils.GetIdArtFromCode(codeB, codeEan)
        Dim idMod As Integer

        Using infoProc As New cProcExec("GetModFromArtVisible")
            infoProc.AddParam("idArt", idArt, ParameterDirection.InputOutput)
            ' Both the id and the EAN from GetIdArtFromCode are sent. The returned value is the
            ' procedure's output idArt, not the earlier lookup result.
            infoProc.AddParam("codeEAN", codeEan, 15, ParameterDirection.InputOutput)
            infoProc.AddParam("idMod", 0, ParameterDirection.Output)
            infoProc.AddParam("idCoul", 0, ParameterDirection.Output)
            infoProc.AddParam("idTail", 0, ParameterDirection.Output)
            infoProc.AddParam("idLong", 0, ParameterDirection.Output)
            infoProc.Exec()
            idMod = infoProc.IntParamValue("idMod")

            If idMod = -1 Then
                ' With displayMessage False, an invalid code still returns -1 but shows nothing,
                ' which suits silent checks.
                If displayMessage Then
                    SyvozaMessage.Show(My.Resources.ErrorLeCodeEstInvalide, My.Resources.TitleErreurDeSaisie)
                End If
                Return -1
            Else
                Return infoProc.LngParamValue("idArt")
            End If

        End Using
    End Function

End Class

''' <summary>
''' Extends the printer options with two public flags, expandMag and expandModel, which the stock
''' printing caller sets.
''' </summary>
Public Class PrintStockOpt
    Inherits cPrinterOpt

    Public expandMag As Boolean
    Public expandModel As Boolean

End Class
