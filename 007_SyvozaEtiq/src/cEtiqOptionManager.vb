' Holds the current label code type and code in one structure that LoadOptions reads from the
' "EtiqConfig" configuration entry and SaveOptions writes back; the properties only change the
' in-memory copy.
Imports Syvoza.slEtiq
Imports Syvoza.slConfigMgr
Public Class cEtiqOptionManager
  Public Structure etiqOptions
    Dim currentCodeType As Syvoza.slEtiq.codeTypeEnum
    Dim currentCode As String
  End Structure

  Private etiqOpt As etiqOptions

  Sub New()
  End Sub

  Public Sub LoadOptions()
    Dim data As Object = ConfigurationManager.Read("EtiqConfig")
    ' With no stored entry, a new empty structure is used instead.
    etiqOpt = If(data Is Nothing, New etiqOptions, CType(data, etiqOptions))

    ' An Undefined code type falls back to Rubisys with an empty code.
    If etiqOpt.currentCodeType = codeTypeEnum.Undefined Then
      etiqOpt.currentCodeType = codeTypeEnum.Rubisys
      etiqOpt.currentCode = ""
    End If

  End Sub

  ''' <summary>
  ''' Property changes persist only when this is called.
  ''' </summary>
  Public Sub SaveOptions()
    ConfigurationManager.Write("EtiqConfig", etiqOpt)
  End Sub

  Public Property CurrentCode As String
    Get
      Return etiqOpt.currentCode
    End Get
    Set(ByVal value As String)
      etiqOpt.currentCode = value
    End Set
  End Property

  Public Property CurrentCodeType As codeTypeEnum
    Get
      Return etiqOpt.currentCodeType
    End Get
    Set(ByVal value As codeTypeEnum)
      etiqOpt.currentCodeType = value
    End Set
  End Property

End Class
