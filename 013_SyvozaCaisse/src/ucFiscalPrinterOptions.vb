' Fiscal printer connection settings, held in two text boxes and joined into an "address:port"
' string. The test button builds a printer from that string, awaits its serial number behind a
' status window, and reports either the serial number or the exception message.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Public Class ucFiscalPrinterOptions
    Public Property IPAddress() As String
        Get
            Return tbPrinterIP.Text
        End Get
        Set(ByVal value As String)
            tbPrinterIP.Text = value
        End Set
    End Property
    Public Property Port() As Integer
        Get
            ' Non-numeric or empty text makes this conversion throw, which also makes PrinterUrl
            ' throw.
            Return CType(tbPrinterPort.Text, Integer)
        End Get
        Set(ByVal value As Integer)
            tbPrinterPort.Text = value.ToString
        End Set
    End Property
    Public ReadOnly Property PrinterUrl() As String
        Get
            Return String.Format("{0}:{1}", IPAddress, Port)
        End Get
    End Property

    Private Async Sub btCheckFiscalPrinter_Click(sender As Object, e As EventArgs) Handles btCheckFiscalPrinter.Click
        Dim response As CommandResponse
        Try
            Dim printer As New EpsonFiscalPrinter(PrinterUrl)
            ' The Using block closes the status window when the await completes or throws, before
            ' either message box appears.
            Using Status As New frmStatus
                Status.Show(My.Resources.TestEnCours)
                response = Await printer.GetPrinterSerialNumberAsync()
                SyvozaMessage.Show(My.Resources.ConnexionRéussie, My.Resources.NuméroDeSérieDeLImprimante & response.ResponseData, My.Resources.ImprimanteFiscale, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            End Using
        Catch ex As Exception
            ' Any failure lands here, including a bad port value while PrinterUrl is being built.
            SyvozaMessage.Show(My.Resources.ErreurDeConnexionÀLImprimanteVeuillezVérifierVosParamètres, ex.Message, My.Resources.ImprimanteFiscale, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
