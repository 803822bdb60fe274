Public Class ucProductDBLabelProp

    Inherits ucLabelProp

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    End Sub

    Public Sub New(ByVal etiqCtrl As slEtiq.cEtiqControl)
        MyBase.New(etiqCtrl)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.tbTexte.Enabled = False
    End Sub

#End Region

#Region "Méthodes Publiques"
    Public Overrides Sub ChangeControlData()
        Me.tbTexte.Value = CType(Me.m_etiqCtrl, slEtiq.cProductDBLabel).GetFullText
        Me.tbNbChars.Value = CType(Me.m_etiqCtrl, slEtiq.cProductDBLabel).MaxSize
        MyBase.ChangeControlData()
    End Sub
#End Region

#Region "Gestion des evnts de la fenetre"
    ''' <summary>
    ''' MaxSize must be set before GetDisplayText is read, because the displayed text is cut to it.
    ''' </summary>
    Private Sub tbNbChars_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNbChars.Validated
        CType(Me.m_etiqCtrl, slEtiq.cProductDBLabel).MaxSize = CInt(Me.tbNbChars.Value)
        Me.m_etiqCtrl.WindowsControl.Text = CType(Me.m_etiqCtrl, slEtiq.cProductDBLabel).GetDisplayText
        Me.SendChangeControlDisplay()
    End Sub
#End Region

End Class
