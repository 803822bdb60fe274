Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slConnect
''' <summary>
''' Holds the five resale-price formulas, numbered 1 to 5, loaded through GetFormulePR and written
''' back through SetFormulePR, and returns each resale price either from the database or from its
''' formula.
''' </summary>
Public Class cPrixReventeMgr

  ''' <summary>
  ''' Valid indexes are 1 to 5: index 0 is never filled and returns Nothing, and anything above 5
  ''' throws.
  ''' </summary>
  Default Public ReadOnly Property FormuleRevente(i As Integer) As cFormuleRevente
    Get
      Return formuleList(i)
    End Get
  End Property

  ''' <summary>
  ''' An unused formula has Dependency 0, so it counts as not computed.
  ''' </summary>
  Public ReadOnly Property IsComputed(i As Integer) As Boolean
    Get
      Return formuleList(i).Dependency <> 0
    End Get
  End Property

  Public Sub New()
    ' When CanUsePR is false nothing is loaded, every entry stays Nothing, and the indexers, Save
    ' and ComputePR cannot be used.
    If Utils.CanUsePR Then LoadData()
  End Sub

  Public Sub LoadData()
    tr.TraceFunctionEntry(False)

    Try
      Dim updateRequired As Boolean = False
      ' One command is reused for all five calls; only the id parameter changes between
      ' executions.
      Dim proc As New cProcExec("GetFormulePR")
      Using proc
        proc.AddParam("id", 0)
        proc.AddParam("utilise", False, ParameterDirection.Output)
        proc.AddParam("formule", "", 50, ParameterDirection.Output)
        For i = 1 To 5
          proc.ChangeParamValue("id", i)
          proc.Exec()
          If formuleList(i) Is Nothing Then
            formuleList(i) = New cFormuleRevente
          End If
          ' A null output marks a formula never stored; it becomes unused and empty, and the Save
          ' at the end writes these defaults back.
          If proc.StrParamValue("formule") Is Nothing Then
            formuleList(i).SetValues(False, "")
            updateRequired = True
            tr.TraceMsg("Formule " & i & " non initialisée", TraceLevel.Verbose)
          Else
            formuleList(i).SetValues(proc.BoolParamValue("utilise"), proc.StrParamValue("formule"))
          End If
        Next
      End Using
      If updateRequired Then
        Save()
      End If
    Catch ex As Exception
      tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Error)
      ' After any failure, only the missing entries get unused empty formulas; entries read before
      ' the failure keep their values, so no index from 1 to 5 is left Nothing.
      For j As Integer = 1 To 5
        If formuleList(j) Is Nothing Then
          formuleList(j) = New cFormuleRevente
          formuleList(j).SetValues(False, "")
        End If
      Next
    End Try
    tr.TraceFunctionExit()
  End Sub

  ''' <summary>
  ''' All five formulas are written every time, so each entry must exist, as LoadData guarantees.
  ''' </summary>
  Public Sub Save()
    tr.TraceFunctionEntry(False)

    Dim i As Integer
    Dim proc As New cProcExec("SetFormulePR")
    Using proc
      proc.AddParam("id", 0)
      proc.AddParam("utilise", False)
      proc.AddParam("formule", "", 50, ParameterDirection.Input)
      For i = 1 To 5
        proc.ChangeParamValue("id", i)
        proc.ChangeParamValue("utilise", formuleList(i).IsUsed)
        proc.ChangeParamValue("formule", formuleList(i).Formule)
        proc.Exec()
      Next
    End Using

    tr.TraceFunctionExit()
  End Sub

  ''' <summary>
  ''' A formula with no dependency means the price is stored, so GetPR returns it; otherwise the
  ''' formula is applied, recursing through InternalComputePR once for each link of a chain of
  ''' resale prices.
  ''' </summary>
  Public Function ComputePR(idArt As Long, pa As Double, pv As Double, numPR As Integer) As Double
    If formuleList(numPR).Dependency = 0 Then
      Using proc As New cProcExec("GetPR", True)
        proc.AddParam("idArt", idArt)
        proc.AddParam("numPR", numPR)
        proc.AddParam("price", 0D, ParameterDirection.Output)
        proc.Exec()
        Return proc.DblParamValue("price")
      End Using
    Else
      Return InternalComputePR(idArt, pa, pv, numPR, Nothing)
    End If
  End Function

  ''' <summary>
  ''' pr must have room for indexes 1 to 5; stored values are read in one call, then computed ones
  ''' overwrite them in order 1 to 5.
  ''' </summary>
  Public Sub ComputePR(idArt As Long, pa As Double, pv As Double, pr() As Double)
    ' lit les champs PR en base
    Using proc As New cProcExec("GetPRArt")
      proc.AddParam("idArt", idArt)
      For i = 1 To 5
        proc.AddParam("pr" & i, 0D, ParameterDirection.Output)
      Next
      proc.Exec()
      For i = 1 To 5
        pr(i) = proc.DblParamValue("pr" & i)
      Next
    End Using
    ' si nécessaire, calcule le PR
    For i = 1 To 5
      If formuleList(i).Dependency <> 0 Then
        ' Because computing runs upward, a formula based on a higher number uses that price's
        ' stored value: if PR2 depends on PR4, pr(2) is computed from the database pr(4) before
        ' pr(4) is itself recomputed.
        pr(i) = InternalComputePR(0, pa, pv, i, pr)
      End If
    Next
  End Sub

  ''' <summary>
  ''' One GetPR call is made per stored price; computed prices use values already filled for lower
  ''' numbers, or whatever the caller left in pr for higher ones.
  ''' </summary>
  Public Sub ComputePR(idMod As Integer, idCoul As Integer, pa As Double, pv As Double, pr() As Double)
    For i = 1 To 5
      If formuleList(i).Dependency = 0 Then
        Using proc As New cProcExec("GetPR")
          proc.AddParam("idMod", idMod)
          proc.AddParam("idCoul", idCoul)
          proc.AddParam("numPR", i)
          proc.AddParam("price", 0D, ParameterDirection.Output)
          proc.Exec()
          pr(i) = proc.DblParamValue("price")
        End Using
      Else
        pr(i) = InternalComputePR(0, pa, pv, i, pr)
      End If
    Next
  End Sub

  Private Function InternalComputePR(idArt As Long, pa As Double, pv As Double, i As Integer, pr() As Double) As Double
    With formuleList(i)
      Select Case .Dependency
        Case ModeRevente.None
          ' devrait etre traité au dessus
          Throw New cTools.SyvozaException("Erreur interne Syvoza: Mode non supporté !")
        ' -2 bases the price on the purchase price and -1 on the sale price; a positive value is
        ' the number of another resale price.
        Case -2
          Return .Compute(pa)
        Case -1
          Return .Compute(pv)
        Case Else
          ' Without an array the base price is fetched or computed through ComputePR for the
          ' dependency number; with one, the value already in pr is used.
          If pr Is Nothing Then
            Return .Compute(ComputePR(idArt, pa, pv, .Dependency))
          Else
            Return .Compute(pr(.Dependency))
          End If
      End Select
    End With
  End Function
