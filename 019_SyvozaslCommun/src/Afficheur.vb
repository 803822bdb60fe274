' Drives a customer display on a serial port and keeps its settings. The cAfficheur constructor
' opens the port named from gAfficheurOptMgr.ComPort, applies the settings parsed from
' gAfficheurOptMgr.ComPortConfig and sends a reset, so those settings must be set before any
' cAfficheur is built. Each display method clears the screen and then writes one string of two
' 20-character fields. Stored messages are written with SetMessage and shown later by
' DisplayMessage. cAfficheurOptMgr keeps every option in one structure that it reads from and
' writes to the configuration manager under the key "AfficheurOpt".
Imports System.IO.Ports
Imports Syvoza.slTools
Imports Syvoza.slConfigMgr

Public Class cAfficheur
    Implements IDisposable

    ''' <summary>
    ''' The alias names share values with the main names: Alterne and adUniqueNDefil equal
    ''' AlterneTout (3), adDefilement equals Defile (1) and adConsecutif equals Tourne (2).
    ''' DisplayMessage sends the number as a digit character.
    ''' </summary>
    Public Enum AffDisplayMethod
        None = 0
        Defile
        Tourne
        AlterneTout
        ' Names used by the till's options.
        Alterne = AlterneTout
        adDefilement = Defile
        adConsecutif = Tourne
        adUniqueNDefil = AlterneTout
    End Enum

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private disposed As Boolean
    Private moRS232 As SerialPort

    ''' <summary>
    ''' Every exception is swallowed here, so moRS232 may stay Nothing or closed. The display
    ''' methods write without checking, so IsOpen is the only way to tell whether the display can be
    ''' used.
    ''' </summary>
    Public Sub New()
        Try
            ' A ComPort of 1 gives the port name "COM1".
            moRS232 = My.Computer.Ports.OpenSerialPort("COM" & gAfficheurOptMgr.ComPort)
            If moRS232.IsOpen Then

                Dim cfg As cCOMPortConfig = New cCOMPortConfig(gAfficheurOptMgr.ComPortConfig)
                With moRS232
                    .BaudRate = cfg.BaudRate
                    .DataBits = cfg.DataBits
                    .StopBits = cfg.StopBits
                    .Parity = cfg.Parity
                    .Handshake = cfg.Handshake

                    ' A write that cannot finish within 1.5 s throws TimeoutException instead of
                    ' blocking the till.
                    .WriteTimeout = 1500 ' ms
                    .Encoding = System.Text.Encoding.Default
                End With


                ' Init runs only on a port that opened, after the settings above, so the reset
                ' goes out with the right baud rate and encoding.
                Init()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Init()
        moRS232.Write(Chr(&H1B) & Chr(&H40))
    End Sub

    Public ReadOnly Property IsOpen() As Boolean
        Get
            If Not moRS232 Is Nothing AndAlso moRS232.IsOpen Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub SelfTest()
        moRS232.Write(Chr(&H1B) & Chr(&H54))
    End Sub

    Public Sub Clear()
        ' Each DisplayVente overload and DisplayMessage call this first, so the new text starts
        ' from an empty screen.
        moRS232.Write(Chr(&HC))
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        ' The flag makes a second Dispose call do nothing.
        If Not Me.disposed Then
            If Not moRS232 Is Nothing Then
                moRS232.Close()
                moRS232.Dispose()
                moRS232 = Nothing
            End If
        End If
        Me.disposed = True
    End Sub

    Public Sub DisplayVente(ByVal description As String, ByVal value As Double)
        Clear()
        ' The description is left-aligned in 20 characters and the amount right-aligned in 20. The
        ' currency letter is placed in quotes inside the format, so it is printed as a literal.
        ' String.Format does not cut strings longer than 20 characters.
        moRS232.Write(String.Format("{0, -20}{1, 20:#,##0.00 """ & My.Resources.NomDeviseUneLettre & """}", description, value))
    End Sub

    Public Sub DisplayVente(ByVal description As String, ByVal qte As Double, ByVal value As Double)
        Dim s As String
        ' CStr gives the quantity without fixed decimals in the current culture, so 2 gives "2 x
        ' 3.00" followed by a space and the currency letter.
        s = String.Format("{0} x {1:#,##0.00 """ & My.Resources.NomDeviseUneLettre & """}", CStr(qte), value)
        Clear()
        moRS232.Write(String.Format("{0, -20}{1, 20}", description, s))
    End Sub

    Public Sub DisplayVente(ByVal description As String, ByVal message As String, ByVal value As Double)
        Dim s As String
        s = String.Format("{0:#,##0.00} {1}", value, My.Resources.NomDeviseUneLettre)
        ' len is the room left on the second field for the message, one space and the amount. For
        ' example, a 7-character amount gives len = 12, so the message is cut or padded to 12 and
        ' 12 + 1 + 7 = 20. message must not be Nothing.
        Dim len = 20 - (s.Length + 1)
        If message.Length > len Then
            message = message.Substring(0, len)
        End If
        Clear()
        moRS232.Write(String.Format("{0, -20}{1, -" & len & "} {2}", description, message, s))
    End Sub

    Public Sub DisplayVente(ByVal description As String, ByVal message As String, ByVal qte As Double, ByVal value As Double)
        Dim s As String
        s = String.Format("{0} x {1:#,##0.00 """ & My.Resources.NomDeviseUneLettre & """}", CStr(qte), value)
        ' Same layout as above, with the quantity string in place of the amount.
        Dim len = 20 - (s.Length + 1)
        If message.Length > len Then
            message = message.Substring(0, len)
        End If
        Clear()
        moRS232.Write(String.Format("{0, -20}{1, -" & len & "} {2}", description, message, s))
    End Sub

    Public Sub DisplayTotal(ByVal value As Double)
        ' Uses the two-argument layout with the resource label in place of a description.
        DisplayVente(My.Resources.TxtTOTAL, value)
    End Sub

    Public Sub SetMessage(ByVal msgNumber As Integer, ByVal line1 As String, ByVal line2 As String)
        Clear()
        moRS232.Write(String.Format("{0, -20}{1, -20:c}", line1, line2))
        ' The sequence 04 01 "S", digit, 17 follows the text just written. The digit is "0" plus
        ' msgNumber, so message 2 is sent as "2".
        moRS232.Write(Chr(&H4) & Chr(&H1) & "S" & Chr(Asc("0") + msgNumber) & Chr(&H17))
        ' The screen is cleared again after the text is sent.
        Clear()
    End Sub

    Public Sub DisplayMessage(ByVal msg1 As Boolean, ByVal msg2 As Boolean, ByVal msg3 As Boolean, ByVal displayMode As AffDisplayMethod)
        Clear()
        ' VB's True is -1, so each negation gives 1 for a set flag. The result is a bit mask from
        ' 0 to 7: msg1 and msg3 set gives 1 + 4 = 5, which is sent as "5".
        Dim msgNum = Math.Abs((-(msg1) + 2 * -(msg2) + 4 * -(msg3)))
        moRS232.Write(Chr(&H4) & Chr(&H1) & "D" & Chr(&H30 + msgNum) & Chr(&H30 + displayMode) & Chr(&H17))
    End Sub

End Class

Public Class cAfficheurOptMgr
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

    ''' <summary>
    ''' The whole structure is read and written as one unit, so adding or renaming fields changes
    ''' what is stored.
    ''' </summary>
    Structure csAfficheurOpt
        Dim useDisplay As Boolean
        Dim comPort As Integer
        Dim printerConnected As Boolean

        Dim msg1Line1 As String
        Dim msg1Line2 As String
        Dim useMsg1 As Boolean
        Dim msg2Line1 As String
        Dim msg2Line2 As String
        Dim useMsg2 As Boolean
        Dim msg3Line1 As String
        Dim msg3Line2 As String
        Dim useMsg3 As Boolean
        ''' <summary>
        ''' Kept as Integer and exposed as the enum through ModeAffichage.
        ''' </summary>
        Dim modeAff As Integer

        Dim comPortConfig As String
    End Structure

    ''' <summary>
    ''' Each setter changes only this in-memory copy; nothing is persisted until SaveOptions.
    ''' </summary>
    Private afficheurOptions As csAfficheurOpt

    Public Sub LoadOptions()
        tr.TraceFunctionEntry(False)

        afficheurOptions = ConfigurationManager.Read("AfficheurOpt")
        ' A port of 0 is replaced by 1, and the display and printer flags are turned off. Other
        ' fields keep the values that were read.
        If afficheurOptions.comPort = 0 Then
            afficheurOptions.comPort = 1
            afficheurOptions.useDisplay = False
            afficheurOptions.printerConnected = False
        End If

        tr.TraceFunctionExit()
    End Sub

    Public Sub SaveOptions()
        ' Writes the whole structure, including unchanged fields.
        ConfigurationManager.Write("AfficheurOpt", afficheurOptions)
    End Sub

    Public Property ComPort() As Integer
        Get
            Return afficheurOptions.comPort
        End Get
        Set
            afficheurOptions.comPort = Value
        End Set
    End Property

    Public Property ComPortConfig As String
        Get
            Return afficheurOptions.comPortConfig
        End Get
        Set(value As String)
            afficheurOptions.comPortConfig = value
        End Set
    End Property

    Public Property UseDisplay() As Boolean
        Get
            Return afficheurOptions.useDisplay
        End Get
        Set
            afficheurOptions.useDisplay = Value
        End Set
    End Property

    Public Property PrinterConnected() As Boolean
        Get
            Return afficheurOptions.printerConnected
        End Get
        Set
            afficheurOptions.printerConnected = Value
        End Set
    End Property

    Public Property Msg1Line1() As String
        Get
            Return afficheurOptions.msg1Line1
        End Get
        Set
            afficheurOptions.msg1Line1 = Value
        End Set
    End Property
    Public Property Msg1Line2() As String
        Get
            Return afficheurOptions.msg1Line2
        End Get
        Set
            afficheurOptions.msg1Line2 = Value
        End Set
    End Property
    Public Property UseMsg1() As Boolean
        Get
            Return afficheurOptions.useMsg1
        End Get
        Set
            afficheurOptions.useMsg1 = Value
        End Set
    End Property
    Public Property Msg2Line1() As String
        Get
            Return afficheurOptions.msg2Line1
        End Get
        Set
            afficheurOptions.msg2Line1 = Value
        End Set
    End Property
    Public Property Msg2Line2() As String
        Get
            Return afficheurOptions.msg2Line2
        End Get
        Set
            afficheurOptions.msg2Line2 = Value
        End Set
    End Property

    Public Property UseMsg2() As Boolean
        Get
            Return afficheurOptions.useMsg2
        End Get
        Set
            afficheurOptions.useMsg2 = Value
        End Set
    End Property
    Public Property Msg3Line1() As String
        Get
            Return afficheurOptions.msg3Line1
        End Get
        Set
            afficheurOptions.msg3Line1 = Value
        End Set
    End Property
    Public Property Msg3Line2() As String
        Get
            Return afficheurOptions.msg3Line2
        End Get
        Set
            afficheurOptions.msg3Line2 = Value
        End Set
    End Property

    Public Property UseMsg3() As Boolean
        Get
            Return afficheurOptions.useMsg3
        End Get
        Set
            afficheurOptions.useMsg3 = Value
        End Set
    End Property

    ''' <summary>
    ''' The Integer is converted to the enum without a range check, so a stored value outside the
    ''' enum reaches DisplayMessage as the character "0" plus that value.
    ''' </summary>
    Property ModeAffichage As cAfficheur.AffDisplayMethod
        Get
            Return afficheurOptions.modeAff
        End Get
        Set(ByVal Value As cAfficheur.AffDisplayMethod)
            afficheurOptions.modeAff = Value
        End Set
    End Property

End Class
