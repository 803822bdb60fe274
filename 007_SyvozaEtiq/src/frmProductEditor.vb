' Product label editor built on frmBaseEditor: it supplies the property panel for each kind of
' label control, adjusts which toolbar buttons show when the form loads, and sets the window title
' before handing the label to the base class. Opening the product menu is done by faking a mouse
' press on the toolbar through reflection. The popup handler then sets the toolbar's checked state
' by hand. The field buttons each put ucEtiq1 into database-label mode with their own numeric
' field code, which the next placement on the label uses.
Imports C1.Win.C1Command
Imports Syvoza.slEtiq
Imports Syvoza.slConnect.defs

Public Class frmProductEditor
    Inherits Syvoza.Etiq.frmBaseEditor

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub

    ''' <summary>
    ''' Picks the property panel for a selected control by its etiqCtrlType. Plain labels use the
    ''' base editor's panel. Barcodes get ucBarCodeProp tied to the product label type. Database
    ''' labels get the product-specific panel. Any other control type throws, so a new ctrlTypeEnum
    ''' value needs a case here before it can be edited on a product label.
    ''' </summary>
    Protected Overrides Function CreateProperty(ByVal etiqCtrl As slEtiq.cEtiqControl) As Syvoza.Etiq.ucProp
        Select Case etiqCtrl.etiqCtrlType
            Case slEtiq.ctrlTypeEnum.cteDBLabel
                Return New ucProductDBLabelProp(etiqCtrl)
            Case slEtiq.ctrlTypeEnum.cteBarCode
                Return New ucBarCodeProp(etiqCtrl, Syvoza.slEtiq.typeEtiqEnum.cteProduct)
            Case slEtiq.ctrlTypeEnum.cteImage
                Return New ucImageProp(etiqCtrl)
            Case slEtiq.ctrlTypeEnum.cteLabel
                Return MyBase.CreateProperty(etiqCtrl)
            Case Else
                ' Reached for every type not listed above, including types the base editor might
                ' handle itself, because only cteLabel is passed to MyBase.
                Throw New System.NotImplementedException("Méthode non implémentée pour le type de contôle " & etiqCtrl.etiqCtrlType.ToString & ". Contactez Syvoza.")
        End Select
    End Function

    'Supprime les boutons btFidelMenu et btColisMenu de la version produit
    Private Sub frmProductEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These two buttons are hidden every time the form loads, whatever the configuration, so
        ' the product editor never offers them.
        Me.btFidelMenu.Visible = False
        Me.btColisMenu.Visible = False
        'Supprime le bouton de couleur Toto si on est pas en mode toto
        If Not gDBConfigMgr.IsToto Then
            cmdCoulToto.Visible = False
        End If
    End Sub

    Public Overrides Function Initialize(ByVal etiq As slEtiq.cEtiq) As Boolean
        ' The title is built from etiq.name before the base class runs, so a Nothing label fails
        ' here with a NullReferenceException rather than inside MyBase.Initialize.
        Me.Text = "Etiquette produit: " & etiq.name
        Return MyBase.Initialize(etiq)
    End Function

    '******************************** DEBUT EVENT HANDLER DES INFO *****************************************

    Private Sub btProductMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btProductMenu.Click

        ' Fakes a left-button press 2 pixels in from the top-right corner of the product menu
        ' link. With Bounds Right=120 and Top=10, the press lands at (118, 12). Because the point
        ' comes from the link's current Bounds, it follows the link if the link is moved or
        ' resized.
        Dim r As Rectangle = Me.cmdLinkProductMenu.Bounds
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, r.Right - 2, r.Top + 2, 0)
        Dim parms As Object() = New Object() {args}
        Dim classType As Type = GetType(C1.Win.C1Command.C1ToolBar)
        ' OnMouseDown is not public on C1ToolBar, so it is called by reflection on tbControls with
        ' NonPublic and Instance flags. If the toolbar class no longer has a method by that name,
        ' InvokeMember throws at run time rather than at compile time.
        classType.InvokeMember("OnMouseDown", _
                        System.Reflection.BindingFlags.NonPublic Or _
                        System.Reflection.BindingFlags.InvokeMethod Or _
                        System.Reflection.BindingFlags.Instance, _
                        Nothing, tbControls, parms)

    End Sub

    '-----------------------------------------------------------------------------
    '   Sub : btProductMenu_Popup
    '
    '   Description:        Désélectionne tous les boutons car l'ouverture programmée du menu
    '                       ne génère pas d'évènements populate
    '
    '   Parametres :
    '       Entrées :       Rien      
    '       Sorties:        Rien
    '
    '   Modifications
    '       Origine:        11/09/2006
    '       Modifs:
    '-----------------------------------------------------------------------------
    Private Sub btProductMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles btProductMenu.Popup
        ' The order matters: UnselectAllButtons runs first and btProductMenu is checked
        ' afterwards. Swapping the two lines would clear the check just set.
        UnselectAllButtons()
        Me.btProductMenu.Checked = True
    End Sub

    '******************************** FIN EVENT HANDLER DES INFO *****************************************


    '******************************** DEBUT EVENT HANDLER DES BOUTONS *****************************************


    Private Sub cmdMag_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMag.Click
        ' Every field button below uses the same two-step pattern: switch ucEtiq1 to
        ' database-label editing, then store the field code. The codes are passed as-is, and their
        ' meaning lies with ucEtiq1 and the label classes, not with this form. No two handlers in
        ' this form share a code.
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 2
    End Sub

    Private Sub cmdFourn_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFourn.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 9
    End Sub

    Private Sub cmdModel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdModel.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 7
    End Sub

    Private Sub cmdCat_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCat.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 14
    End Sub

    Private Sub cmdSCat_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSCat.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 13
    End Sub

    Private Sub cmdCoul_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCoul.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 10
    End Sub

    Private Sub cmdCoulToto_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCoulToto.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ' Code 107 can only be chosen when IsToto is true, because the load handler hides this
        ' button otherwise.
        ucEtiq1.currentDBLabelType = 107
    End Sub

    Private Sub cmdTaille_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTaille.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 11
    End Sub

    Private Sub cmdLong_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLong.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 12
    End Sub

    Private Sub cmdPV_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPV.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 16
    End Sub

    Private Sub cmdPVS_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPVS.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 17
    End Sub

    Private Sub cmdPourcentRemise_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPourcentRemise.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ' The codes from 100 upward (100 to 107) sit beside the low codes (2 to 31) in the same
        ' currentDBLabelType property. Nothing here treats the two ranges differently.
        ucEtiq1.currentDBLabelType = 106
    End Sub

    Private Sub cmdInitialesMag_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInitialesMag.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 3
    End Sub

    Private Sub cmdIdArt_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdIdArt.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 4
    End Sub

    Private Sub cmdEAN_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEAN.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 5
    End Sub

    Private Sub cmdCodeFourn_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCodeFourn.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 8
    End Sub

    Private Sub cmdCrit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCrit.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ' Like the other handlers, this one only records the mode and code; nothing is placed on
        ' the label until ucEtiq1 acts on them.
        ucEtiq1.currentDBLabelType = 103
    End Sub

    Private Sub cmdPVMin_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPVMin.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 104
    End Sub

    Private Sub cmdPACode_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPACode.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 100
    End Sub

    Private Sub cmdTxMarque_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTxMarque.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 101
    End Sub

    Private Sub cmdPrintDate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintDate.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 102
    End Sub

    Private Sub cmdObs_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdObs.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 19
    End Sub

    ''' <summary>
    ''' cmdPR1 through cmdPR5 map to the consecutive codes 20 through 24, so cmdPRn sets 19 + n; for
    ''' example, cmdPR3 sets 22.
    ''' </summary>
    Private Sub cmdPR1_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPR1.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 20
    End Sub

    Private Sub cmdPR2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPR2.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 21
    End Sub

    Private Sub cmdPR3_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPR3.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 22
    End Sub

    Private Sub cmdPR4_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPR4.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 23
    End Sub

    Private Sub cmdPR5_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPR5.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 24
    End Sub

    Private Sub cmdPVUnit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPVUnit.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 105
    End Sub

    Private Sub cmdUnite_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnite.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ucEtiq1.currentDBLabelType = 28
    End Sub

    Private Sub cmdEmplacement_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEmplacement.Click
        ucEtiq1.currentEditMode = ctrlTypeEnum.cteDBLabel
        ' Last field handler; a new field button needs its own handler following the same
        ' mode-then-code pattern, since nothing else in this form sets currentDBLabelType.
        ucEtiq1.currentDBLabelType = 31
    End Sub

    '******************************** FIN EVENT HANDLER DES BOUTONS *****************************************

End Class
