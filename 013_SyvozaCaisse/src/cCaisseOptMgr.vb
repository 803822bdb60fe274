' Holds the till's settings in one structure that is read and written as a single value under the
' key "CaisseConfig2" through ConfigurationManager. The properties read and change only the
' in-memory copy, so a change is kept only when SaveOptions runs after it. LoadOptions replaces
' every field at once. The backup code sets LastIdArt and GlobalOpt this way and then calls
' SaveOptions.
Imports Syvoza.slCaisse
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slConfigMgr

Public Class cCaisseOptMgr
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr

    Public Structure csOpt
        Dim posteId As Integer
        Dim globalOpt As String
        Dim vendeurCount As Integer
        Dim lastIdArt As Long
        Dim currentInterface As InterfaceLanguage
    End Structure
    Private caisseOptions As csOpt

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Overwrites every field, including any value set through the properties before the call.
    ''' </summary>
    Public Sub LoadOptions()
        tr.TraceFunctionEntry(False)
        caisseOptions = CType(ConfigurationManager.Read("CaisseConfig2"), csOpt)
        tr.TraceFunctionExit()
    End Sub
    Public Sub SaveOptions()
        ConfigurationManager.Write("CaisseConfig2", caisseOptions)
    End Sub

    Public Property PosteId() As Integer
        Get
            PosteId = caisseOptions.posteId
        End Get
        Set(ByVal Value As Integer)
            caisseOptions.posteId = Value
        End Set
    End Property

    Public Property GlobalOpt() As String
        Get
            GlobalOpt = caisseOptions.globalOpt
        End Get
        Set(ByVal Value As String)
            caisseOptions.globalOpt = Value
        End Set
    End Property

    ''' <summary>
    ''' Highest article id already present in the offline article files; 0 makes the next backup a
    ''' full one.
    ''' </summary>
    Public Property LastIdArt() As Long
        Get
            LastIdArt = caisseOptions.lastIdArt
        End Get
        Set(ByVal Value As Long)
            caisseOptions.lastIdArt = Value
        End Set
    End Property

    Public Property CurrentInterface() As Syvoza.slBase.InterfaceLanguage
        Get
            CurrentInterface = caisseOptions.currentInterface
        End Get
        Set(ByVal Value As Syvoza.slBase.InterfaceLanguage)
            caisseOptions.currentInterface = Value
        End Set
    End Property
End Class
