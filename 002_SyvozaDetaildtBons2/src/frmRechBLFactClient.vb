' Form built on the client delivery-note search that lets the user check several delivery or
' return notes and pass them on to cCreateFactClient. ShowDialog sets entry mode, stores the note
' type and adapts caption, button text and icon before showing the base dialog. The F8 key and the
' button both run the same routine, which reads the checked rows and closes the form on success.
Imports Syvoza.slTools
Imports Syvoza.slBase

''' <summary>
''' Permet la génération de factures ou d'avoir client à partir de plusieurs bons de livraison.
''' </summary>
''' <remarks></remarks>
Public Class frmRechBLFactClient
    Inherits frmRechBLClient


#Region "Constructeurs"

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.B2MinSizeUpdateSize

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#End Region

#Region "Show et SetModeSaisie"

    Public Shadows Function ShowDialog(ByVal _typeBL As TypeBonLivraison) As DialogResult
        MyBase.SetModeSaisie()

        typeBL = _typeBL
        Me.chkAvecFact.Visible = False
        ' Only Fact and Avoir adjust the caption, button text and icon; any other type leaves the
        ' designer values.
        Select Case Me.typeBL
            Case TypeBonLivraison.Fact
                Me.Text = "Saisie de facture client - Sélection des bons de livraison"
                Me.btFactAv.Text = "Facture (F8)"
                SetIcon(My.Resources.Fact_BL_16)
            Case TypeBonLivraison.Avoir
                Me.Text = "Saisie d'avoir client - Sélection des bons de retour"
                Me.btFactAv.Text = "Avoir (F8)"
                SetIcon(My.Resources.Avoir_BR_16)

        End Select

        Return MyBase.ShowDialog()
    End Function

#End Region

#Region "Fonctions privées diverses"

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' The invoice/credit button follows the same enabled state as the base action buttons.
        btFactAv.Enabled = enable
    End Sub
#End Region

#Region "Recherche"
    Protected Overrides Function PreProcessSearch() As Boolean
        ' The single selection is stored before the base search runs, and the base result is
        ' returned unchanged.
        elemSel.StoreMonoSelection()
        Return MyBase.PreProcessSearch()
    End Function
#End Region

#Region "OK"

    Private Sub ProcessFactAvClient()
        If Not HasRowChecked() Then
            SyvozaMessage.Show("Vous devez sélectionner au moins un bon.", "Sélection invalide", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Dim bls As List(Of Integer) = New List(Of Integer)
        For Each dRow As C1.Win.C1FlexGrid.Row In CheckedRows()
            ' The integer in column 3 of each checked row is collected with CInt, in the order
            ' CheckedRows yields them.
            bls.Add(CInt(dRow.Item(3)))
        Next
        ' A return of -1 keeps the form open; any other value closes it.
        If cCreateFactClient.ProcessFactAvClient(bls, True) <> -1 Then Me.Close()
    End Sub

    Private Sub btFactAv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFactAv.Click
        ProcessFactAvClient()
    End Sub

    Private Sub frmRechBLFactClient_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F8 acts only while the button is visible, and Handled stops further handling of the key.
        If e.KeyCode = Keys.F8 And btFactAv.Visible Then
            ProcessFactAvClient()
            e.Handled = True
        End If
    End Sub

#End Region

End Class
