Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slBaseGrid

''' <summary>
''' Search of the client orders (view RechCommande, orders whose recipient is a client); in entry
''' mode (SetModeSaisie, "Livraison de commande client") the chosen order is delivered through a
''' client delivery note.
''' </summary>
Public Class frmRechBCClient
    Inherits slBons.frmRechBC

    Public Sub New()
        MyBase.New()
        modeBon = ModeBon.Client
        Me.Text = "Recherche des commandes clients"
        ColList(colDefBC.nomFourn) = New cGridColDesc("Client", GetType(String))
    End Sub

    Protected Overrides Function TypeFilter() As String
        Return "idFourn IN (SELECT id FROM FournMag WHERE type = 3)"
    End Function

    Protected Overrides Function InitDetailForm() As slBons.frmDetailBon
        Return New frmDetailBCClient
    End Function

    Protected Overrides Function InitDetailBLForm() As slBons.frmDetailBaseBL
        Return New frmDetailBLClient
    End Function
End Class

''' <summary>Client order detail: the ordered and delivered lines of the order.</summary>
Public Class frmDetailBCClient
    Inherits slBons.frmDetailBC

    Public Sub New()
        MyBase.New()
        modeDeBon = ModeBon.Client
        typeBonText = "Commande client"
        typeDeBon = TypeBon.CommandeClient
    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        lblTDest.Text = "Client"
    End Sub
End Class
