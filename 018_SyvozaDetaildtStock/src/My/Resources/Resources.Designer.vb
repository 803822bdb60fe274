Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.Detail.dtStock.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StockHistArt_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockHistArt_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StockSeuil_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockSeuil_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Stock_Com_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Stock_Com_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TxtLeBonDeLivraisonOuDeRetourAssocieACetteOperationNAPas() As String
            Get
                Return ResourceManager.GetString("TxtLeBonDeLivraisonOuDeRetourAssocieACetteOperationNAPas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPeriodeCommande() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeCommande", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPeriodeLivraison() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeLivraison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPeriodeReglement() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeReglement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRechercheSurLaPeriodeDeCommande() As String
            Get
                Return ResourceManager.GetString("TxtRechercheSurLaPeriodeDeCommande", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRechercheSurLaPeriodeDeLivraison() As String
            Get
                Return ResourceManager.GetString("TxtRechercheSurLaPeriodeDeLivraison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRechercheSurLaPeriodeDeReglement() As String
            Get
                Return ResourceManager.GetString("TxtRechercheSurLaPeriodeDeReglement", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
