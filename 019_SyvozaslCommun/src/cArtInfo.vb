' Looks up an article from a scanned code and builds a one-line description from the output
' parameters of the GetArtGeneralInfo stored procedure, and separately reads the observations text
' of the article's model through LINQ to SQL. The three-argument GetArtInfo first resolves an id
' and EAN with Utils.GetIdArtFromCode, then passes both to the procedure as in/out parameters. The
' one-argument overload wraps it when only the text is needed. GetArtObs expects an id such as the
' one returned through idArt.
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports System.Data.Linq.SqlClient

Public Class cArtInfo
    ''' <summary>
    ''' idArt and codeEAN are overwritten, first by GetIdArtFromCode and then by the procedure's
    ''' values; the result is an empty string when the procedure returns -1.
    ''' </summary>
    Public Shared Function GetArtInfo(ByVal codeB As String, ByRef idArt As Long, ByRef codeEAN As String) As String
        Dim descr As String

        ' On cherche les infos art avec le codeB formate par la douchette
        ' (ajout 0 pour lister).
        idArt = Utils.GetIdArtFromCode(codeB, codeEAN)
        Using prInfo As New cProcExec("GetArtGeneralInfo")
            With prInfo
                ' InputOutput lets the procedure send back the resolved id and EAN, read after
                ' Exec.
                .AddParam("idArt", idArt, ParameterDirection.InputOutput)
                .AddParam("codeEAN", codeEAN, 15, ParameterDirection.InputOutput)
                .AddParam("nomFourn", "", 32, ParameterDirection.Output)
                .AddParam("nomMod", "", 50, ParameterDirection.Output)
                .AddParam("nomSCat", "", 50, ParameterDirection.Output)
                .AddParam("nomCat", "", 50, ParameterDirection.Output)
                .AddParam("couleur", "", 25, ParameterDirection.Output)
                .AddParam("taille", "", 10, ParameterDirection.Output)
                .AddParam("longueur", "", 10, ParameterDirection.Output)

                .Exec()

                ' A value of -1 means no article was found, so idArt and codeEAN keep the values
                ' from GetIdArtFromCode.
                If .LngParamValue("idArt") = -1 Then
                    descr = ""
                Else
                    idArt = .LngParamValue("idArt")
                    codeEAN = .StrParamValue("codeEAN")
                    ' The supplier name leads the text only when CanShowFourn allows it; empty
                    ' fields still leave their separating spaces.
                    If Utils.CanShowFourn() Then
                        descr = $"{ .StrParamValue("nomFourn")} { .StrParamValue("nomMod")} { .StrParamValue("nomCat")} { .StrParamValue("nomSCat")} { .StrParamValue("couleur")} { .StrParamValue("taille")} { .StrParamValue("longueur")}"
                    Else
                        descr = $"{ .StrParamValue("nomMod")} { .StrParamValue("nomCat")} { .StrParamValue("nomSCat")} { .StrParamValue("couleur")} { .StrParamValue("taille")} { .StrParamValue("longueur")}"
                    End If


                End If
            End With

        End Using


        Return descr
    End Function


    Public Shared Function GetArtInfo(ByVal codeB As String) As String
        Dim idArt As Long
        Dim codeEAN As String = ""

        ' The resolved id and EAN are discarded here.
        Return GetArtInfo(codeB, idArt, codeEAN)
    End Function

    ''' <summary>
    ''' Invoque si on clique sur le bouton Info dans HotliSSTb
    ''' </summary>
    Public Shared Function GetArtObs(ByVal idArt As Long) As String
        Dim obs As String

        Using db As New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
            With db
                ' First throws if no article has this id.
                obs = (From a In .Articles
                        Where a.id = idArt
                        Select a.Model.observations).First
            End With
        End Using

        Return obs
    End Function

End Class
