' Shows a connection-failure dialog: the message labels are filled from resources and the status
' description, then the base dialog opens modally. When disconnected use is not allowed, the
' offline option is hidden and Enter triggers quit instead.
Imports Syvoza.slBase

Public Class frmConnectionError
    Inherits frmBaseDlg


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Overloads Function ShowDialog(ByVal allowDisconnected As Boolean, ByVal ErrorStatus As slTools.defs.ConnectionStatus) As DialogResult
        lblMustExit.Text = My.Resources.TxtErrorSiCetteErreurEstDueAUnMauvaisParametrageDuServeurVousPouvezChangerLesParametresDeConnexion + vbNewLine + _
                           My.Resources.TxtSinonRelancezLApplicationUneFoisQueLeServeurSeraANouveauDisponible
        lblErrorType.Text = slTools.cTools.GetConnexionErrorStr(ErrorStatus)

        If Not allowDisconnected Then
            lblHorsConnexion.Visible = False
            btDisconnected.Visible = False
            Me.AcceptButton = btQuit
        Else
            ' Enter selects the offline option whenever it is offered.
            Me.AcceptButton = btDisconnected
        End If

        Return MyBase.ShowDialog()

    End Function
End Class
