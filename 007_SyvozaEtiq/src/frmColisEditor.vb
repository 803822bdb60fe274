' Editor form for colis labels, built on the shared label editor base form. CreateProperty gives
' each label control type its property panel, and the Load handler hides the product, fidelity and
' image buttons. Initialize puts the label name in the caption and then hands off to the base
' class. Clicking the colis menu button sends the toolbar a synthetic mouse press so that its
' dropdown opens. Each dropdown command puts UcEtiq1 into data-bound label mode and picks the
' DBLabels field that the next label placed will show.
Option Strict On
Option Explicit On
Option Infer Off

Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports Syvoza.slEtiq

Public Class frmColisEditor
    Inherits Syvoza.Etiq.frmBaseEditor

    ''' <summary>
    ''' The base constructor runs first and InitializeComponent runs next, so the designer buttons
    ''' exist before the Load handler hides any of them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Data-bound labels get the colis-specific panel. Barcodes get the shared barcode panel set to
    ''' the colis label type. Plain labels fall through to the base panel, and any other control
    ''' type throws, so each new control type needs its own case here.
    ''' </summary>
    Protected Overrides Function CreateProperty(ByVal etiqCtrl As cEtiqControl) As ucProp
        Select Case etiqCtrl.etiqCtrlType
            Case ctrlTypeEnum.DBLabel
                Return New ucColisDBLabelProp(etiqCtrl)
            Case ctrlTypeEnum.barCode
                Return New ucBarCodeProp(etiqCtrl, typeEtiqEnum.etiqColis)
            Case ctrlTypeEnum.label
                Return MyBase.CreateProperty(etiqCtrl)
            Case Else
                Throw New NotImplementedException("Méthode non implémentée pour le type de contôle " & etiqCtrl.etiqCtrlType.ToString() & ". Contactez Syvoza.")
        End Select
    End Function


    Private Sub frmColisEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These buttons are hidden on every load, so their menus cannot be reached from this
        ' editor.
        btProductMenu.Visible = False
        btFidelMenu.Visible = False
        btImage.Visible = False
    End Sub

    ''' <summary>
    ''' The caption is set before the base call, so it shows the name even when the base returns
    ''' False. The result comes straight from the base class.
    ''' </summary>
    Public Overrides Function Initialize(ByVal etiq As cEtiq) As Boolean
        Text = "Etiquette colis: " & etiq.name

        Return MyBase.Initialize(etiq)
    End Function

    Private Sub btColisMenu_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btColisMenu.Click
        '-----------------------------------------------------------------
        ' affiches les commandes lorsque l'on clique sur la flèche droite
        '-----------------------------------------------------------------
        Dim r As Rectangle = Me.cmdLinkColisMenu.Bounds
        Dim mouse As New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, r.Right - 2, r.Top + 2, 0)

        ' InvokeMember takes its arguments as an object array, and this single element matches the
        ' one MouseEventArgs parameter.
        Dim args() As Object = {mouse}
        ' Fakes a left press 2 pixels inside the top-right corner of cmdLinkColisMenu's bounds and
        ' passes it to the toolbar's non-public OnMouseDown, so the dropdown opens as if its arrow
        ' were clicked. For example, bounds (100, 0, 40, 24) give the point (138, 2). Renaming
        ' that member breaks this only at run time.
        GetType(C1ToolBar).InvokeMember("OnMouseDown", Reflection.BindingFlags.Instance Or _
                                                         Reflection.BindingFlags.InvokeMethod Or _
                                                         Reflection.BindingFlags.NonPublic, Nothing, tbControls, args)

    End Sub

    ''' <summary>
    ''' UnselectAllButtons clears the other tool states first, so only the colis menu button appears
    ''' checked while its dropdown is open.
    ''' </summary>
    Private Sub btColisMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btColisMenu.Popup
        UnselectAllButtons()
        Me.btColisMenu.Checked = True
    End Sub

    'Colis DBLabels
    Private Sub cmdColisNom_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisNom.Click
        ' Each command handler below uses this same two-step pattern and differs only in the
        ' DBLabels value. The edit mode plus the field type tell UcEtiq1 what kind of label to
        ' create on the next placement.
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.codeLibelle
    End Sub

    Private Sub cmdColisCodeSyvoza_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisCodeSyvoza.Click
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.codeFourn
    End Sub

    Private Sub cmdColisEAN_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisEAN.Click
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.EAN13fourn
    End Sub

    Private Sub cmdColisPV_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisPV.Click
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.PVTTC
    End Sub

    Private Sub cmdColisGrille_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisGrille.Click
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.colonneTaille
    End Sub

    Private Sub cmdColisColisage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisColisage.Click
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.colisage
    End Sub

    Private Sub cmdColisPRCode_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColisPRCode.Click
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.codeProductRange
    End Sub

    Private Sub cmdFirstArtColis_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFirstArtColis.Click
        ' This command also uses DBLabel mode, but it selects codeArtDunMoisPur instead of a colis
        ' field.
        UcEtiq1.currentEditMode = ctrlTypeEnum.DBLabel
        UcEtiq1.currentDBLabelType = DBLabels.codeArtDunMoisPur
    End Sub

End Class
