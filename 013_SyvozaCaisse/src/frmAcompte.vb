' Collects an amount, an optional article code and an observation, and exposes them through
' read-only properties once the dialog returns OK. Pressing Enter moves focus from code to amount
' to observation, checking each field on the way. F8 or the OK button run the full check. When
' gTxMgr is not connected, the code field is disabled and every code check is skipped. CheckCodeB
' fills idArt, which CodeBarre returns.
Imports Syvoza.slStock
Imports C1.Win
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public Class frmAcompte
    ''' <summary>
    ''' Article id set by CheckCodeB: 0 for an empty or zero code, otherwise the result of
    ''' slStock.Utils.CheckCode, where -1 means the check failed.
    ''' </summary>
    Private idArt As Long

    Public ReadOnly Property Montant() As Double
        Get
            Montant = tbMontant.Value
        End Get
    End Property

    Public ReadOnly Property CodeBarre() As Long
        Get
            CodeBarre = idArt
        End Get
    End Property
    ''' <summary>
    ''' An empty observation field yields an empty string instead of DBNull.
    ''' </summary>
    Public ReadOnly Property Obs() As String
        Get
            If tbObs.Value Is DBNull.Value Then
                Obs = ""
            Else
                Obs = tbObs.Value
            End If
        End Get
    End Property

    Private Sub frmAcompte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Mise en place de la bonne icone
        SetIcon(My.Resources.CaisseAcompte_16)
        lblDesc.Visible = False

        ' Condition de saisie d'un article (on ignore l'article si mode déconnecté)
        If gTxMgr.isConnected Then
            ' Si la synchronisation est active
        Else
            ' Si mode déconnecté
            tbCodeBarre.Enabled = False
            ' With the code field disabled, focus starts on the amount.
            tbMontant.Select()
        End If

    End Sub

    ''' <summary>
    ''' The amount must be present and strictly positive, so a blank or 0 beeps and reselects it.
    ''' When connected, the code is checked again here because F8 or OK can be used without pressing
    ''' Enter in the code field. Setting DialogResult closes the modal dialog.
    ''' </summary>
    Private Sub ValidateForm()

        If tbMontant.Value Is DBNull.Value OrElse CDbl(tbMontant.Value) <= 0 Then
            Beep()
            tbMontant.Select()
            tbMontant.SelectAll()
        Else
            If gTxMgr.isConnected Then
                If Not CheckCodeB() Then
                    tbCodeBarre.Select()
                    tbCodeBarre.SelectAll()
                Else
                    DialogResult = Windows.Forms.DialogResult.OK
                End If
            Else
                DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs CheckCodeB, then shows the article description in lblDesc and its tooltip. An empty
    ''' code hides the label, code 0 shows the generic text, and any other code whose description
    ''' comes back empty shows an error and returns False. When disconnected it always returns True.
    ''' </summary>
    Private Function NewCodeValidation() As Boolean
        ' Si la synchronisation est active
        If gTxMgr.isConnected Then

            ' Vérification de l'unicité du code barre
            If CheckCodeB() Then
                If tbCodeBarre.Value Is DBNull.Value OrElse CStr(tbCodeBarre.Value).Length = 0 Then
                    lblDesc.Visible = False
                    tTip.SetToolTip(lblDesc, "")
                Else
                    ' Affichage de la désignation de l'article selon le code barre saisi
                    If CLng(tbCodeBarre.Value) = 0 Then
                        lblDesc.Text = My.Resources.TxtDivers
                    Else
                        lblDesc.Text = cArtInfo.GetArtInfo(tbCodeBarre.Value)
                        ' An empty description means no article matches the code.
                        If lblDesc.Text = "" Then
                            SyvozaMessage.Show(My.Resources.ErrorLeCodeEntreEstInvalide,
                                               My.Resources.TitleErreurDeSaisie,
                                               SyvozaMessageBoxButtons.OK,
                                               MessageBoxIcon.Error)
                            lblDesc.Visible = False
                            tTip.SetToolTip(lblDesc, "")
                            NewCodeValidation = False
                            Exit Function
                        End If
                    End If
                    tTip.SetToolTip(lblDesc, lblDesc.Text)
                    lblDesc.Visible = True
                End If
                NewCodeValidation = True
            Else
                lblDesc.Visible = False
                tTip.SetToolTip(lblDesc, "")
                NewCodeValidation = False
            End If
        Else
            NewCodeValidation = True
        End If
    End Function
    ''' <summary>
    ''' Reads Text rather than Value. For example, "" or "0" gives idArt 0 and True, "123" takes the
    ''' CheckCode result and fails on -1, and "12a" shows an error, returns False and leaves idArt
    ''' unchanged.
    ''' </summary>
    Private Function CheckCodeB() As Boolean
        Dim CB As String

        CB = tbCodeBarre.Text

        Select Case CB.Length
            Case 0 ' Article divers
                idArt = 0
                CheckCodeB = True
            Case Else
                ' Vérification que le code EAN est un nombre
                If cTools.IsInteger(CB) Then
                    If CLng(CB) <> 0 Then
                        idArt = slStock.Utils.CheckCode(CB, True)
                        CheckCodeB = (idArt <> -1)
                    Else
                        ' Article Divers
                        idArt = 0
                        CheckCodeB = True
                    End If
                Else
                    SyvozaMessage.Show(My.Resources.ErrorLeCodeEntreEstInvalide,
                           My.Resources.TitleErreurDeSaisie,
                           SyvozaMessageBoxButtons.OK,
                           MessageBoxIcon.Error)
                    CheckCodeB = False
                End If
        End Select
    End Function

    ''' <summary>
    ''' ValidateText is called first so that Value reflects the typed text before it is read.
    ''' Setting e.Handled keeps Enter from being processed further.
    ''' </summary>
    Private Sub frmAcompte_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = vbCr Then
            If Me.ActiveControl Is tbCodeBarre Then
                tbCodeBarre.ValidateText()
                If NewCodeValidation() Then
                    tbMontant.Select()
                Else
                    tbCodeBarre.SelectAll()
                End If
                e.Handled = True
            ElseIf Me.ActiveControl Is tbMontant Then
                tbMontant.ValidateText()
                If tbMontant.Value Is DBNull.Value OrElse CDbl(tbMontant.Value) <= 0 Then
                    Beep()
                    tbMontant.SelectAll()
                Else
                    tbObs.Select()
                End If
                e.Handled = True
            End If
        End If
    End Sub


    Private Sub frmAcompte_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F8 Then
            ' Focus leaves the input field before the full check runs.
            Me.ActiveControl = btOK
            ValidateForm()
        End If
    End Sub
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

End Class
