' Edits serial port settings in a dialog: the constructor parses a settings string into a
' cCOMPortConfig and loads its values into the combo boxes, and SelectedConfig writes the boxes
' back into that same object and returns its string form. A separate exception class carries only
' a message.
Imports System.IO.Ports
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slBase.cLOGBase
Public Class frmCOMOptions
    Private portConfig As cCOMPortConfig

    Public ReadOnly Property SelectedConfig() As String
        Get
            ' Each read overwrites the shared portConfig fields, and CInt throws if a box holds
            ' non-numeric text.
            portConfig.BaudRate = CInt(cbBaudRate.Text)
            portConfig.DataBits = CInt(cbDataBits.Text)
            ' The selected index is cast straight to the enum, so the combo items must follow enum
            ' value order.
            portConfig.Parity = CType(cbParity.SelectedIndex, IO.Ports.Parity)
            portConfig.StopBits = CType(cbStopBits.SelectedIndex, IO.Ports.StopBits)
            portConfig.Handshake = CType(cbHandshake.SelectedIndex, Handshake)
            Return portConfig.ToString()
        End Get
    End Property

    Public Sub New(ByVal portOpt As String)
        InitializeComponent()
        portConfig = New cCOMPortConfig(portOpt)
        cbBaudRate.Text = portConfig.BaudRate.ToString
        cbDataBits.Text = portConfig.DataBits.ToString
        cbParity.SelectedIndex = portConfig.Parity
        cbStopBits.SelectedIndex = portConfig.StopBits
        cbHandshake.SelectedIndex = portConfig.Handshake

    End Sub
    Private Sub SetDefaultValues()
        cbBaudRate.Text = "9600"
        cbDataBits.Text = "8"
        cbParity.SelectedIndex = 0
        ' Through that cast, index 1 gives StopBits.One, and index 0 gives Parity.None and
        ' Handshake.None.
        cbStopBits.SelectedIndex = 1
        cbHandshake.SelectedIndex = 0

    End Sub

    Private Sub btDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefault.Click
        Call SetDefaultValues()
    End Sub
End Class
Friend Class EpsonFiscalPrinterException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
