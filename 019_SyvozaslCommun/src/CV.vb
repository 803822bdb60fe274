Imports Syvoza.slBase
Imports bse = Syvoza.slBase

''' <summary>
''' Helper Provider relatif aux univers métier de Syvoza :
''' Ajouter uniquement du code lié au Métier Syvoza.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class CV

    ''' <summary>
    ''' Created on the first conversion and kept for the life of the process. The DPI is read once,
    ''' so a later change of screen DPI is not picked up.
    ''' </summary>
    Private Shared _measureGraphics As Graphics
    Private Shared _dpiScreen As Integer

    ''' <summary>Empêche l'instanciation</summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Conversion de pix (écran) en mm
    ''' </summary>
    ''' <param name="lengthInPix">Valeur en pix à convertir</param>
    Public Shared Function PixToMM(ByVal lengthInPix As Integer) As Double
        '
        'Zoom
        If _measureGraphics Is Nothing Then
            ' A zero handle gives a Graphics for the whole screen. Only its horizontal DPI is
            ' used, for both directions.
            _measureGraphics = Graphics.FromHwnd(IntPtr.Zero)
            ' Cached by PixToMM and MMToPix alike, whichever runs first.
            _dpiScreen = CInt(_measureGraphics.DpiX)
        End If
        '
        'Conversion
        Return C1.C1Preview.Utils.ConvertUnits(lengthInPix, C1.C1Preview.UnitTypeEnum.Pixel, C1.C1Preview.UnitTypeEnum.Mm, _dpiScreen, 0)
        '
    End Function

    ''' <summary>
    ''' Conversion de mm en pix (écran)
    ''' </summary>
    ''' <param name="lengthInMM">Valeur en mm</param>
    Public Shared Function MMToPix(ByVal lengthInMM As Double) As Integer
        '
        'Zoom
        If _measureGraphics Is Nothing Then
            ' Same lazy set-up as PixToMM, so either function can be called first. At 96 DPI, 10
            ' mm is 37.8 px, which CInt makes 38.
            _measureGraphics = Graphics.FromHwnd(IntPtr.Zero)
            _dpiScreen = CInt(_measureGraphics.DpiX)
        End If
        '
        'Conversion
        Return CInt(C1.C1Preview.Utils.ConvertUnits(lengthInMM, C1.C1Preview.UnitTypeEnum.Mm, C1.C1Preview.UnitTypeEnum.Pixel, 0, _dpiScreen))
        '
    End Function

    ''' <summary>
    ''' Convertir un entier en TypeRegl
    ''' </summary>
    ''' <param name="o">Entier à convertir</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TypeRegl(ByVal o As Object) As bse.TypeRegl
        ' CInt rounds a fractional value to even and turns Nothing into 0. The result is not
        ' checked against the members of TypeRegl.
        Return CType(CInt(o), bse.TypeRegl)
    End Function

    ''' <summary>Déclaré ici car CMoney peut être importé de plusieurs Namespace</summary>
    Public Shared Function CMoney(ByVal o As Object) As Double
        ' Halves round away from zero: 0.125 gives 0.13 and -0.125 gives -0.13, where the default
        ' would give 0.12. Nothing gives 0. A non-numeric string throws.
        Return Math.Round(CDbl(o), 2, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>Arrondi à 4 chiffres après la virgule</summary>
    '''<remarks>L'affichage doit utiliser cCauclMontant_4_Dec"</remarks>
    Public Shared Function CMoneyPrecis(ByVal o As Object) As Double
        ' Same rounding rule at four decimals: 0.03125 gives 0.0313.
        Return Math.Round(CDbl(o), 4, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Donne le texte de présentation du TypeBon donnée
    ''' </summary>
    ''' <param name="type">type de bon</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function TypeBonText(ByVal type As TypeBon) As String
        Select Case type
            Case TypeBon.AVOIR
                Return "avoir"
            Case TypeBon.AVOIR_CLIENT
                Return "avoir client"
            Case TypeBon.BON_DE_COMMANDE
                Return "bon de commande"
            Case TypeBon.BON_DE_COMMANDE_CLIENT
                Return "bon de commande client"
            Case TypeBon.BON_DE_CREATION_DE_STOCK
                Return "bon de création de stock"
            Case TypeBon.FACTURE
                Return "facture"
            Case TypeBon.FACTURE_CLIENT
                Return "facture client"
            Case TypeBon.BON_DE_LIVRAISON
                Return "bon de livraison"
            Case TypeBon.BON_DE_LIVRAISON_CLIENT
                Return "bon de livraison client"
            Case TypeBon.BON_DE_RETOUR
                Return "bon de retour"
            Case TypeBon.BON_DE_RETOUR_CLIENT
                Return "bon de retour client"
            Case TypeBon.BON_DE_RETROCESSION
                Return "bon de rétrocession"
            Case TypeBon.BON_DE_SORTIE_DE_STOCK
                Return "bon de sortie de stock"
            Case Else
                ' Any value not listed, including one added later to TypeBon, shows "?".
                Return "?"
        End Select
    End Function

    ''' <summary>
    ''' Donne le texte de présentation du TypeBonLivraison donnée
    ''' </summary>
    ''' <param name="type">type de bon</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function TypeBonText(ByVal type As TypeBonLivraison) As String
        Select Case type
            ' Both creation values share one label. The client variant gets no "client" suffix,
            ' unlike the other client values.
            Case TypeBonLivraison.BON_DE_CREATION_DE_STOCK, TypeBonLivraison.BON_DE_CREATION_DE_STOCK_CLIENT
                Return "bon de création de stock"
            Case TypeBonLivraison.BON_DE_LIVRAISON
                Return "bon de livraison"
            Case TypeBonLivraison.BON_DE_LIVRAISON_CLIENT
                Return "bon de livraison client"
            Case TypeBonLivraison.BON_DE_RETOUR
                Return "bon de retour"
            Case TypeBonLivraison.BON_DE_RETOUR_CLIENT
                Return "bon de retour client"
            Case TypeBonLivraison.BON_DE_RETROCESSION
                Return "bon de rétrocession"
            Case TypeBonLivraison.BON_DE_SORTIE_DE_STOCK
                Return "bon de sortie de stock"
            Case Else
                ' Any value not listed shows "?".
                Return "?"
        End Select
    End Function

    ''' <summary>
    ''' Donne le texte de présentation du TypeFact donnée
    ''' </summary>
    ''' <param name="type">type de bon</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function TypeBonText(ByVal type As TypeFact) As String
        Select Case type
            Case TypeFact.AVOIR
                Return "avoir"
            Case TypeFact.AVOIR_CLIENT
                Return "avoir client"
            Case TypeFact.AVOIR_INTERNE
                Return "avoir interne"
            Case TypeFact.FACTURE
                Return "facture"
            Case TypeFact.FACTURE_CLIENT
                Return "facture client"
            Case TypeFact.FACTURE_INTERNE
                Return "facture interne"
            Case Else
                ' Any value not listed shows "?".
                Return "?"
        End Select
    End Function

End Class
