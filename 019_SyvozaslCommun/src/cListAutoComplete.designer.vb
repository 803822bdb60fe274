<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class cListAutoComplete
    Inherits C1.Win.C1List.C1Combo

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()

        'Requis pour la prise en charge du Concepteur de composants Windows Forms
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur de composants Windows Forms.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        InitializeProperties()

    End Sub

    'La méthode substituée Dispose du composant remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de composants Windows Forms
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur de composants Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
