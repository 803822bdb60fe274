''' <summary>
''' Base for the property panels. Subclasses override ChangeControlData and call
''' SendChangeControlDisplay to ask for a redraw.
''' </summary>
Public Class ucProp

    Inherits System.Windows.Forms.UserControl

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub

#End Region

#Region "Evenement"
    Public Event ChangeControlDisplay()

#End Region

#Region "Methodes Publiques"
    ''' <summary>
    ''' Fills the panel from its element. It does nothing here.
    ''' </summary>
    Public Overridable Sub ChangeControlData()
    End Sub

#End Region

#Region "Méthodes Privées"
    ''' <summary>
    ''' A derived class cannot raise this event itself, so it calls this method.
    ''' </summary>
    Protected Sub SendChangeControlDisplay()
        RaiseEvent ChangeControlDisplay()
    End Sub
#End Region

End Class
