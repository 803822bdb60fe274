' Lets the user choose the kind of inventory to run. After the dialog closes, the caller reads
' Result, which maps the checked radio button to a TypeInventaire value.
Imports Syvoza.slTools
Imports Syvoza.slCommun

Public Class frmInventType

#Disable Warning IDE1006 ' Naming Styles
    Public Sub New()
        MyBase.New()

#Enable Warning IDE1006 ' Naming Styles
        InitializeComponent()
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    End Sub

#Disable Warning IDE1006 ' Naming Styles
    Public ReadOnly Property Result() As TypeInventaire
        Get
            If rbAll.Checked = True Then
                Return TypeInventaire.total
            ElseIf rbFourn.Checked = True Then
                Return TypeInventaire.fourn
            ElseIf rbCat.Checked = True Then
                Return TypeInventaire.cat
            ElseIf rbModel.Checked = True Then
                Return TypeInventaire.model
            ElseIf rbCrit.Checked = True Then
                Return TypeInventaire.crit
            Else
                ' Fallback when none of rbAll, rbFourn, rbCat, rbModel or rbCrit is checked, so
                ' any other button, or none, yields partiel.
                Return TypeInventaire.partiel
            End If
        End Get
    End Property

    Private Sub frmInventType_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every load, so whether the supplier choice is offered follows
        ' slCommun.Utils.CanShowFourn at that moment.
        rbFourn.Visible = slCommun.Utils.CanShowFourn
    End Sub
End Class
