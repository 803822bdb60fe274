Imports System.IO.Ports

''' <summary>
''' Settings of a serial port, kept in the options as one string:
''' "baudRate;dataBits;parity;stopBits;handshake" (enum values as numbers). An empty or unreadable
''' string gives 9600 bauds, 8 bits, no parity, one stop bit, no handshake.
''' </summary>
Public Class cCOMPortConfig
    Public BaudRate As Integer = 9600
    Public DataBits As Integer = 8
    Public Parity As Parity = Parity.None
    Public StopBits As StopBits = StopBits.One
    Public Handshake As Handshake = Handshake.None

    Public Sub New(ByVal config As String)
        If String.IsNullOrEmpty(config) Then Return
        Dim parts() As String = config.Split(";"c)
        If parts.Length <> 5 Then Return
        Try
            BaudRate = CInt(parts(0))
            DataBits = CInt(parts(1))
            Parity = CType(CInt(parts(2)), Parity)
            StopBits = CType(CInt(parts(3)), StopBits)
            Handshake = CType(CInt(parts(4)), Handshake)
        Catch ex As InvalidCastException
            ' A damaged setting keeps the values read so far and the defaults for the rest.
        End Try
    End Sub

    Public Overrides Function ToString() As String
        Return String.Join(";", BaudRate, DataBits, CInt(Parity), CInt(StopBits), CInt(Handshake))
    End Function
End Class
