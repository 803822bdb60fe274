' Provides a base dialog that gates showing on an access level and a user right. It restores and
' saves its window state and options through gDialogOptMgr, applies the global visual style, and
' routes F1 to help and other keys to the main form. CheckRights records the previous level and
' whether the check passed. ShowDialog relies on that flag to skip a second check, and Dispose
' relies on it to revert the level. Derived dialogs override LoadDialogOptions and
' SaveDialogOptions, which run only when gDialogOptMgr exists.
Imports C1.Win.C1Ribbon

Public Class frmBaseDlg

#Region "Propriétés"

    ''' <summary>
    ''' When this is None and RequiredAccess is Aucun, ShowDialog performs no rights check at all.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.DescriptionAttribute("Niveau d'accés requis pour l'accès à la boite de dialogue"),
     System.ComponentModel.Category("Syvoza")>
    Protected Property RequiredLevel() As AccessLevel = AccessLevel.None

    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.DescriptionAttribute("Type d'access requis pour l'accès à la boite de dialogue"),
     System.ComponentModel.Category("Syvoza")>
    Protected Property RequiredAccess() As UserAccess = UserAccess.Aucun

    ''' <summary>
    ''' When set, the level saved by CheckRights is restored after a failed check, or on dispose
    ''' after a passed one.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.DescriptionAttribute("Retour au niveau utilisateur précédent à la sortie"),
     System.ComponentModel.Category("Syvoza")>
    Protected Property RevertToOldLevel() As Boolean

    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.DescriptionAttribute("Conservation de la position de la fenêtre"),
     System.ComponentModel.Category("Syvoza")>
    Public Overridable Property KeepDialogPosition() As Boolean = True

    ''' <summary>
    ''' When this is Aucun, F1 opens the table of contents. Otherwise its numeric value is used as
    ''' the topic id.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.DescriptionAttribute("Index dans le fichier d'aide"),
     System.ComponentModel.Category("Syvoza")>
    Public Overridable Property HelpIndex() As HelpPage = HelpPage.Aucun

#End Region


