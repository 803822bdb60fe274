' Shows the size and position of an etiquette control's Windows control in four fields and writes
' edits back to it. ChangeControlData fills the fields through CV.PixToMM and then clears
' m_initializing. Each Validated handler converts its field with CV.MMToPix, sets the control and
' calls SendChangeControlDisplay. Subclasses fill their own fields first, then call this base
' version.
Imports Syvoza.slEtiq
Imports Syvoza.slCommun

Public Class ucCtrlProp
    Inherits ucProp

    Protected m_etiqCtrl As cEtiqControl
    ''' <summary>
    ''' Starts True so that subclass change handlers ignore events raised while fields are being
    ''' filled. It is cleared once, at the end of the first ChangeControlData.
    ''' </summary>
    Protected m_initializing As Boolean = True

    Protected lstOrientation As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only this constructor sets m_etiqCtrl. The parameterless one leaves it Nothing, so
    ''' ChangeControlData and the handlers would fail.
    ''' </summary>
    Public Sub New(ByVal etiqCtrl As cEtiqControl)
        InitializeComponent()
        m_etiqCtrl = etiqCtrl
    End Sub

#Region " Accueil des données "

    Public Overrides Sub ChangeControlData()
        tbWidth.Value = CV.PixToMM(m_etiqCtrl.WindowsControl.Width)
        tbHeight.Value = CV.PixToMM(m_etiqCtrl.WindowsControl.Height)
        tbLeft.Value = CV.PixToMM(m_etiqCtrl.WindowsControl.Left)
        tbTop.Value = CV.PixToMM(m_etiqCtrl.WindowsControl.Top)
        ' Cleared only after every field is set, so derived fields loaded before the base call are
        ' still treated as initializing.
        m_initializing = False
    End Sub

#End Region

#Region " Evènements graphiques "

    ''' <summary>
    ''' Validated runs when focus leaves the field, so the control is updated once per edit, not on
    ''' each keystroke.
    ''' </summary>
    Private Sub tbWidth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbWidth.Validated
        m_etiqCtrl.WindowsControl.Width = CV.MMToPix(CDbl(tbWidth.Value))
        Me.SendChangeControlDisplay()
    End Sub

    Private Sub tbHeight_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHeight.Validated
        m_etiqCtrl.WindowsControl.Height = CV.MMToPix(CDbl(tbHeight.Value))
        Me.SendChangeControlDisplay()
    End Sub

    Private Sub tbLeft_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLeft.Validated
        m_etiqCtrl.WindowsControl.Left = CV.MMToPix(CDbl(tbLeft.Value))
        Me.SendChangeControlDisplay()
    End Sub

    Private Sub tbTop_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTop.Validated
        m_etiqCtrl.WindowsControl.Top = CV.MMToPix(CDbl(tbTop.Value))
        Me.SendChangeControlDisplay()
    End Sub
#End Region

End Class
