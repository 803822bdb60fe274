' Builds an internal invoice or internal credit note from transfer notes sent by one depot to one
' recipient. ShowDialog records the document type, sets a note-type filter and relabels the
' selectors. InitializeDialog hides unrelated options and can fix the sending depot. On F8 or the
' button, the ids of the ticked notes go to cCreateFactInterne together with the sender and
' recipient, which creates and displays the document.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slConnect.cProcExec
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools

Public Class frmRechBLFactInterne

    ''' <summary>
    ''' Holds the document type chosen in ShowDialog, which is passed unchanged to Create.
    ''' </summary>
    Private typeBonfinal As TypeFact

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        RequiredAccess = UserAccess.ModuleBonsA

    End Sub

    Public Overloads Function ShowDialog(ByVal _typeFact As TypeFact) As DialogResult

        SetModeSaisie()

        ' The turnover display is switched off and hidden, and the search is limited to a single
        ' recipient.
        typeBonfinal = _typeFact : chkAllMag.Visible = False : rbAllFournMag.Visible = False : rbFournMag.Checked = True
        chkDisplayCA.Visible = False
        chkDisplayCA.Checked = False
        pnlCA.Visible = False
        If typeBonfinal = TypeFact.FactInterne Then
            Me.Text = "Saisie de facture interne - Sélection des bons de rétrocession"
            btFactAv.Text = "Facture (F8)"
            ' Internal invoices and internal credits list different sets of note type codes.
            filterFact = "type in (3,4)"
        ElseIf typeBonfinal = TypeFact.AvoirInterne Then
            Me.Text = "Saisie d'avoir interne - Sélection des bons de rétrocession"
            btFactAv.Text = "Avoir (F8)"
            filterFact = "type in (3,5,6)"
        End If

        rbFournMag.Text = "Destinataire"
        elemSel.Title = "Expéditeur"

        Return MyBase.ShowDialog()

    End Function

    Protected Overrides Sub InitializeDialog()

        chkAvecFact.Visible = False : chkAvecFact.Checked = False
        lblPointage.Visible = False : cbPointe.SelectedValue = 2 : cbPointe.Visible = False
        btCreaStock.Visible = False

        elemSel.Title = "Expéditeur"

        ' When gIdDepot is non-zero, the sender and the global store selector are both pinned to
        ' it. idMag is read afterwards, so it holds either the pinned depot or the existing
        ' selection.
        If gIdDepot <> 0 Then
            elemSel.MonoSelectionId = gIdDepot
            gMagSelector.MonoSelection = gIdDepot
        End If
        idMag = elemSel.MonoSelectionId

    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btFactAv.Enabled = enable

    End Sub
    Private Sub ProcessFactAv()

        If Not HasRowChecked() Then
            SyvozaMessage.Show("Vous devez sélectionner au moins un bon.", "Sélection invalide") : Return
        End If

        ' Ids are read from grid column 2 of each ticked row in grid order, with no reload from
        ' the database, unlike the supplier invoice screen.
        Dim listLivr As New List(Of Integer)
        For Each r As C1.Win.C1FlexGrid.Row In CheckedRows()
            listLivr.Add(CInt(r(2)))
        Next

        Dim creaFact As New cCreateFactInterne(idMag, idDest, listLivr)
        ' The document is dated today. The screen closes only when creation succeeds and Display
        ' returns True.
        If creaFact.Create(typeBonfinal, Now, False, 0) Then
            If creaFact.Display() Then Me.Close()
        End If

    End Sub


    '--------------------------------------------------------------------------------
    '	
    '   Facture Bl
    '	
    '--------------------------------------------------------------------------------
    Private Sub btFactAv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFactAv.Click
        ProcessFactAv()
    End Sub

    '--------------------------------------------------------------------------------
    '	
    '	TOUCHES FONCTIONS CLAVIER
    '	
    ' 	F8			Facturer BL
    '	
    '--------------------------------------------------------------------------------
    Private Sub frmRechBLFact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 acts only while the button is visible and then marks the key as handled.
        If e.KeyCode = Keys.F8 And btFactAv.Visible = True Then ProcessFactAv() : e.Handled = True
    End Sub

End Class
