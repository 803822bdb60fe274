''' <summary>
''' Provides the property panel for a WinForms Label on the label editor. ChangeControlData reads
''' the wrapped Label's border, font, color, text and alignment into the editor widgets, then calls
''' the base version. Each event handler writes one edit back to the Label and then calls
''' SendChangeControlDisplay to announce the change. The border and alignment handlers do nothing
''' while m_initializing is set, so filling the widgets does not write back to the Label. m_font and
''' m_color keep the current values between dialog openings.
''' </summary>
Public Class ucLabelProp

    Inherits ucCtrlProp

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    End Sub

    Public Sub New(ByVal etiqCtrl As slEtiq.cEtiqControl)
        MyBase.New(etiqCtrl)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    End Sub

#End Region

#Region "Variables Privées"
    ''' <summary>
    ''' Current font: it is shown in the font labels and preloaded into the font dialog. It is only
    ''' assigned through SetFontDisplay.
    ''' </summary>
    Private m_font As Font
    ''' <summary>
    ''' Current text color used to preload the color dialog. ChangeControlData reloads it from the
    ''' Label.
    ''' </summary>
    Private m_color As Color
#End Region

#Region "Méthodes Publiques"
    Public Overrides Sub ChangeControlData()
        ' Only FixedSingle checks the box, so a Fixed3D border shows as unchecked.
        Me.chkBorder.Checked = CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).BorderStyle = BorderStyle.FixedSingle
        Me.SetFontDisplay(Me.m_etiqCtrl.WindowsControl.Font)
        Me.m_color = Me.m_etiqCtrl.WindowsControl.ForeColor
        Me.tbTexte.Value = Me.m_etiqCtrl.WindowsControl.Text

        ' Only the three top alignments match a radio button. Any other TextAlign leaves the
        ' radios in their previous state.
        Select Case CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).TextAlign
            Case ContentAlignment.TopCenter
                Me.rbCenter.Checked = True
            Case ContentAlignment.TopLeft
                Me.rbLeft.Checked = True
            Case ContentAlignment.TopRight
                Me.rbRight.Checked = True
        End Select

        MyBase.ChangeControlData()
    End Sub
#End Region

#Region "Gestion des evnts de la fenetre"
    Private Sub chkBorder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBorder.CheckedChanged
        ' Without this guard, setting Checked from ChangeControlData would rewrite the Label and
        ' raise a change during loading.
        If Not m_initializing Then
            If Me.chkBorder.Checked Then
                CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).BorderStyle = BorderStyle.FixedSingle
            Else
                CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).BorderStyle = BorderStyle.None
            End If
            Me.SendChangeControlDisplay()
        End If
    End Sub

    Private Sub btChangeFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeFont.Click
        ' The dialog opens on the current font, so Cancel leaves the Label and labels untouched.
        Me.dlgFont.Font = Me.m_font
        If Me.dlgFont.ShowDialog() = DialogResult.OK Then
            Me.SetFontDisplay(Me.dlgFont.Font)
            ' SetFontDisplay has just stored the dialog's font in m_font, so the Label receives
            ' the chosen font.
            Me.m_etiqCtrl.WindowsControl.Font = Me.m_font
            Me.SendChangeControlDisplay()
        End If
    End Sub

    Private Sub SetFontDisplay(ByVal aFont As Font)
        Me.m_font = aFont
        Me.lblFontName.Text = Me.m_font.FontFamily.GetName(1)
        ' CInt rounds half to even, so a size of 10.5 shows as 10 and 11.5 shows as 12.
        Me.lblFontSize.Text = "Taille: " & CInt(Me.m_font.Size).ToString
        Me.lblFontStyle.Text = "Style: "
        ' Each style flag is tested separately. Bold plus Underline gives "Style: Gras Souligné ",
        ' and "Standard" appears only when no flag is set.
        If (Me.m_font.Style And FontStyle.Bold) <> FontStyle.Regular Then Me.lblFontStyle.Text &= "Gras "
        If (Me.m_font.Style And FontStyle.Italic) <> FontStyle.Regular Then Me.lblFontStyle.Text &= "Italique "
        If Me.m_font.Style = FontStyle.Regular Then Me.lblFontStyle.Text &= "Standard "
        If (Me.m_font.Style And FontStyle.Strikeout) <> FontStyle.Regular Then Me.lblFontStyle.Text &= "Barré "
        If (Me.m_font.Style And FontStyle.Underline) <> FontStyle.Regular Then Me.lblFontStyle.Text &= "Souligné "
        Me.tt.SetToolTip(Me.lblFontName, Me.lblFontName.Text)
        Me.tt.SetToolTip(Me.lblFontSize, Me.lblFontSize.Text)
        Me.tt.SetToolTip(Me.lblFontStyle, Me.lblFontStyle.Text)
    End Sub

    Private Sub btColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btColor.Click
        Me.dlgColor.Color = m_color
        If Me.dlgColor.ShowDialog() = DialogResult.OK Then
            Me.m_color = Me.dlgColor.Color
            CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).ForeColor = Me.m_color
            Me.SendChangeControlDisplay()
        End If

    End Sub

    ''' <summary>
    ''' Switching radios can fire CheckedChanged on both the cleared and the newly checked button.
    ''' Each call writes the alignment of whichever radio is checked and raises the change again.
    ''' </summary>
    Private Sub SetAlignement()
        If Not m_initializing Then
            If Me.rbLeft.Checked Then
                CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).TextAlign = ContentAlignment.TopLeft
            ElseIf rbCenter.Checked Then
                CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).TextAlign = ContentAlignment.TopCenter
            ElseIf rbRight.Checked Then
                CType(Me.m_etiqCtrl.WindowsControl, System.Windows.Forms.Label).TextAlign = ContentAlignment.TopRight
            End If

            Me.SendChangeControlDisplay()
        End If
    End Sub

    Private Sub rbLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLeft.CheckedChanged
        Me.SetAlignement()
    End Sub

    Private Sub rbCenter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCenter.CheckedChanged
        Me.SetAlignement()
    End Sub

    Private Sub rbRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRight.CheckedChanged
        Me.SetAlignement()
    End Sub

    Private Sub tbTexte_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTexte.Leave
        ' The text is committed when focus leaves the box. Enter also commits it, and a later
        ' Leave commits it again.
        Me.m_etiqCtrl.WindowsControl.Text = Me.tbTexte.Text
        Me.SendChangeControlDisplay()
    End Sub

    Private Sub tbTexte_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbTexte.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.m_etiqCtrl.WindowsControl.Text = Me.tbTexte.Text
            Me.SendChangeControlDisplay()
            ' Marks the Enter key as handled, so it is not processed further once the text is
            ' committed.
            e.Handled = True
        End If
    End Sub
#End Region
End Class
