' The Utils class is a shared-only holder for two things: grid style strings for screen and print,
' and a lookup from an EAN code to an article id through a stored procedure. Each style property
' reads a user setting, turns the sentinel "Default" into a built-in constant, and saves on every
' assignment. The enums below give several names to one set of integers, so code using either
' naming scheme ends up with the same values.
Imports Syvoza.slConnect

Public NotInheritable Class Utils

    ''' <summary>
    ''' The private constructor together with NotInheritable stops instances and subclasses, so
    ''' every member is used through the class name.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "CTL"

    ''' <summary>
    ''' Each style is written as Name{key:value;...} and styles are separated by tabs, so the string
    ''' ends with a trailing tab. This is the screen set, with light text on dark blue. Any edit
    ''' must keep the braces and separators intact, or the styles after the error will not be read
    ''' as written.
    ''' </summary>
    Private Const OPT_DEFAULT_STYLE_DISP As String = "Normal{Font:Microsoft Sans Serif, 9pt;BackColor:Navy;ForeColor:White;Border:Flat,1,Control,Vertical;}" & vbTab &
                                                     "NormalZero{ForeColor:SlateBlue;}" & vbTab &
                                                     "NormalNonZero{ForeColor:White;}" & vbTab &
                                                     "Fixed{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:MidnightBlue;ForeColor:Yellow;Border:Flat,1,ControlDark,Both;}" & vbTab &
                                                     "Highlight{BackColor:LightGray;ForeColor:HighlightText;}" & vbTab &
                                                     "Focus{BackColor:WhiteSmoke;ForeColor:Black;}" & vbTab &
                                                     "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab &
                                                     "Frozen{BackColor:Beige;}" & vbTab &
                                                     "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab &
                                                     "GrandTotal{BackColor:RoyalBlue;ForeColor:White;Font:Microsoft Sans Serif, 9pt, style=Bold}" & vbTab &
                                                     "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                     "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                     "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                     "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                     "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                     "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                     "SousTot{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:MediumVioletRed;ForeColor:White;}" & vbTab &
                                                     "TotalV{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:MediumBlue;ForeColor:White;Border:Flat,1,ControlDark,Vertical;}" & vbTab &
                                                     "TotalH{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:MediumBlue;ForeColor:White;Border:Flat,1,ControlDark,Both;}" & vbTab &
                                                     "TotalHDouble{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:MediumBlue;ForeColor:White;Border:Flat,1,ControlDark,Both;Format:'c';DataType:System.Double;}" & vbTab &
                                                     "TotalHRetro{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:Blue;ForeColor:White;Border:Flat,1,ControlDark,Both;DataType:System.Int32;}" & vbTab &
                                                     "TitresH{TextAlign:CenterCenter;Border:Flat,1,Control,Both;ForeColor:White;}" & vbTab &
                                                     "TitresV{TextAlign:LeftCenter;Border:Flat,1,ControlDark,Vertical;ForeColor:White;}" & vbTab &
                                                     "Disable{ForeColor:Gray;}" & vbTab &
                                                     ""

    ''' <summary>
    ''' This is the print set: the same style names with black on white. It has no TotalHRetro
    ''' entry, and its GrandTotal has no font, so those two differ from the screen set.
    ''' </summary>
    Private Const OPT_DEFAULT_STYLE_PRINT As String = "Normal{Font:Microsoft Sans Serif, 9pt;BackColor:White;ForeColor:Black;Border:Flat,1,Control,Vertical;}" & vbTab &
                                                      "NormalZero{ForeColor:SlateBlue;}" & vbTab &
                                                      "NormalNonZero{ForeColor:Black;}" & vbTab &
                                                      "Fixed{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:LightGray;ForeColor:Blue;Border:Flat,1,ControlDark,Both;}" & vbTab &
                                                      "Highlight{BackColor:LightGray;ForeColor:HighlightText;}" & vbTab &
                                                      "Focus{BackColor:White;ForeColor:Black;}" & vbTab &
                                                      "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab &
                                                      "Frozen{BackColor:Beige;}" & vbTab &
                                                      "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab &
                                                      "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab &
                                                      "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                      "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                      "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                      "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                      "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                      "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab &
                                                      "SousTot{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:LightGray;}" & vbTab &
                                                      "TotalV{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:DarkGray;ForeColor:Black;Border:Flat,1,ControlDark,Vertical;}" & vbTab &
                                                      "TotalH{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:DarkGray;ForeColor:Black;Border:Flat,1,ControlDark,Both;}" & vbTab &
                                                      "TotalHDouble{Font:Microsoft Sans Serif, 9pt, style=Bold;BackColor:DarkGray;ForeColor:Black;Border:Flat,1,ControlDark,Both;Format:'c';DataType:System.Double;}" & vbTab &
                                                      "TitresH{TextAlign:CenterCenter;Border:Flat,1,Control,Both;}" & vbTab &
                                                      "TitresV{TextAlign:LeftCenter;Border:Flat,1,ControlDark,Vertical;}" & vbTab &
                                                      "Disable{ForeColor:Gray;}" & vbTab &
                                                      ""

    ''' <summary>
    ''' The getter hands back the constant only when the stored value is exactly "Default"; any
    ''' other stored text is returned unchanged as the style string.
    ''' </summary>
    Public Shared Property DisplayStyle() As String
        Get
            If My.Settings.CTLStyleDisplay = "Default" Then
                Return OPT_DEFAULT_STYLE_DISP
            Else
                Return My.Settings.CTLStyleDisplay
            End If
        End Get
        Set(
            value As String)
            ' Nothing resets the setting to the full constant text, not to the "Default" sentinel.
            ' The getter then returns it through the else branch, so callers see the same string
            ' either way.
            If value Is Nothing Then
                My.Settings.CTLStyleDisplay = OPT_DEFAULT_STYLE_DISP
            Else
                My.Settings.CTLStyleDisplay = value
            End If
            ' Save writes the user settings at once, so every assignment survives a restart
            ' without a separate save call.
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' This works the same way as DisplayStyle, but on the CTLStylePrint setting and the print
    ''' constant.
    ''' </summary>
    Public Shared Property PrintStyle() As String
        Get
            If My.Settings.CTLStylePrint = "Default" Then
                Return OPT_DEFAULT_STYLE_PRINT
            Else
                Return My.Settings.CTLStylePrint
            End If
        End Get
        Set(
            value As String)
            If value Is Nothing Then
                My.Settings.CTLStylePrint = OPT_DEFAULT_STYLE_PRINT
            Else
                My.Settings.CTLStylePrint = value
            End If
            My.Settings.Save()
        End Set
    End Property

#End Region

#Region "ARTICLES"
    ''' <summary>
    ''' The function runs the GetIdFromEAN stored procedure and returns its idArt output as Int64.
    ''' The Using block disposes the executor even when Exec or the read throws.
    ''' </summary>
    Public Shared Function GetIdArtFromCodeEAN(code As String) As Int64
        Using PE As New cProcExec("GetIdFromEAN")
            ' 15 is passed as the declared size of the code parameter.
            PE.AddParam("CodeEAN", code, 15, ParameterDirection.Input)
            ' The output parameter starts at 0. Its value is only meaningful after Exec, so the
            ' read on the following lines must stay after the call.
            PE.AddParam("idArt", 0, ParameterDirection.Output)
            PE.Exec()
            Return PE.LngParamValue("idArt")
        End Using
    End Function

#End Region
End Class

''' <summary>
''' With implicit numbering the values are None=0, Couleur=1, Taille=2, Longueur=3, Magasin=4. Every
''' alias below is set from one of these members, so, for example, col, Tail and ct_CTL_Tail all
''' equal 2 and compare equal to Taille.
''' </summary>
Public Enum CTLDataType
    None = 0
    Couleur
    Taille
    Longueur
    Magasin
    ' Names used by slStock for the same values (Article: no list/detail dimension).
    Article = None
    Tail = Taille
    ' Names used by dtStock for the same values.
    ct_CTL_None = None
    Aucune = None
    ct_CTL_Coul = Couleur
    Coul = Couleur
    col = Taille
    ct_CTL_Tail = Taille
    ct_CTL_Long = Longueur
    TailleLong = Longueur
    ct_CTL_Mag = Magasin
    Mag = Magasin
