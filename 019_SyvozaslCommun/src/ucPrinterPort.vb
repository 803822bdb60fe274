Imports Syvoza.slTools

''' <summary>Contrôle des ports de communications</summary>
Public Class ucPrinterPort
    '
    Private _restrictToCom As Boolean = False
    ''' <summary>
    ''' Kept in a field so that Load can re-apply the button's visibility from it.
    ''' </summary>
    Private _restrictPortConfig As Boolean = False
    Private _portConfig As String

    ''' <summary>Constructeur par défaut</summary>
    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Description du port
    ''' </summary>
    ''' <returns></returns>
    <ComponentModel.Browsable(True), _
     System.ComponentModel.Category("Syvoza"), _
     System.ComponentModel.Description("Label de description du nom du port")> _
    Public Property PortDescription() As String
        Get
            Return lblPortDescription.Text
        End Get
        Set(value As String)
            lblPortDescription.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Restreindre aux ports de COM
    ''' </summary>
    ''' <returns></returns>
    <ComponentModel.Browsable(True), _
     System.ComponentModel.Category("Syvoza"), _
     System.ComponentModel.Description("Indique si on restreint l'entrée à un port de COM (on empèche les ports LPT)")> _
    Public Property RestrictToCOM() As Boolean
        Get
            Return _restrictToCom
        End Get
        Set(value As Boolean)
            _restrictToCom = value
        End Set
    End Property

    ''' <summary>
    ''' Empêche la configuration du port de COM
    ''' </summary>
    ''' <returns></returns>
    <ComponentModel.Browsable(True), _
     System.ComponentModel.Category("Syvoza"), _
     System.ComponentModel.Description("Indique si on empèche la configuration du port de COM")> _
    Public Property RestrictPortConfiguration() As Boolean
        Get
            Return _restrictPortConfig
        End Get
        Set(value As Boolean)
            ' Hides the button at once, so a change made after Load still takes effect.
            btCOMConfig.Visible = Not value
            _restrictPortConfig = value
        End Set
    End Property

    ''' <summary>
    ''' Port param.
    ''' </summary>
    ''' <returns></returns>
    <ComponentModel.Browsable(False)> _
    Public Property PortName() As String
        Get
            Return tbPort.Text
        End Get
        Set(value As String)
            tbPort.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Numéro du port
    ''' </summary>
    ''' <returns></returns>
    <ComponentModel.Browsable(False)> _
    Public Property PortNumber() As Integer
        Get
            'On prend le numero de port existant et sinon c'est le port 1
            If PortName IsNot Nothing AndAlso PortName.Length > 3 AndAlso cTools.IsInteger(PortName.Substring(3)) Then
                ' Reads everything after the first three characters, whatever the prefix. "COM3"
                ' and "LPT3" both give 3.
                Return CInt(PortName.Substring(3))
            Else
                ' A null name, a name of three characters or fewer, or a non-integer tail falls
                ' back to port 1.
                Return 1
            End If
        End Get
        Set(value As Integer)
            ' Always writes a COM name, e.g. 4 gives "COM4", replacing any LPT or SCR name.
            PortName = "COM" & value
        End Set
    End Property

    ''' <summary>
    ''' Port param.
    ''' </summary>
    ''' <returns></returns>
    <ComponentModel.Browsable(False)> _
    Public Property PortConfig() As String
        Get
            Return _portConfig
        End Get
        Set(value As String)
            _portConfig = value
        End Set
    End Property

    Private Sub ucPrinterPort_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'Listes des ports de COM installés
        Dim strListOfCom As String = My.Resources.TxtPortsDeCOMDisponibles + Constants.vbCrLf, port As String
        ' Lists only the serial ports present when the control loads.
        For Each port In My.Computer.Ports.SerialPortNames
            strListOfCom += port + Constants.vbCrLf
        Next
        ' Re-applied here because the property may have been set before the button was shown.
        btCOMConfig.Visible = Not RestrictPortConfiguration
        ' Drops the trailing vbCrLf. The string always holds at least the heading and one vbCrLf,
        ' so the length is never under 2.
        Me.ToolTip1.SetToolTip(tbPort, strListOfCom.Remove(strListOfCom.Length - 2, 2))
    End Sub

    ''' <summary>
    ''' Vérifie si le nom du port saisie est valide
    ''' </summary>
    ''' <returns></returns>
    Public Function CheckPort() As Boolean
        ' AndAlso binds tighter than OrElse. COM or LPT needs an integer suffix, but any text
        ' starting with SCR passes whatever follows it.
        Dim tmpPortName As String = tbPort.Text.ToUpper.Trim
        '
        If (tmpPortName.StartsWith("COM") OrElse tmpPortName.StartsWith("LPT")) AndAlso cTools.IsInteger(tmpPortName.Substring(3)) OrElse _
           tmpPortName.StartsWith("SCR") Then
            If RestrictToCOM AndAlso tmpPortName.StartsWith("LPT") Then
                ' Only LPT is refused under RestrictToCOM; SCR names still pass.
                SyvozaMessage.Show(My.Resources.ErrorLePortDeCommunicationDoitContenirLeNomDuPortSerieSur, My.Resources.TxtErreurDeSaisie, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                ' The normalised name is written back only on success, e.g. " com2 " becomes
                ' "COM2".
                tbPort.Text = tmpPortName
                Return True
            End If
        Else
            SyvozaMessage.Show(My.Resources.ErrorLePortDeCommunicationDoitContenirLeNomDuPortSerieOu, My.Resources.TxtErreurDeSaisie, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Config de port de COM
    ''' </summary>
    Private Sub ConfigCOMPort()
        '1 - on s'assure que le port est un port de COM
        If tbPort.Text.ToUpper.Trim.StartsWith("COM") Then
            ' Only COM names open the dialog. PortConfig is Nothing until it has been set.
            Using formCOMOptions As frmCOMOptions = New frmCOMOptions(PortConfig)
                '
                If formCOMOptions.ShowDialog = DialogResult.OK Then
                    ' Cancelling the dialog keeps the previous configuration.
                    PortConfig = formCOMOptions.SelectedConfig
                End If
                '
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Bouton config click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btCOMConfig_Click(sender As System.Object, e As System.EventArgs) Handles btCOMConfig.Click
        ConfigCOMPort()
    End Sub

End Class
