' A user control for editing a label page layout held in a cEtiqPage. LoadEtiq copies the page's
' fields into the input controls, and SaveEtiq writes them back only after CheckLayout accepts
' every value. Each input's change handler sets one shared dirty flag, which HasChanged exposes.
' LoadEtiq clears that flag as its last step, so the change events raised while it fills the
' controls do not count as user edits. Ticking the printer checkbox enables the printer list and
' fills it from the installed printers the first time it is needed.
Imports Syvoza.slEtiq

Public Class ucPageLayout

    ''' <summary>
    ''' Holds the inverse of CanChange. HandleUsePrinterChanged reads CanChange, so the printer list
    ''' is enabled only when the control is editable and the printer box is ticked.
    ''' </summary>
    Private m_readOnly As Boolean = False

    <System.ComponentModel.Browsable(True), _
       System.ComponentModel.Category("Syvoza"), _
       System.ComponentModel.Description("Autorisation de modification des valeurs")> _
    Public Overridable Property CanChange() As Boolean
        Get
            Return Not m_readOnly
        End Get
        Set(ByVal Value As Boolean)
            ' Disabling pnlLayout also disables the controls it contains, which blocks editing
            ' without changing the values they show.
            m_readOnly = Not Value
            pnlLayout.Enabled = Value
        End Set
    End Property

    Private m_displayName As Boolean = True

    <System.ComponentModel.Browsable(True), _
       System.ComponentModel.Category("Syvoza"), _
       System.ComponentModel.Description("Mode d'affichage. Affiche ou cache l'éditeur de nom du layout")> _
    Public Overridable Property DisplayName() As Boolean
        Get
            Return m_displayName
        End Get
        Set(ByVal Value As Boolean)
            m_displayName = Value
            tbLayoutName.Visible = Value
            lblLayoutName.Visible = Value
        End Set
    End Property

    Private m_displayPrinter As Boolean = True

    <System.ComponentModel.Browsable(True), _
       System.ComponentModel.Category("Syvoza"), _
       System.ComponentModel.Description("Imprimante. Affiche ou cache l'imprimante")> _
    Public Overridable Property DisplayPrinter() As Boolean
        Get
            Return m_displayPrinter
        End Get
        Set(ByVal Value As Boolean)
            m_displayPrinter = Value
            chkUsePrinter.Visible = Value
            cbPrinterList.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Dirty flag shared by every change handler below. It is reset only at the end of LoadEtiq;
    ''' SaveEtiq leaves it unchanged.
    ''' </summary>
    Private m_valueChanged As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Appends each installed printer name without clearing the list first, so a second call would
    ''' add duplicates. HandleUsePrinterChanged calls it only while the list is empty.
    ''' </summary>
    Public Sub FillPrinterList()
        Dim sPrinter As String
        For Each sPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cbPrinterList.Items.Add(sPrinter)
        Next
    End Sub


    Public Sub LoadEtiq(ByVal etiqPage As cEtiqPage)
        tbLayoutName.Text = etiqPage.pageName
        tbEtiqWidth.Value = etiqPage.etiqWidth
        tbEtiqHeight.Value = etiqPage.etiqHeight
        tbSpaceWidth.Value = etiqPage.etiqSpaceWidth
        tbSpaceHeight.Value = etiqPage.etiqSpaceHeight
        tbTopSpace.Value = etiqPage.topSpace
        tbLeftSpace.Value = etiqPage.leftSpace
        tbNbEtiqCols.Value = etiqPage.nbEtiqCol
        tbNbEtiqRows.Value = etiqPage.nbEtiqRow
        chkUsePrinter.Checked = etiqPage.usePrinter

        ' Setting Checked above raises CheckedChanged when the value differs, and that handler
        ' fills the list before this lookup runs. If the saved name is not in the list, IndexOf
        ' returns -1, which leaves nothing selected.
        If chkUsePrinter.Checked AndAlso etiqPage.printerName.Length <> 0 Then
            cbPrinterList.SelectedIndex = cbPrinterList.Items.IndexOf(etiqPage.printerName)
        Else
            cbPrinterList.SelectedItem = Nothing
        End If

        chkPrintSeparatePages.Checked = etiqPage.printSeparatePages

        ' Gives focus to the top margin field so the user can start editing there.
        tbTopSpace.Select()
        ' Must come after every assignment above, because each of them can fire a handler that
        ' sets the flag.
        m_valueChanged = False
    End Sub

    Private Sub HandleUsePrinterChanged()
        ' The list is enabled only when both conditions hold; for example, a ticked box on a
        ' read-only control still leaves the list disabled.
        cbPrinterList.Enabled = chkUsePrinter.Checked And CanChange
        If chkUsePrinter.Checked Then
            If cbPrinterList.Items.Count = 0 Then
                FillPrinterList()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Writes into the caller's cEtiqPage in place. When validation fails, it returns False and
    ''' leaves every field of etiqPage as it was.
    ''' </summary>
    Public Function SaveEtiq(ByRef etiqPage As cEtiqPage) As Boolean

        If CheckLayout() Then

            etiqPage.pageName = tbLayoutName.Text
            etiqPage.etiqWidth = tbEtiqWidth.Value
            etiqPage.etiqHeight = tbEtiqHeight.Value
            etiqPage.etiqSpaceWidth = tbSpaceWidth.Value
            etiqPage.etiqSpaceHeight = tbSpaceHeight.Value
            etiqPage.topSpace = tbTopSpace.Value
            etiqPage.leftSpace = tbLeftSpace.Value
            etiqPage.nbEtiqCol = tbNbEtiqCols.Value
            etiqPage.nbEtiqRow = tbNbEtiqRows.Value
            etiqPage.usePrinter = chkUsePrinter.Checked

            If chkUsePrinter.Checked Then
                ' CheckLayout has already rejected a ticked box with no selection, so SelectedItem
                ' is not Nothing on this path.
                etiqPage.printerName = cbPrinterList.SelectedItem
            Else
                etiqPage.printerName = ""
            End If

            etiqPage.printSeparatePages = chkPrintSeparatePages.Checked

            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Runs the checks in order, shows the message for the first one that fails and stops there, so
    ''' at most one error is shown per call. Equal values pass the step checks because they use
    ''' strict less-than: a width of 20 with a horizontal step of 20 is accepted.
    ''' </summary>
    Private Function CheckLayout() As Boolean
        If CDbl(tbEtiqWidth.Value) = 0 OrElse CDbl(tbEtiqHeight.Value) = 0 Then
            slTools.SyvozaMessage.Show("La largeur et la hauteur d'une etiquette ne peuvent pas être à 0. Vérifiez les valeurs.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        ElseIf CInt(tbNbEtiqRows.Value) = 0 OrElse CInt(tbNbEtiqCols.Value) = 0 Then
            slTools.SyvozaMessage.Show("Le nombre d'étiquettes horizontal ou vertical ne peuvent pas être à 0. Vérifiez les valeurs.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        ElseIf ((CDbl(tbSpaceWidth.Value) * CInt(tbNbEtiqCols.Value)) + CDbl(tbLeftSpace.Value)) > 210.0 Then
            slTools.SyvozaMessage.Show("La largeur totale ne correspond pas à une largeur de page A4. Vérifiez les valeurs.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        ElseIf (CDbl(tbSpaceHeight.Value) * CInt(tbNbEtiqRows.Value)) + CDbl(tbTopSpace.Value) > 297.0 Then
            slTools.SyvozaMessage.Show("La hauteur totale ne correspond pas à une hauteur de page A4. Vérifiez les valeurs.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        ElseIf CDbl(tbSpaceWidth.Value) < CDbl(tbEtiqWidth.Value) Then
            slTools.SyvozaMessage.Show("La largeur d'une etiquette doit être inférieure au pas horizontal. Vérifiez les valeurs.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        ElseIf CDbl(tbSpaceHeight.Value) < CDbl(tbEtiqHeight.Value) Then
            slTools.SyvozaMessage.Show("La hauteur d'une etiquette doit être inférieure au pas vertical. Vérifiez les valeurs.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        ElseIf chkUsePrinter.Checked Then
            If cbPrinterList.SelectedItem Is Nothing Then
                slTools.SyvozaMessage.Show("Vous devez sélectionner une imprimante.", "Erreur", slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
            End If
        End If

        Return True

    End Function


    ''' <summary>
    ''' True when any input has raised a change event since the last LoadEtiq, including an edit the
    ''' user later undid.
    ''' </summary>
    Public ReadOnly Property HasChanged() As Boolean
        Get
            Return m_valueChanged
        End Get
    End Property

    ''' <summary>
    ''' This handler and those after it only mark the layout as modified. Any text change counts,
    ''' whether typed or set in code after LoadEtiq.
    ''' </summary>
    Private Sub tbTopSpace_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbTopSpace.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbLeftSpace_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbLeftSpace.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbSpaceHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSpaceHeight.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbSpaceWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSpaceWidth.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbEtiqHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEtiqHeight.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbEtiqWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEtiqWidth.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbNbEtiqCols_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNbEtiqCols.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbNbEtiqRows_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNbEtiqRows.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub tbLayoutName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbLayoutName.TextChanged
        m_valueChanged = True
    End Sub

    Private Sub chkUsePrinter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUsePrinter.CheckedChanged
        m_valueChanged = True
        ' Also refreshes the list's enabled state and fills the list the first time the box is
        ' ticked.
        HandleUsePrinterChanged()
    End Sub

    ''' <summary>
    ''' Fires on any selection change, including an index set by LoadEtiq; that one is cleared by
    ''' LoadEtiq's final reset.
    ''' </summary>
    Private Sub cbPrinterList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrinterList.SelectedIndexChanged
        m_valueChanged = True
    End Sub

    Private Sub chkPrintSeparatePages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintSeparatePages.CheckedChanged
        m_valueChanged = True
    End Sub
End Class