End Enum

''' <summary>
''' The values run None=0, Qte=1, PA=2, PAMoyen=3, PV=4, PVSoldes=5, QteRestant=6, QteRecue=7,
''' Seuil=8 and Ecart=9. Because several names share one value, converting a value back to text may
''' give any of its names, so compare values and not strings.
''' </summary>
Public Enum CTLDisplayMode
    None = 0
    Qte
    PA
    PAMoyen
    PV
    PVSoldes
    QteRestant
    QteRecue
    Seuil
    Ecart
    ' Names used by slStock for the same modes.
    Undefined = None
    Quantity = Qte
    ''' <summary>
    ''' DisplayPart and Quantity are both 1, so code cannot tell them apart from a stored value.
    ''' </summary>
    DisplayPart = Qte
    purchasePrice = PA
    averagePurchasePrice = PAMoyen
    sellPrice = PV
    SoldePriceAlea = PVSoldes
    ' Names used by dtStock for the same modes.
    ctl_Undefined = None
    ''' <summary>
    ''' VB names are case-insensitive, so a second spelling such as Aucune could not be added here
    ''' as a separate member.
    ''' </summary>
    aucune = None
    ctl_StockActif = Qte
    dspStock = Qte
    ctl_Seuil = Seuil
    dspSeuilHMP = Seuil
    ctl_Manque = Ecart
    qttRest = QteRestant
    qttCom = QteRecue
    ''' <summary>
    ''' CmdFrs and qttRest are both QteRestant (6), while qttCom is QteRecue (7).
    ''' </summary>
    CmdFrs = QteRestant
End Enum

''' <summary>
''' These values are separate from CTLDisplayMode: pa is 0 and pv is 1 here, while PA is 2 and PV is
''' 4 there. Casting one enum to the other therefore gives the wrong member.
''' </summary>
Public Enum gridElemBonSaisieEnum
    pa = 0
    pv = 1
End Enum
