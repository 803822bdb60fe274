' Base user control for picking elements through a selector object held in gElemSelector. In
' single mode a combo box is bound to the selector's ElemList. In multi mode a button opens the
' selector's own dialog, and the label shows its Title. Subclass constructors such as ucClientSel
' set gElemSelector and then call InitControls to copy a designer-placed control;
' InitSelectionMode must come after that. The initializingControl flag keeps ElemChanged silent
' until initialisation ends.
Imports System.ComponentModel
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.Controls

Public Class ucBaseElemSel
    ''' <summary>
    ''' Stays True until the end of InitSelectionMode, so binding the combo and setting its first
    ''' selection raise no ElemChanged.
    ''' </summary>
    Private initializingControl As Boolean = True

#Region "Prop"
    Protected singleSelectionMode As Boolean
    Protected gElemSelector As cBaseElemSel
    Protected lblString As String
    Protected lblVisibility As Boolean = True

    <System.ComponentModel.BrowsableAttribute(True), _
    CategoryAttribute("Syvoza"), _
    DescriptionAttribute("Passe le controle en mode de selection mono ou multi")> _
    Overridable Property SingleSelection() As Boolean
        Get
            Return (Me.singleSelectionMode)
        End Get
        Set(ByVal newValue As Boolean)
            Me.singleSelectionMode = newValue
            ' Layout is changed here only while no selector is attached; once a selector is
            ' attached, InitSelectionMode does the layout.
            If gElemSelector Is Nothing Then
                If Me.singleSelectionMode Then
                    Me.btSelectElem.Visible = False
                    Me.cbElem.Visible = True
                    ' The combo takes the label's former left position, and the label moves to the
                    ' left edge.
                    Me.cbElem.Left = Me.lblElem.Left
                    Me.lblElem.Left = 0
                Else
                    Me.cbElem.Visible = False
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.BrowsableAttribute(True), _
    CategoryAttribute("Syvoza"), _
    DescriptionAttribute("Titre du sélecteur")> _
    Overridable Property Title() As String
        Get
            Return (lblElem.Text)
        End Get
        Set(ByVal newValue As String)
            lblElem.Text = newValue
        End Set
    End Property

    <System.ComponentModel.BrowsableAttribute(True), _
    CategoryAttribute("Syvoza"), _
    DescriptionAttribute("Label visibility")> _
    Overridable Property LabelVisibility() As Boolean
        Get
            Return (lblVisibility)
        End Get
        Set(ByVal newValue As Boolean)
            lblVisibility = newValue
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Copies position, size, tab order and settings from a placeholder control; lblVisibility is
    ''' copied as a field, so the property setter is skipped.
    ''' </summary>
    Protected Sub InitControls(ByVal baseCtrl As ucBaseElemSel)
        Me.Location = New Point(baseCtrl.Location.X, baseCtrl.Location.Y)
        Me.Size = New Size(baseCtrl.Size.Width, baseCtrl.Size.Height)
        Me.TabIndex = baseCtrl.TabIndex

        Me.MonoSelectionId = baseCtrl.MonoSelectionId

        Me.SingleSelection = baseCtrl.SingleSelection

        Me.Title = baseCtrl.Title

        Me.Visible = baseCtrl.Visible

        Me.Enabled = baseCtrl.Enabled

        Me.lblVisibility = baseCtrl.lblVisibility
    End Sub

    Public Sub InitSelectionMode()
        ' With exactly one element there is nothing to choose, so the whole control is hidden;
        ' MonoSelectionId then reads the selector's SelectedElemId.
        If Me.gElemSelector.ElemCount = 1 Then
            Me.Visible = False
        ElseIf Me.singleSelectionMode Then
            Me.btSelectElem.Visible = False
            Me.cbElem.Visible = True
            Me.cbElem.Left = Me.lblElem.Left
            Me.lblElem.Left = 0

            Me.lblElem.Text = Me.lblString

            Dim dv As C1.Data.C1DataView = Me.gElemSelector.ElemList
            ' These member names must match the columns of the selector's ElemList view.
            Me.cbElem.DisplayMember = "raison_sociale"
            Me.cbElem.ValueMember = "id"
            Me.cbElem.DataSource = dv

            ' A negative value means no stored selection; for example, -1 with three items selects
            ' index 0 and writes that item's id back to the selector.
            Dim selId As Integer = Me.gElemSelector.InitMonoSelection
            If selId >= 0 Then
                Me.cbElem.SelectedValue = selId
            ElseIf Me.cbElem.Items.Count > 0 Then
                Me.cbElem.SelectedIndex = 0
                Me.gElemSelector.MonoSelection = CInt(Me.cbElem.SelectedValue)  ' champ id
            End If

            ' With the label hidden, the combo moves to the label's left, which was set to 0
            ' above.
            If Not lblVisibility Then
                Me.lblElem.Visible = False
                Me.cbElem.Left = Me.lblElem.Left
            End If
        Else
            Me.cbElem.Visible = False
            Me.lblElem.Text = Me.gElemSelector.Title
        End If

        Me.initializingControl = False
    End Sub

    ''' <summary>
    ''' Writes the combo's value back to the selector, and only when the combo is in use, which
    ''' means more than one element.
    ''' </summary>
    Public Sub StoreMonoSelection()
        If Me.gElemSelector.ElemCount > 1 Then
            Me.gElemSelector.MonoSelection = CInt(Me.cbElem.SelectedValue)  ' champ id
        End If
    End Sub

    <System.ComponentModel.BrowsableAttribute(False), _
    CategoryAttribute("Syvoza"), _
    DescriptionAttribute("Numéro de l'élément sélectionné")> _
    Property MonoSelectionId() As Integer
        Get
            If Me.gElemSelector Is Nothing Then
                Return (0)
            End If

            ' The combo is the source only when more than one element exists; otherwise the value
            ' comes from the selector itself.
            If Me.gElemSelector.ElemCount > 1 Then
                Return (CInt(Me.cbElem.SelectedValue))
            Else
                Return (Me.gElemSelector.SelectedElemId)
            End If
        End Get
        Set(ByVal value As Integer)
            ' The setter is ignored unless a selector with more than one element is attached.
            If Not (Me.gElemSelector Is Nothing) AndAlso Me.gElemSelector.ElemCount > 1 Then
                Me.cbElem.SelectedValue = value
            End If
        End Set
    End Property

    <System.ComponentModel.BrowsableAttribute(False), _
    CategoryAttribute("Syvoza"), _
    DescriptionAttribute("Nom de l'elément sélectionné")> _
    ReadOnly Property MonoSelectionName() As String
        Get
            If Me.gElemSelector Is Nothing Then
                Return ("")
            End If

            If Me.gElemSelector.ElemCount > 1 Then
                Return (Me.cbElem.Text)
            Else
                Return (Me.gElemSelector.SelectedElemName)
            End If
        End Get
    End Property

#Region "Evenements"

    ''' <summary>
    ''' Raised with the button or the combo as sender, not this control.
    ''' </summary>
    Event ElemChanged As EventHandler(Of EventArgs)

#End Region

#Region "Selection"
    Private Function SelectMultiElem() As Boolean
        ' The label and tooltip are refreshed only when the selector reports a selection;
        ' otherwise nothing changes and no event is raised.
        If Me.gElemSelector.SelectMultiElem() Then
            Me.lblElem.Text = Me.gElemSelector.Title
            Me.tTip.SetToolTip(Me.lblElem, Me.gElemSelector.Title)
            Return (True)
        Else
            Return (False)
        End If
    End Function
#End Region

#Region "Handles"
    Private Sub btSelectElem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelectElem.Click
        If Me.SelectMultiElem() Then
            RaiseEvent ElemChanged(sender, e)
        End If
    End Sub

    Private Sub cbElem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbElem.SelectedIndexChanged
        If Not Me.initializingControl Then
            RaiseEvent ElemChanged(sender, e)
        End If
    End Sub
#End Region

End Class
