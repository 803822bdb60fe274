' Resets inventory data for one or more stores and optionally rebuilds it from stock at a chosen
' date. ShowDialog first fixes the target in idSelMag: a multi-store selector on a central
' station, or the station's own store otherwise. OK, F8 or Enter in the date picker then call
' PrepareInvent. After confirmation, PrepareInvent runs ProcessPrepareInvent once per target
' store. Each call executes InventRAZ and, in stock-at-date mode, a preparation procedure.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public Class frmPrepareInvent

#Disable Warning IDE1006 ' Naming Styles
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
#Enable Warning IDE1006 ' Naming Styles
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set by ShowDialog. A value of -1 means several stores were selected, and PrepareInvent then
    ''' walks gMagSelector.SelectedElemList instead.
    ''' </summary>
    Private idSelMag As Integer

    Private Sub frmPrepareInvent_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtpDate.Value = Now
    End Sub

    ''' <summary>
    ''' Fills idSelMag and the store label before showing the form. Returns Cancel without showing
    ''' anything when the central-station selection is abandoned.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
      If slBase.defs.MyPoste.IsCentral Then
        If Not gMagSelector.SelectMultiElem Then
          Return DialogResult.Cancel
        End If
        lblMagT.Text = gMagSelector.Title
        ' Example: choosing one store gives idSelMag = that store's id; choosing three stores
        ' gives -1.
        If gMagSelector.SelectedElemCount = 1 Then
          idSelMag = gMagSelector.SelectedElemId
        Else
          idSelMag = -1
        End If
      Else
        idSelMag = slBase.defs.MyPoste.IdMag
        lblMagT.Text = slBase.defs.MyPoste.MagName
      End If
      ' The date starts disabled. It is re-enabled only through the radio-button handler when
      ' rbStockDate becomes checked.
      dtpDate.Enabled = False
      Return MyBase.ShowDialog
    End Function

    Private Sub PrepareInvent()
        If SyvozaMessage.Show(My.Resources.TxtATTENTION, _
                   My.Resources.TxtCetteProcedureVaReinitialiserToutesLesDonneesDInventaire, _
                   My.Resources.TxtConfirmezVousLOperation, _
                          "Préparation pour inventaire", _
                          SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Stop) = DialogResult.Yes Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Using fStatus As New frmStatus
                If idSelMag <> -1 Then
                    fStatus.DisplayImage = frmStatus.StatusImageEnum.doAction
                    fStatus.Show(My.Resources.TxtOperationEnCours)
                    ProcessPrepareInvent(idSelMag)
                    fStatus.Hide()
                Else
                    ' Each selected row must expose "id" and "raison_sociale". The name is shown
                    ' in the status window while that store is processed.
                    With gMagSelector.SelectedElemList
                        Dim i As Integer
                        For i = 0 To .Count - 1
                            fStatus.Show(String.Format(My.Resources.TxtFormatOperationEnCours0, CStr(.Item(i).Item("raison_sociale"))))
                            ProcessPrepareInvent(CInt(.Item(i).Item("id")))
                            fStatus.Hide()
                        Next
                    End With
                End If
            End Using
            System.Windows.Forms.Cursor.Current = Cursors.Default
            SyvozaMessage.Show(My.Resources.TxtFinDeLOperationDePreparation, My.Resources.TitlePreparationDInventaire, , MessageBoxIcon.Information)
            ' Setting DialogResult closes the modal form with OK. Answering No leaves the form
            ' open with nothing changed.
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub ProcessPrepareInvent(idMag As Integer)
        ' Commits any text typed in the picker into dtpDate.Value before the value is read below.
        dtpDate.ValidateText()

        Using Proc As New cProcExec("InventRAZ")
            ' 1800 seconds, i.e. a 30-minute command timeout for the reset.
            Proc.CommandTimeout = 1800
            Proc.AddParam("idMag", idMag)
            ' datePrep is the picked date only in stock-at-date mode; otherwise it is the current
            ' time.
            If rbStockDate.Checked Then
                Proc.AddParam("datePrep", CDate(dtpDate.Value))
            Else
                Proc.AddParam("datePrep", Now)
            End If

            Proc.Exec()
        End Using

        If rbStockDate.Checked Then
            Dim procName As String
            ' The depot variant is used only when CanUsePR is true and this store is gIdDepot.
            ' Every other store uses PrepareInventaire.
            If slCommun.Utils.CanUsePR AndAlso gIdDepot = idMag Then
                procName = "PrepareInventaireDepot"
            Else
                procName = "PrepareInventaire"
            End If
            Using Proc As New cProcExec(procName)
                Proc.AddParam("idMag", idMag)
                ' message : stock au ... > preparer inventaire
                Proc.AddParam("dateOp", CDate(dtpDate.Value).ToShortDateString)
                Proc.AddParam("dateJour", Now.ToShortDateString)

                Proc.Exec()
            End Using
        End If
    End Sub

    Private Sub frmPrepareInvent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            PrepareInvent()
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        PrepareInvent()
    End Sub

    Private Sub rbStockActuel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStockActuel.CheckedChanged
        ' The handler is wired to rbStockActuel but reads rbStockDate. Toggling the pair fires it
        ' on either change, keeping the date enabled only for stock-at-date.
        dtpDate.Enabled = rbStockDate.Checked
    End Sub

    Private Sub dtpDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDate.KeyDown
        If e.KeyCode = Keys.Enter Then
            PrepareInvent()
        End If
    End Sub
End Class
