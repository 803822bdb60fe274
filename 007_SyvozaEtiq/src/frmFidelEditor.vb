' Adapts the shared label editor for loyalty-card labels. CreateProperty chooses the property
' panel for each control type. The load handler hides the menus and the image button that do not
' apply. The Fidel menu commands set the editor control UcEtiq1 to ExtDBLabel mode along with a
' loyalty field type. Opening that menu from its toolbar button goes through a simulated mouse
' press on the toolbar.
Imports Syvoza.slEtiq

Imports C1.Win.C1Command

Public Class frmFidelEditor

#Region "Property Factory"

    ''' <summary>
    ''' Maps a control's type to its property panel. DBLabel gets the loyalty-specific panel.
    ''' BarCode gets the generic barcode panel, given typeEtiqEnum.Fidel. Label falls back to the
    ''' base editor's choice.
    ''' </summary>
    Protected Overrides Function CreateProperty(ByVal etiqCtrl As slEtiq.cEtiqControl) As ucProp

        Select Case etiqCtrl.etiqCtrlType

            Case ctrlTypeEnum.DBLabel

                Return New ucFidelDBLabelProp(etiqCtrl)

            Case ctrlTypeEnum.BarCode

                Return New ucBarCodeProp(etiqCtrl, typeEtiqEnum.Fidel)

            Case ctrlTypeEnum.Label


                Return MyBase.CreateProperty(etiqCtrl)


            Case Else

                ' Any type not matched above raises NotImplementedException instead of deferring
                ' to the base implementation, so a new control type needs its own case here.
                Throw New NotImplementedException("Méthode non implémentée pour le type de contôle " & etiqCtrl.etiqCtrlType.ToString & ". Contactez Syvoza.")

        End Select

    End Function

#End Region


    ''' <summary>
    ''' Runs on Load, after the designer has built the toolbar. The hidden buttons remain
    ''' instantiated and keep their handlers.
    ''' </summary>
    Private Sub frmFidelEditor_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Masquer les menus et options pas du tout ad-hoc au projet
        btProductMenu.Visible = False
        btColisMenu.Visible = False

        btImage.Visible = False

    End Sub

    Public Overrides Function Initialize(ByVal etiq As slEtiq.cEtiq) As Boolean

        Me.Text = "Etiquette fidélité: " & etiq.name
        ' The title is set before the base initialization runs, and the base result is returned
        ' unchanged to the caller.
        Return MyBase.Initialize(etiq)

    End Function

#Region " FIDEL MENU "

    Private Sub btFidelMenu_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles btFidelMenu.Click
        ' Builds a left-button press located 2 pixels inside the top-right corner of the Fidel
        ' menu link. For example, bounds with Right=120 and Top=10 give the point (118, 12).
        Dim rect As Rectangle = Me.cmdLinkFidelMenu.Bounds
        Dim mouseArgs As New MouseEventArgs(MouseButtons.Left, 1, rect.Right - 2, rect.Top + 2, 0)
        Dim args() As Object = {mouseArgs}
        ' OnMouseDown is a non-public instance method of C1ToolBar, so it is reached through
        ' reflection on tbControls. If the toolbar has no such method, InvokeMember fails at run
        ' time rather than at compile time.
        GetType(C1ToolBar).InvokeMember("OnMouseDown", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.InvokeMethod, Nothing, Me.tbControls, args)
    End Sub

    Private Sub btFidelMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles btFidelMenu.Popup
        ' Clears the checked state of the other tool buttons first, so that only the Fidel menu
        ' button shows as active while its popup is open.
        Me.UnselectAllButtons()
        Me.btFidelMenu.Checked = True
    End Sub

    Private Sub cmdFidelNumber_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFidelNumber.Click
        ' Every command in this menu follows the same two steps: put the editor into ExtDBLabel
        ' mode, then choose the loyalty data field that the label will show.
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = slEtiq.dbLabelEnum.FidelNumber
    End Sub

    Private Sub cmdFidelMag_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelMag.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = slEtiq.dbLabelEnum.FidelMagasin
    End Sub

    Private Sub cmdFidelIntitule_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelIntitule.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelIntitule
    End Sub

    Private Sub cmdFidelNom_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelNom.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelNom
    End Sub

    Private Sub cmdFidelPrenom_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelPrenom.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelPrenom
    End Sub

    Private Sub cmdFidelNomComplet_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelNomComplet.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelPrenomNom
    End Sub

    Private Sub cmdFidelAdr_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelAdr.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelAdrLigne1
    End Sub

    Private Sub cmdFidelAdr2_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelAdr2.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelAdrLigne2
    End Sub

    Private Sub cmdFidelCP_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelCP.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelCP
    End Sub

    Private Sub cmdFidelVille_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelVille.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelVille
    End Sub

    Private Sub cmdFidelPays_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelPays.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelPays
    End Sub

    Private Sub cmdFidelDateCrea_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelDateCrea.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.DateCreaFidel
    End Sub

    Private Sub cmdFidelNumInterne_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelNumInterne.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelNumInterne
    End Sub

    Private Sub cmdFidelTxRemise_Click(sender As Object, e As ClickEventArgs) Handles cmdFidelTxRemise.Click
        UcEtiq1.currentEditMode = slEtiq.ctrlTypeEnum.ExtDBLabel
        UcEtiq1.currentDBLabelType = dbLabelEnum.FidelTxRemise
    End Sub


#End Region


End Class
