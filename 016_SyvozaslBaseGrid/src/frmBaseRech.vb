' Search form that sets up an element selector of the kind given by ElemSelectorType, then shows
' itself as a dialog and reacts to search results. ShowDialog is declared Shadows, so the selector
' is set up only when it is called through a frmBaseRech reference. gSelector is assigned only in
' ShowDialog, and SetDefaultHeaderTable reads it, so headers need the dialog to have been opened.
' Changing the selection disables the action buttons. F3 and the search button both start a search
' through OnStartSearch.
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.CGridPrinter
Imports Syvoza.slBase

Public Class frmBaseRech
    Private gSelector As cBaseElemSel

    <System.ComponentModel.Browsable(True), System.ComponentModel.Description("Type du sélecteur d'éléments"), System.ComponentModel.Category("Syvoza")> Public Overridable Property ElemSelectorType As FilterTableType = FilterTableType.eMagasin

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.szDialog.Enabled = True
    End Sub

    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
        Me.EnableActionButtons(False)
        ' The current selector control is taken out of the panel and passed to the new selector's
        ' constructor. The new control is added back once the type is resolved.
        Me.szDialog.Controls.Remove(Me.elemSel)
        Select Case ElemSelectorType
            Case FilterTableType.eMagasin
                Me.elemSel = New ucMagSel(Me.elemSel)
                gSelector = slCommun.defs.gMagSelector
            Case FilterTableType.eClient
                Me.elemSel = New ucClientSel(Me.elemSel)
                gSelector = slCommun.defs.gClientSelector
            Case FilterTableType.eCliMag
                Me.elemSel = New ucCliMagSel(Me.elemSel)
                gSelector = slCommun.defs.gCliMagSelector
            Case Else
                ' An unsupported type throws here, after the old selector has been removed and
                ' before anything is added back.
                Throw New Syvoza.slTools.cTools.SyvozaException("Type de selecteur d'éléments non supporté: " & CStr(CInt(ElemSelectorType)))
        End Select
        Me.szDialog.Controls.Add(Me.elemSel)
        Me.elemSel.InitSelectionMode()
        ' This goes through the overridable hook, so derived forms see the initial selection just
        ' as they see later changes.
        Me.OnElemChanged()

        Me.lblNoResult.Visible = False
        Me.btPrint.Enabled = False

        Return MyBase.ShowDialog
    End Function

    Protected Overrides Sub NoResult()
        ' canceledSearch tells an interrupted search apart from one that found nothing, so the
        ' user sees the matching message.
        If canceledSearch Then
            Me.lblNoResult.Text = My.Resources.TxtInterruption
        Else
            Me.lblNoResult.Text = My.Resources.TxtAucunResultat
        End If
        Me.lblNoResult.Visible = True
        MyBase.NoResult()
    End Sub

    Protected Overrides Sub HasResult()
        Me.lblNoResult.Visible = False
        MyBase.HasResult()
    End Sub

    Private Sub ElemChanged(ByVal sender As Object, ByVal e As EventArgs) Handles elemSel.ElemChanged
        Me.OnElemChanged()
    End Sub

    Private Sub frmBaseRech_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F3 acts only while the search button is visible and enabled, so it cannot start a search
        ' the button would refuse. Setting Handled keeps the key from being processed further.
        If e.KeyCode = Keys.F3 AndAlso Me.btSearch.Visible AndAlso Me.btSearch.Enabled Then
            Me.btSearch.Select()
            Me.OnStartSearch()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Without a date range, the header is a single bold line with the selector title. With a date
    ''' range, it is a two-row table: row 0 holds the date span and row 1 holds the title.
    ''' </summary>
    Protected Sub SetDefaultHeaderTable(Optional ByVal dateCtrl As ucDateRange = Nothing)
        If dateCtrl Is Nothing Then
            Me.cp.AddText(My.Resources.Magasins & ": " & Me.gSelector.Title, CGridPrinter.PrintStyleEnum.eBigBold)
        Else
            Me.headerTable = cp.PrepareHeaderTable
            Me.headerTable.Cells(0, 0).Text = String.Format(My.Resources.TxtPlageDeDateDu0Au1, dateCtrl.StartDateStr(), dateCtrl.EndDateStr())
            Me.headerTable.Cells(1, 0).Text = My.Resources.Magasins & ": " & Me.gSelector.Title
        End If
    End Sub

    Protected Overridable Sub OnElemChanged()
        ' Selection changes raised during form initialisation leave the buttons as they are.
        If Not Me.initializingForm Then
            Me.EnableActionButtons(False)
        End If
    End Sub

    Private Sub btSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.Click
        OnStartSearch()
    End Sub

    ''' <summary>
    ''' Derived forms override this to add work before or after the shared search.
    ''' </summary>
    Protected Overridable Sub OnStartSearch()
        ProcessStartSearch()
    End Sub
End Class