#Region "Private"
  ''' <summary>
  ''' Six slots so that formulas use indexes 1 to 5 directly; slot 0 stays empty.
  ''' </summary>
  Private formuleList(5) As cFormuleRevente
  Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
#End Region

End Class

''' <summary>
''' A formula is stored as six semicolon-separated fields: type, base PR number, rate, rounding
''' type, rounding direction and rounding unit.
''' </summary>
Public Class cFormuleRevente
  Public Property IsUsed As Boolean
    Get
      Return _used
    End Get
    Set(value As Boolean)
      _used = value
    End Set
  End Property

  Public Property Formule As String ' formule stockée en base
    Get
      Return _formule
    End Get
    Private Set(value As String)
      _formule = value
    End Set
  End Property

  Default Public ReadOnly Property ReadableFormule(checkUsage As Boolean) As String
    Get
      ' une formule peut etre non définie (toutes les formules non calculées au début ou lors d'un effacement en différé de la table M_UNITE_PRIX)
      If Formule = "" Or checkUsage = True And IsUsed = False Then
        Return "Défini manuellement"
      End If
      Dim depend As String = ""
      ' The sign of the PR number picks the wording, e.g. type 1 with PR number -3 and rate 0.1
      ' reads as 10 % "en moins du prix de revente 3"; an unknown type leaves the wording empty.
      Select Case CInt(cTools.SubstringBeforeFirst(Formule, ";"))
        Case -2
          depend = "en plus du prix d'achat"
        Case -1
          depend = "en moins du prix de vente"
        Case 1
          If numPR > 0 Then
            depend = "en plus du prix de revente"
          Else
            depend = "en moins du prix de revente"
          End If
      End Select
      Return String.Format("{0:p} {1} {2}", val, depend, If(numPR = 0, "", CStr(Math.Abs(numPR))))
    End Get
  End Property

  ''' <summary>
  ''' Unused gives 0; based on another PR gives the absolute PR number (1 to 5); otherwise the type
  ''' itself, which InternalComputePR reads as -2 or -1.
  ''' </summary>
  Public ReadOnly Property Dependency As Integer
    Get
      If IsUsed Then
        If type = ModeRevente.BaseSurAutrePR Then
          Return Math.Abs(numPR)
        Else
          Return type
        End If
      Else
        Return 0
      End If
    End Get
  End Property

  Public Sub SetValues(used As Boolean, formule As String)
    Me.IsUsed = used
    Me.Formule = formule
    If IsUsed = True Then
      ' The text is kept even when malformed: a wrong field count only marks the formula unused,
      ' and the parsed fields keep their earlier values.
      Dim tab() As String = formule.Split(New Char() {";"c})
      If tab.Length <> 6 Then
        Me.IsUsed = False
        Return
      End If
      ' CInt and CDbl throw on non-numeric fields, and CDbl reads the rate with the current
      ' culture's decimal separator.
      type = CInt(tab(0))
      numPR = CInt(tab(1))
      val = CDbl(tab(2))
      typeAr = tab(3)
      sensAr = tab(4)
      uniteAr = CInt(tab(5))
    End If
  End Sub

  Function Compute(price As Double) As Double
    Dim PRNew As Double
    ' And binds tighter than Or: the price rises for a percentage on purchase price, or for a base
    ' on another PR with a positive number, and falls otherwise; with rate 0.2 and price 100 this
    ' gives 120 or 80 before rounding.
    If type = ModeRevente.SurPourcentagePA Or _
       type = ModeRevente.BaseSurAutrePR And numPR > 0 _
    Then
      PRNew = price * (1 + val)
    Else
      PRNew = price * (1 - val)
    End If

    Return Utils.ComputeArrondiValue(PRNew, typeAr, sensAr, uniteAr)

  End Function

#Region "Private"
  Private type As ModeRevente
  Private numPR As Integer
  Private val As Double
  Private typeAr As TypeArrondi
  Private sensAr As SensArrondi
  Private uniteAr As Integer
  Private _used As Boolean
  Private _formule As String
#End Region

End Class
