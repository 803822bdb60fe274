Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports C1.Win.C1Command
Imports Syvoza.slEtiq

''' <summary>
''' Classe mère Des formulaires de création/modification d'étiquette
''' </summary>
''' <remarks>
''' </remarks>
Public Class frmBaseEditor
    Inherits slBase.frmBaseDlg

    Private myParent As frmEtiqEditor = Nothing
    Private WithEvents UcProperties As ucProp

    Private currentScale As Single = 1 ' Facteur de Zoom

    ''' <summary>
    ''' Affectation du Formulaire pere
    ''' </summary>
    ''' <value>frmEtiqEditor</value>
    ''' <remarks>
    ''' </remarks>
    Public WriteOnly Property MyParentForm() As frmEtiqEditor
        Set(ByVal value As frmEtiqEditor)
            myParent = value
        End Set
    End Property

    ''' <summary>
    ''' Acces au nom de l'étiquette en cours de traitement
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>
    ''' </remarks>
    Public ReadOnly Property EtiqName() As String
        Get
            Return UcEtiq1.EtiqName
        End Get
    End Property

    ''' <summary>
    ''' The title is removed at construction and added back each time a properties control is shown,
    ''' so its order relative to the control stays fixed.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        pnlProperties.Controls.Remove(lblPropertyTitle)
    End Sub
    ''' <summary>
    ''' Affectation de la classe cetiq au formulaire éditeur
    ''' </summary>
    ''' <param name="etiq">cEtiq</param>
    ''' <returns>booleen</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overridable Function Initialize(ByVal etiq As slEtiq.cEtiq) As Boolean
        ' On failure the properties panel is left untouched.
        If UcEtiq1.Initialize(etiq) Then
            DisplayProperties(Nothing)
            Return True
        Else
            Return False
        End If
    End Function

