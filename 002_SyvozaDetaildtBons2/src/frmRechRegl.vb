' Search dialog for customer payments, built on frmBaseRech: the column descriptors go to the base
' grid, and each action reruns the search once its detail form returns OK. Zoom and delete both
' read the payment id from grid column 0. Adding pre-fills the customer when exactly one is
' selected globally. Deleting marks every linked invoice as unpaid, removes the link rows and the
' payment, and saves all of it in one SubmitChanges call. Three checkbox states are saved and
' restored per form through the dialog option manager.
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.Detail.dtBons2.ERegl
Public Class frmRechRegl
    Inherits frmBaseRech

    Public Enum colDef
        id
        idClient
        nomClient
        dateSaisie
        dateRegl
        montant
        solde
        modeRegl
        numRemise
        lastCol
    End Enum
    ''' <summary>
    ''' Entries follow the colDef order, so index 0 is the payment id that ZoomGrid and DeleteRegl
    ''' read through column 0.
    ''' </summary>
    Private myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) From {
        New cGridColDesc("Numéro", cGridColDesc.gridColType.gridInteger),
        New cGridColDesc("idClient", cGridColDesc.gridColType.gridInteger, 1),
        New cGridColDesc("Client", cGridColDesc.gridColType.gridString),
        New cGridColDesc("Date saisie", cGridColDesc.gridColType.gridDateTime),
        New cGridColDesc("Date encaissement", cGridColDesc.gridColType.gridDateTime),
        New cGridColDesc("Montant", cGridColDesc.gridColType.gridDouble, 2),
        New cGridColDesc("Solde", cGridColDesc.gridColType.gridDouble, 2),
        New cGridColDesc("Mode", cGridColDesc.gridColType.gridString),
        New cGridColDesc("N° remise", cGridColDesc.gridColType.gridInteger)}

    Public Sub New()
        InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = myColList
    End Sub

    ''' <summary>
    ''' Shadows hides the base method instead of overriding it, so the icon is set only when the
    ''' call goes through a frmRechRegl reference.
    ''' </summary>
    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
        MyBase.SetIcon(My.Resources.fact_Regl_16)

        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        Using frmReg = New frmReglDetail()
            If frmReg.ShowDialog(CInt(gridRow(0))) = Windows.Forms.DialogResult.OK Then
                ProcessStartSearch()
            End If
        End Using
    End Sub

    Private Sub AddRegl()
        Using frmReg = New frmReglDetail()
            ' The customer is pre-filled only when exactly one is selected; with none or several,
            ' the user picks it in the detail form.
            If Syvoza.slCommun.defs.gClientSelector.SelectedElemCount = 1 Then
                frmReg.IdClient = Syvoza.slCommun.defs.gClientSelector.SelectedElemId
            End If
            If frmReg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ProcessStartSearch()
            End If
        End Using
    End Sub

    Private Sub DeleteRegl()

        ' A value below 1 means no data row is selected, because row 0 is the grid header.
        If fgResult.RowSel < 1 Then Exit Sub 'on vérifie qu'il y a un curseur 

        If SyvozaMessage.Show("L'effacement d'un règlement marque les factures qui lui sont liées comme non réglées.", "Confirmez-vous l'opération ?",
                              "Règlements", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Dim idReglement As Integer = CInt(fgResult(fgResult.RowSel, 0)) 'Identifiant du règlement

            Using dc = New dcReglementDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
                ' First throws if the payment no longer exists in the database.
                Dim regl = (From r In dc.Reglement Where r.id = idReglement).First 'règlement à effacer
                For Each rglFact As Regl_Fact In regl.Regl_Fact
                    rglFact.FactureAvoir.etat = fact_etat.notRegl 'on repasse la facture à non réglée
                Next
                ' Link rows are queued for deletion before their payment, and one SubmitChanges
                ' sends the invoice state changes and both deletions together.
                dc.Regl_Facts.DeleteAllOnSubmit(regl.Regl_Fact)
                dc.Reglement.DeleteOnSubmit(regl)

                dc.SubmitChanges()

            End Using
            ProcessStartSearch() 'on relance la recherche
        End If

    End Sub

    Private Sub btAddRegl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAddRegl.Click
        AddRegl()
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()

        Syvoza.slBase.defs.gDialogOptMgr.SetOption(Me, chkAllPeriods)
        Syvoza.slBase.defs.gDialogOptMgr.SetOption(Me, chkNonPointe)
        Syvoza.slBase.defs.gDialogOptMgr.SetOption(Me, chkRegl)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()

        Syvoza.slBase.defs.gDialogOptMgr.GetOption(Me, chkAllPeriods, False)
        ' When nothing has been saved yet, chkNonPointe defaults to checked and the other two
        ' default to unchecked.
        Syvoza.slBase.defs.gDialogOptMgr.GetOption(Me, chkNonPointe, True)
        Syvoza.slBase.defs.gDialogOptMgr.GetOption(Me, chkRegl, False)
    End Sub

    Private Sub btDeleteRegl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDeleteRegl.Click
        DeleteRegl()
    End Sub
End Class
