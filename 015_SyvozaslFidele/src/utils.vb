' Holds shared helpers for fidelity settings. They choose the active formula for this workstation
' from global or local options, read the mode code from the start of a formula, and create the
' editor control for a mode. The parameterless GetFidel chains GetFormuleFidelite, GetModeFidel
' and the mode switch. AddFidelPrint runs a cProcExec named AddFidelPrint with an id and print
' options.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class utils


    Public Shared Function GetCurrentModeFidel() As defs.modeFidelEnum
        Return GetModeFidel(GetFormuleFidelite())
    End Function

    Public Shared Function GetModeFidel(ByVal formuleFidel As String) As defs.modeFidelEnum
        ' An empty formula means no mode, so there is nothing to parse.
        If formuleFidel.Length = 0 Then
            Return defs.modeFidelEnum.aucun
        End If
        ' The mode code is the text before the first '|'; for example '3|...' yields 3 through
        ' CInt, while a non-numeric prefix makes CInt throw.
        Dim modeCod As String = cTools.SubstringBeforeFirst(formuleFidel, "|")
        If modeCod Is Nothing OrElse CInt(modeCod) = defs.modeFidelEnum.aucun Then
            Return defs.modeFidelEnum.aucun
        Else
            Return CInt(modeCod)
        End If

    End Function
    Public Shared Function GetFormuleFidelite() As String
        ' On a till, the global formula applies when its store (IdMag) uses global fidelity,
        ' otherwise the workstation's local one. Elsewhere the global formula applies only when it
        ' is shared across stores, else an empty string, which GetModeFidel maps to aucun.
        If Syvoza.slBase.defs.MyPoste.IsCaisse Then
            If Syvoza.slCommun.defs.gGlobalOptions.UseGlobalFidel(Syvoza.slBase.defs.MyPoste.IdMag) Then
                Return Syvoza.slCommun.defs.gGlobalOptions.FormuleFidel
            Else
                Return Syvoza.slBase.defs.MyPoste.FormuleFideliteLocale
            End If
        Else
            If Syvoza.slCommun.defs.gGlobalOptions.ShareFidelInMags Then
                Return Syvoza.slCommun.defs.gGlobalOptions.FormuleFidel
            Else
                Return ""
            End If
        End If

    End Function
    Public Shared Function UseFidelite() As Boolean
        ' Only till workstations can have fidelity on, using the same global-or-local choice as
        ' GetFormuleFidelite.
        If Syvoza.slBase.defs.MyPoste.IsCaisse Then
            If Syvoza.slCommun.defs.gGlobalOptions.UseGlobalFidel(Syvoza.slBase.defs.MyPoste.IdMag) Then
                Return Syvoza.slCommun.defs.gGlobalOptions.UseFidel
            Else
                Return Syvoza.slBase.defs.MyPoste.UseFidelLocal
            End If
        Else
            Return False
        End If
    End Function

    Public Shared Function GetFidel(ByRef cFidel As ucBaseFidel) As Boolean
        Dim mode As defs.modeFidelEnum = GetModeFidel(GetFormuleFidelite())
        Return GetFidel(cFidel, mode)
    End Function
    ''' <summary>
    ''' Always returns True when it returns. An unsupported mode throws a SyvozaException whose
    ''' message ends with the mode number. Otherwise cFidel is replaced by a new, unparented control
    ''' that the caller places and disposes.
    ''' </summary>
    Public Shared Function GetFidel(ByRef cFidel As ucBaseFidel, ByVal mode As defs.modeFidelEnum) As Boolean
        Select Case mode
            Case defs.modeFidelEnum.aucun
                cFidel = New ucFidelAucun()
            Case defs.modeFidelEnum.immediatArticle
                cFidel = New ucFidelImmArt()
            Case defs.modeFidelEnum.immediatCA
                cFidel = New ucFidelImmCA()
            Case defs.modeFidelEnum.remiseFixe
                cFidel = New ucFidelTauxFixe()
            Case defs.modeFidelEnum.bonAchatCA
                cFidel = New ucFidelBonAchatCA
            Case Else
                Throw New cTools.SyvozaException(My.Resources.ErrorModeFideliteNonSupporte & mode)
        End Select
        Return True

    End Function
    Public Shared Sub AddFidelPrint(ByVal idFidel As Integer, ByVal opt As EtiqPrintOpt)
        Dim proc As New cProcExec("AddFidelPrint")

        ' Finally disposes the procedure object even when adding a parameter or Exec throws.
        Try
            proc.AddParam("id", idFidel)
            proc.AddParam("opt", opt)
            proc.Exec()
        Finally
            proc.Dispose()
        End Try
    End Sub

End Class