#Region "Load & Resize"
    ''' <summary>
    ''' géstion de la touche Delete (Suppression du controle de l'etiquette en cours)
    ''' </summary>
    ''' <param name="sender">Sender As Object</param>
    ''' <param name="e">KeyEventArgs</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub frmBaseEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Delete Then
            UcEtiq1.DeleteCurrentControl()
        End If
    End Sub
    ''' <summary>
    ''' A l'affichage de la fenetre :
    ''' </summary>
    ''' <param name="sender">Sender As Object</param>
    ''' <param name="e">e As EventArgs</param>
    ''' <remarks> 
    ''' Les controles sont toujours au minimum par rapport à leur Taille d'Origine
    ''' Aussi on modifie la taille de la fenetre afin de pouvoir afficher 
    ''' l'étiquette et toute la barre d'outils
    ''' (correspond à la zone non déplacable de l'étiquette)
    ''' </remarks>
    Private Sub frmBaseEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Docking is released so that ResizeControlToMin can give the label its minimum size.
        ' Docking goes back to Fill once the window is sized.
        UcEtiq1.Dock = DockStyle.None
        UcEtiq1.ResizeControlToMin()

        If UcEtiq1.Width > pnlProperties.Width Then
            ' Width is the toolbar plus the wider of the label and the properties panel, plus 16.
            Width = tbControls.Width + UcEtiq1.Width + 16
        Else
            Width = tbControls.Width + pnlProperties.Width + 16
        End If

        ' Height is the larger of two values plus 28: the stacked label areas, or one
        ' MinButtonSize per toolbar link. For example, 7 links at 48 gives 336.
        If pnlButtons.Height + UcEtiq1.Height + pnlProperties.Height > tbControls.CommandLinks.Count * tbControls.MinButtonSize Then
            Height = pnlButtons.Height + UcEtiq1.Height + pnlProperties.Height + 28
        Else
            Height = tbControls.CommandLinks.Count * tbControls.MinButtonSize + 28
        End If
        If Not (myParent Is Nothing) Then
            ' The parent's maxima cap the size. Without a parent, no cap applies.
            If Height > myParent.GetMaxEtiqFrmHeight Then Height = myParent.GetMaxEtiqFrmHeight
            If Width > myParent.GetMaxEtiqFrmWidth Then Width = myParent.GetMaxEtiqFrmWidth
        End If
        UcEtiq1.Dock = DockStyle.Fill
        UcEtiq1.CenterEtiq()

        Left = 0
        Top = 0
    End Sub
#End Region

#Region "Change Style / Properties"
    ''' <summary>
    ''' Changement du Style graphique des formulaires d'édition
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ChangeStyle()
        SetVisualStyle()
    End Sub
    ''' <summary>
    ''' Changement du Style graphique des formulaires d'édition
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()
        ' Any other style keeps the designer colours, which match the Silver case.
        Select Case slBase.defs.gVisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                UcEtiq1.BackColor = Color.DarkGray
                lblPropertyTitle.BackColor = Color.Black
                pnlProperties.BackColor = Color.DimGray
                pnlButtons.BackColor = Color.DimGray
                tbControls.BackColor = Color.DimGray
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                UcEtiq1.BackColor = Color.FromArgb(192, 192, 255)
                lblPropertyTitle.BackColor = System.Drawing.Color.RoyalBlue
                pnlProperties.BackColor = System.Drawing.Color.CornflowerBlue
                pnlButtons.BackColor = System.Drawing.Color.CornflowerBlue
                tbControls.BackColor = System.Drawing.Color.CornflowerBlue
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                UcEtiq1.BackColor = Color.Gainsboro
                lblPropertyTitle.BackColor = Color.DimGray
                pnlProperties.BackColor = System.Drawing.Color.Silver
                pnlButtons.BackColor = System.Drawing.Color.Silver
                tbControls.BackColor = System.Drawing.Color.Silver
        End Select
    End Sub
    ''' <summary>
    ''' Affichage des propriétés d'un controle dans le panel réservé
    ''' </summary>
    ''' <param name="etiqCtrl">cEtiqControl</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DisplayProperties(ByVal etiqCtrl As cEtiqControl)
        If Not (UcProperties Is Nothing) Then
            ' With no control selected and the page properties already shown, the panel is kept as
            ' it is rather than rebuilt.
            If etiqCtrl Is Nothing AndAlso UcProperties.GetType Is GetType(ucEtiqProp) Then Exit Sub
            pnlProperties.Controls.Remove(UcProperties)
            pnlProperties.Controls.Remove(lblPropertyTitle)
            ' The old properties control is disposed here, and reassigning the WithEvents field
            ' unhooks its ChangeControlDisplay handler.
            UcProperties.Dispose()
            UcProperties = Nothing
        End If
        If etiqCtrl Is Nothing Then
            UcProperties = New ucEtiqProp(UcEtiq1.EtiqPage)
            AddPropertiesPanel()
        Else
            ' If CreateProperty throws for an unsupported type, the previous panel has already
            ' been removed and disposed, and UcProperties stays Nothing.
            UcProperties = CreateProperty(etiqCtrl)
            AddPropertiesPanel()
            UcProperties.ChangeControlData()
        End If
    End Sub
    ''' <summary>
    ''' Création du bon objet de propriétés suivant le type du contrôle 
    ''' qui est selectionner dans l'étiquette
    ''' </summary>
    ''' <param name="etiqCtrl">cEtiqControl - Controle en cours de selection</param>
    ''' <returns>ucProp - Instance du control utilisateur de gestion des propriétés</returns>
    ''' <remarks>
    ''' Méthode à substituer dans le classes filles si on veut gérer de nouveaux
    ''' type de controle
    ''' </remarks>
    Protected Overridable Function CreateProperty(ByVal etiqCtrl As cEtiqControl) As ucProp
        ' Only text labels get a properties control here; derived editors override this to support
        ' barcodes, images and other types, and any other type throws.
        Select Case etiqCtrl.etiqCtrlType
            Case slEtiq.ctrlTypeEnum.ctrlTypeLabel
                Return New ucLabelProp(etiqCtrl)
            Case Else
                Throw New cTools.SyvozaException("Type de contrôle non supporté: " & etiqCtrl.etiqCtrlType)
        End Select
    End Function
    ''' <summary>
    ''' Prepare le flux de controle (usercontrol et label) pour l'affichage des propriétés
    ''' </summary>
    ''' <remarks>
    ''' Ajoute les objets au panel de propriétés
    ''' Initialises les propriétés
    ''' </remarks>
    Private Sub AddPropertiesPanel()
        ' The properties control is added before the title label, so the title sits behind it in
        ' z-order and WinForms lays it out first when docking; changing this order changes which
        ' control takes the space.
        pnlProperties.Controls.Add(UcProperties)
        pnlProperties.Controls.Add(lblPropertyTitle)
        ' While docked Fill, the location and size below are replaced by the layout.
        UcProperties.Dock = DockStyle.Fill
        UcProperties.Location = New System.Drawing.Point(0, 16)
        UcProperties.Name = "UcProperties"
        UcProperties.Size = New System.Drawing.Size(490, 152)

    End Sub
    ''' <summary>
    ''' Rafraichissement des propriétés (utile à la fin de l'édition d'un controle)
    ''' </summary>
    ''' <remarks>
    ''' Seul les champs modifiés dans les controles des propriétés sont actualisés
    ''' </remarks>
    Private Sub RefreshProperties()
        ' This needs UcProperties to be set; Initialize makes sure of that by showing the page
        ' properties.
        UcProperties.ChangeControlData()
    End Sub
#End Region

#Region "Save & Exit"
    ''' <summary>
    ''' Fermeture de l'éditeur d'étiquette
    ''' Gestion de l'enregistrement de l'étiquette
    ''' </summary>
    ''' <returns>Boolean - true si traitement sans erreur, false sinon</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CloseEtiq() As Boolean
        ' Cancel returns False so the editor stays open. No returns True without saving. Yes saves
        ' and then returns True.
        If UcEtiq1.HasChanges Then
            Dim rep As DialogResult = SyvozaMessage.Show("Voulez vous valider les modifications de cette etiquette ?", "Confirmation de fermeture", SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If rep = DialogResult.Cancel Then Return False
            If rep = DialogResult.No Then Return True
            If rep = DialogResult.Yes Then Save()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Enregistrement de l'étiquette en cours
    ''' </summary>
    ''' <remarks>Appel de fonction passante</remarks>
    Public Sub Save()
        ' Zoom is brought back to scale 1 before the controls are preserved and the label is
        ' saved.
        ResetZoom()
        UcEtiq1.PreserveControls()
        ' MyParentForm must have been set beforehand, otherwise this call fails.
        myParent.SaveEtiq()
    End Sub
    ''' <summary>
    ''' Verifie si la définition de l'étiquette a été modifiée
    ''' </summary>
    ''' <returns>Boolean - True si modification, False sinon</returns>
    ''' <remarks>
    ''' </remarks>
    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return UcEtiq1.HasChanges
        End Get
    End Property
#End Region

#Region "Actions on buttons"

    ''' <summary>
    ''' Only the tool buttons listed here are unchecked. The caller checks the new one afterwards.
    ''' </summary>
    Protected Sub UnselectAllButtons()
        btSelect.Checked = False
        btLabel.Checked = False
        btProductMenu.Checked = False
        btBarCode.Checked = False
        btImage.Checked = False
        btLine.Checked = False
        btFidelMenu.Checked = False
    End Sub
    ''' <summary>
    ''' Selection du bouton de selection
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChooseSelectorButton()
        UnselectAllButtons()
        btSelect.Checked = True
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ctrlTypeSelector
    End Sub

#Region "Boutons ToolBar gauche"
    ''' <summary>
    ''' Selection du curseur
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btSelect_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btSelect.Click
        ChooseSelectorButton()
    End Sub

    Private Sub btLabel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btLabel.Click
        UnselectAllButtons()
        btLabel.Checked = True
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ctrlTypeLabel
    End Sub

    Private Sub btBarCode_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btBarCode.Click
        UnselectAllButtons()
        btBarCode.Checked = True
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ctrlTypeBarCode
    End Sub

    Private Sub btImage_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btImage.Click
        UnselectAllButtons()
        btImage.Checked = True
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ctrlTypeImage
    End Sub
#End Region

#Region "Zoom"
    Private Sub cmdZoomPlus_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomPlus.Click
        IncreaseZoom()
    End Sub

    Private Sub cmdZoomMoins_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomMoins.Click
        DecreaseZoom()
    End Sub

    ''' <summary>
    ''' Only three zoom levels are used: 0.5, 1 and 2. Scale is relative, so each step multiplies by
    ''' 2 or by 1/2. For example 0.5 goes to 1, and 1 goes to 2; at 2 nothing happens.
    ''' </summary>
    Private Sub IncreaseZoom()
        ' The exact match on Single works because only 0.5, 1 and 2 are ever stored, and all of
        ' them are exact in binary.
        Select Case currentScale
            Case 0.5F
                UcEtiq1.Scale(New SizeF(2, 2))
                currentScale = 1
                UcEtiq1.CenterEtiq()
            Case 1.0F
                UcEtiq1.Scale(New SizeF(2, 2))
                currentScale = 2
                UcEtiq1.CenterEtiq()
        End Select
    End Sub

    ''' <summary>
    ''' This mirrors IncreaseZoom. At 0.5 nothing happens.
    ''' </summary>
    Private Sub DecreaseZoom()
        Select Case currentScale
            Case 1.0F
                UcEtiq1.Scale(New SizeF(1 / 2, 1 / 2))
                currentScale = 1 / 2
                UcEtiq1.CenterEtiq()
            Case 2.0F
                UcEtiq1.Scale(New SizeF(1 / 2, 1 / 2))
                currentScale = 1
                UcEtiq1.CenterEtiq()
        End Select
    End Sub

    ''' <summary>
    ''' With only three levels, a single step in the right direction always gets back to scale 1.
    ''' </summary>
    Private Sub ResetZoom()
        Select Case currentScale
            Case 1.0F
            Case 2.0F
                DecreaseZoom()
            Case 0.5F
                IncreaseZoom()
        End Select
    End Sub
#End Region

#Region "Boutons OK - Cancel"
    ''' <summary>
    ''' Bouton de sauvegarde et fermeture
    ''' </summary>
    ''' <param name="sender">Sender As Object</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks></remarks>
    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' OK always saves, even when HasChanges is False, and then asks the parent to close.
        Save()
        myParent.CloseEtiq()
    End Sub
    ''' <summary>
    ''' Bouton de fermeture sans sauvegarde
    ''' </summary>
    ''' <param name="sender">Sender As Object</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks></remarks>
    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' The parent closes the editor only if the user did not cancel the confirmation.
        If CloseEtiq() Then myParent.CloseEtiq()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' gestion de l'évènement Selector
    ''' </summary>
    ''' <remarks>Selection du bouton selector lors de l'édition d'un controle</remarks>
    Private Sub BackToSelector() Handles UcEtiq1.BackToSelector
        ChooseSelectorButton()
    End Sub
    ''' <summary>
    ''' gestion de l'évènement DisplayProperties
    ''' </summary>
    ''' <param name="etiqCtrl">cEtiqControl - Controle en cours d'édition</param>
    ''' <remarks>Affichage du panel de propriétés du controle en cours d'édition</remarks>
    Private Sub DisplayPropertiesHandler(ByVal etiqCtrl As cEtiqControl) Handles UcEtiq1.DisplayProperties
        DisplayProperties(etiqCtrl)
    End Sub
    ''' <summary>
    ''' gestion de l'évènement ChangeControlForm
    ''' </summary>
    ''' <remarks>Rafraichissement des propriétés lors du deplacement d'un controle</remarks>
    Private Sub RefreshPropertiesHandler() Handles UcEtiq1.ChangeControlForm
        RefreshProperties()
    End Sub
    ''' <summary>
    ''' gestion de l'évènement ChangeControlDisplay
    ''' </summary>
    ''' <remarks>Rafraichissement du controle lors de la modification d'une de ces propriétés</remarks>
    Private Sub UcProperties_ChangeControlDisplay() Handles UcProperties.ChangeControlDisplay
        UcEtiq1.RefreshControl()
    End Sub
    ''' <summary>
    ''' gestion de l'évènement CheckedChanged
    ''' </summary>
    ''' <remarks>
    ''' Affichage des champs dans la taille délimitant le nombre de 
    ''' caractères Maximaux possibles
    ''' </remarks>
    Private Sub chkTestMaxSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTestMaxSize.CheckedChanged
        ' The label is redrawn either with fields filled to their maximum allowed length or with
        ' normal content.
        If chkTestMaxSize.Checked Then
            UcEtiq1.DisplayMaxChars()
        Else
            UcEtiq1.DisplayNormalChars()
        End If
    End Sub

End Class