#Region "Déclarations"

    Private oldLevel As AccessLevel
    ''' <summary>
    ''' This is True only after a CheckRights call that passed.
    ''' </summary>
    Private rightsChecked As Boolean
    Private hasIcon As Boolean
    ''' <summary>
    ''' Only the controls this dialog disabled itself are kept here, so EnableControls never enables
    ''' a control that was already disabled.
    ''' </summary>
    Private _disabledCtrlList As New List(Of Control)

#End Region


#Region "Constructeur et destructeur"

    Public Sub New()
        InitializeComponent()

        ' This flag is shared, so it turns off the cross-thread check for every control in the
        ' process, not only this dialog.
        Control.CheckForIllegalCrossThreadCalls = False
    End Sub

#End Region


#Region "Méthodes"

	''' <summary>
	''' Setting hasIcon stops ShowDialog from replacing the icon with the default one, so call this
	''' before showing.
	''' </summary>
	Protected Sub SetIcon(ByVal img As Bitmap)
		hasIcon = True
		Icon = Syvoza.slTools.cTools.GetIcon(img)
	End Sub

	''' <summary>
	''' Overloads hides Form.ShowDialog by signature, so the rights check runs only when the call
	''' goes through a frmBaseDlg-typed reference.
	''' </summary>
	Overloads Function ShowDialog() As DialogResult
		If RequiredAccess <> UserAccess.Aucun OrElse RequiredLevel <> AccessLevel.None Then
			' A dialog on which CheckRights already passed is not checked a second time here.
			If Not rightsChecked AndAlso Not CheckRights() Then
				Return System.Windows.Forms.DialogResult.Abort
			End If
		End If

		If Not hasIcon Then
			Icon = Syvoza.slTools.cTools.GetIcon(My.Resources.Syvoza_corners_16)
		End If

		tTip.ToolTipTitle = Me.Text

		Return MyBase.ShowDialog()
    End Function

    Private Sub frmBaseDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' At design time no global managers are used.
        If MyBase.DesignMode Then Return

        If gDialogOptMgr IsNot Nothing Then
            LoadDialogState()
            LoadDialogOptions()
        End If

        SetVisualStyle()
    End Sub


    Protected Overridable Sub SetVisualStyle()
        SuspendLayout()

		VisualStyle = gVisualStyle
		backColor = Utils.GetBackColor()

		ChangeC1(Me)

		ResumeLayout()
	End Sub


	''' <summary>
	''' Recurses depth-first through all nested controls. The match is on the exact type name, so a
	''' class derived from C1Label is left unchanged.
	''' </summary>
	Private Sub ChangeC1(ByVal mainCtrl As Control)
		For Each ctrl As Control In mainCtrl.Controls
			If ctrl.GetType().Name = "C1Label" Then
				CType(ctrl, C1.Win.C1Input.C1Label).BorderStyle = BorderStyle.None
				CType(ctrl, C1.Win.C1Input.C1Label).BackColor = Color.Transparent
			End If
			ChangeC1(ctrl)
		Next
	End Sub

	Protected Sub LoadDialogState()
		If _KeepDialogPosition Then
			gDialogOptMgr.LoadDlgState(Me)
		Else
			WindowState = FormWindowState.Normal
		End If

		' The first call moves forward in tab order from Controls(0), and the second moves back
		' one step from wherever focus landed. An empty Controls collection throws, and the error
		' is ignored.
		If ActiveControl Is Nothing Then
			Try
				Me.SelectNextControl(Me.Controls(0), True, True, True, False)
				Me.SelectNextControl(ActiveControl, False, True, True, False)
			Catch ex As Exception

			End Try
			
		End If
    End Sub

    Protected Sub SaveDialogState()
        gDialogOptMgr.SaveDlgState(Me)
    End Sub

    ''' <summary>
    ''' A missing level fails at once when noMessage is set, and no prompt appears. Otherwise the
    ''' code asks for a level change. For a missing right, ChangeLevel() is tried and the right is
    ''' tested again. With noMessage, retour can never return to True once a check has failed.
    ''' </summary>
    Protected Function CheckRights(Optional ByVal noMessage As Boolean = False) As Boolean
        oldLevel = gAccessRights.GetLevel()
        rightsChecked = False

        Dim retour As Boolean = True

        'vérif niveau
        If Not gAccessRights.HasLevel(RequiredLevel) Then
            If noMessage Then
                retour = False
            Else
                If Not gAccessRights.ChangeLevel(RequiredLevel) Then
                    slTools.SyvozaMessage.Show(My.Resources.Resources.ErrorDroitsDAccesInsuffisants, My.Resources.Resources.TitleErreurDAcces, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    If RevertToOldLevel Then gAccessRights.ChangeLevel(oldLevel)
                    Return False
                End If
            End If
        End If

        'vérif accéss
        If RequiredAccess <> UserAccess.Aucun Then
            If Not gAccessRights.HasAccess(RequiredAccess) Then
                If noMessage Then
                    retour = False
                Else
                    'Try changing the user level
                    gAccessRights.ChangeLevel()
                    If Not gAccessRights.HasAccess(RequiredAccess) Then
                        slTools.SyvozaMessage.Show(My.Resources.Resources.ErrorDroitsDAccesInsuffisants, My.Resources.Resources.TitleErreurDAcces, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        If RevertToOldLevel Then gAccessRights.ChangeLevel(oldLevel)
                        retour = False
                    Else
                        retour = True
                    End If
                End If
            End If
        End If

        rightsChecked = retour
        Return retour
    End Function

    ''' <summary>
    ''' Only the top-level controls are visited, and the excluded ones are matched by reference.
    ''' Calling this twice adds further controls to the same list.
    ''' </summary>
    Protected Sub DisableControls(ParamArray excluded() As Object)
        For Each ctrl As Control In Me.Controls
            If Array.IndexOf(excluded, ctrl) < 0 AndAlso ctrl.Enabled Then
                ctrl.Enabled = False
                _disabledCtrlList.Add(ctrl)
            End If
        Next
    End Sub

    Protected Sub EnableControls()
        For Each ctrl As Control In _disabledCtrlList
            ctrl.Enabled = True
        Next
        _disabledCtrlList.Clear()
    End Sub

    Protected Overridable Sub LoadDialogOptions()

    End Sub

    Protected Overridable Sub SaveDialogOptions()

    End Sub

    ''' <summary>
    ''' The state is saved before the options, in the same order they are loaded.
    ''' </summary>
    Protected Overridable Sub CloseForm()
		If gDialogOptMgr IsNot Nothing Then
			If _KeepDialogPosition Then SaveDialogState()
			SaveDialogOptions()
        End If
    End Sub


    Private Sub frmBaseDlg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        CloseForm()
    End Sub

    ''' <summary>
    ''' Overrides return True to mark the key as handled. Dialogs pass their unhandled keys to the
    ''' main form through this method.
    ''' </summary>
    Public Overridable Function HandleApplicationKey(ByVal key As Windows.Forms.Keys, ByVal modifier As Windows.Forms.Keys) As Boolean
        Return False
    End Function

    Private Sub frmBaseDlg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F1 AndAlso gHelpFileName IsNot Nothing Then
            DisplayHelp()
            e.Handled = True
        Else
            'Transmission of the event to the main form
            Try
                ' If mainForm is not a frmBaseDlg, the cast throws and the key stays unhandled.
                If mainForm IsNot Nothing AndAlso CType(mainForm, frmBaseDlg).HandleApplicationKey(e.KeyCode, e.Modifiers) Then
                    e.Handled = True
                End If
            Catch ex As Exception

            End Try
            
        End If
    End Sub

    Protected Overridable Sub DisplayHelp()
        If _HelpIndex <> HelpPage.Aucun Then
            LaunchHelp(_HelpIndex)
        Else
            Help.ShowHelp(Me, gHelpFileName, HelpNavigator.TableOfContents)
        End If
    End Sub

    Protected Overridable Sub LaunchHelp(ByVal index As HelpPage)
        ' CStr of an enum gives its number, so Consultation_des_bons_de_commande opens topic "1",
        ' and an alias such as Admin opens its target's topic.
        Help.ShowHelp(Me, gHelpFileName, HelpNavigator.TopicId, CStr(index))
    End Sub

    Private Sub frmBaseDlg_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Uses the same condition as ShowDialog, so a dialog that required nothing never changes
        ' the level on dispose. Only a passed CheckRights is reverted here: a failed one reverts at
        ' once, and without one oldLevel was never recorded.
        If RequiredAccess <> UserAccess.Aucun OrElse RequiredLevel <> AccessLevel.None Then
            If RevertToOldLevel AndAlso rightsChecked Then gAccessRights.ChangeLevel(oldLevel)
        End If
    End Sub

#End Region

End Class
