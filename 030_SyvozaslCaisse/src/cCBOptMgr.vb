Imports Syvoza.slConfigMgr

''' <summary>Card terminal options (serial port or IP address), kept in the local configuration ("CBOptions").</summary>
Public Class cCBOptMgr

    ''' <summary>
    ''' Serie and IP are aliases with the same values 0 and 1 as the TPEMode names, so either name
    ''' can be used and both compare equal.
    ''' </summary>
    Public Enum ModeConnexionTPE
        TPEModeSerie = 0
        TPEModeIP = 1
        Serie = TPEModeSerie
        IP = TPEModeIP
    End Enum

    ''' <summary>
    ''' Marked Serializable because the whole structure is written as one value under "CBOptions".
    ''' </summary>
    <Serializable()>
    Public Structure cbOpt
        Dim useTerminal As Boolean
        Dim comPort As Integer
        Dim mode As ModeConnexionTPE
        Dim terminalIP As String
        Dim terminalPort As Integer
    End Structure

    ''' <summary>
    ''' Until options are saved once, every field keeps its default: terminal off, COM port 0,
    ''' serial mode, no IP address and port 0.
    ''' </summary>
    Private opt As cbOpt

    Public Sub New()
        LoadOptions()
    End Sub

    ''' <summary>
    ''' When nothing is stored, opt keeps its current values. Calling this again discards setter
    ''' changes that were not saved.
    ''' </summary>
    Public Sub LoadOptions()
        Dim o As Object = ConfigurationManager.Read("CBOptions")
        If o IsNot Nothing Then opt = CType(o, cbOpt)
    End Sub

    ''' <summary>
    ''' The setters below change only memory; nothing persists until this is called.
    ''' </summary>
    Public Sub SaveOptions()
        ConfigurationManager.Write("CBOptions", opt)
    End Sub

    Public Property UseTerminal As Boolean
        Get
            Return opt.useTerminal
        End Get
        Set(value As Boolean)
            opt.useTerminal = value
        End Set
    End Property
    Public Property ComPort As Integer
        Get
            Return opt.comPort
        End Get
        Set(value As Integer)
            opt.comPort = value
        End Set
    End Property
    Public Property ModeConnexion As ModeConnexionTPE
        Get
            Return opt.mode
        End Get
        Set(value As ModeConnexionTPE)
            opt.mode = value
        End Set
    End Property
    Public Property TerminalIP As String
        Get
            Return opt.terminalIP
        End Get
        Set(value As String)
            opt.terminalIP = value
        End Set
    End Property
    Public Property TerminalPort As Integer
        Get
            Return opt.terminalPort
        End Get
        Set(value As Integer)
            opt.terminalPort = value
        End Set
    End Property

End Class
