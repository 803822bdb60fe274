' Shows and edits an article's stock data on top of the base article detail control: the PA, PV,
' PVS and PM prices, a markup rate and a three-part location. RefreshData fills the fields from a
' gridElemStock, CleanData empties them, and RefreshTaux derives the rate label from PV and PM.
' Each field's Validated handler reports an edit through ValueChanged with the matching
' ElemStockPart, so the owner writes the value back; the control keeps no copy of the element. The
' location is one string of three parts joined by "|", which RefreshData splits and
' EmplacementChanged rebuilds.
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public Class ucDetStockArt
    Inherits ucDetArt

    ''' <summary>
    ''' Evènement lorsque la valeur du prix ou taux de marque est changé
    ''' </summary>
    Friend Event ValueChanged(what As ElemStockPart, newVal As Object)

#Region "Display infos stock / emplacement"


    Public Overrides Function SetModelData(idMod As Integer) As String
        ' The base call runs first, so the read-only and visibility changes below apply on top of
        ' whatever it sets for the model.
        Dim modelName = MyBase.SetModelData(idMod)
        If slBase.defs.MyPoste IsNot Nothing AndAlso slBase.defs.MyPoste.IsCaisse Then
            'En mode caisse, on n'autorise jamais la modif des prix de vente
            tbPV.ReadOnly = True
            tbPVS.ReadOnly = True
            tbPA.ReadOnly = True
            tbPM.ReadOnly = True
        End If
        ' When the user may not view purchase prices, the PA field, the PM field and the rate are
        ' hidden together, because the rate is computed from PM.
        If (Not slCommun.Utils.CanViewPA()) Then
            lblPAText.Visible = False
            tbPA.Visible = False
            lblPAMText.Visible = False
            tbPM.Visible = False
            lblTxMarque.Visible = False
            lblTxMarqueText.Visible = False
        End If
        Return modelName
    End Function

    Public Sub ShowEmplacement(show As Boolean)
        ' The panel stays visible only when show is True and IsToto is True. In any other case,
        ' column 9 of the sizer grid is shrunk to size 1 so the hidden panel leaves no gap.
        If Not (show And slConnect.defs.gDBConfigMgr.IsToto) Then
            Me.pnlEmplacement.Hide()
            C1Sizer1.Grid.Columns(9).Size = 1
        End If
    End Sub

#End Region

#Region "Interaction avec les données"

    Friend Sub RefreshData(elem As gridElemStock)
        tbPA.Value = elem.pa
        tbPV.Value = elem.pv
        tbPVS.Value = elem.pvs
        tbPM.Value = elem.pam

        ' The location boxes are cleared first so that an element with no location does not keep
        ' the previous element's text.
        Me.tbAllee.Text = ""
        Me.tbRangee.Text = ""
        Me.tbHauteur.Text = ""

        'Cas d'emplacement standard
        If String.IsNullOrEmpty(elem.emplacement) = False Then
            ' If the string has fewer than three parts, the indexing throws and the exception is
            ' swallowed. Boxes filled before the failure keep their text; for example, "A" fills
            ' only Allee.
            Try
                Dim parts = elem.emplacement.Split("|"c)
                Me.tbAllee.Text = parts(0)
                Me.tbRangee.Text = parts(1)
                Me.tbHauteur.Text = parts(2)
            Catch ex As Exception
                'Vieil emplacement. On trouve pas chier.
            End Try
        End If
        RefreshTaux()
    End Sub

    Public Sub CleanData()
        Me.tbPA.Value = Nothing
        Me.tbPV.Value = Nothing
        Me.tbPVS.Value = Nothing
        Me.tbPM.Value = Nothing
        Me.lblTxMarque.Value = Nothing
        Me.tbAllee.Text = ""
        Me.tbRangee.Text = ""
        Me.tbHauteur.Text = ""
    End Sub


    Private Sub RefreshTaux()
        Try
            ' The rate is PV / PM; for example, PV 150 and PM 100 give 1.5. If PM is 0, the label
            ' is emptied. If a value cannot be converted, such as DBNull, the exception empties
            ' the label instead.
            Dim pm = CDbl(Me.tbPM.Value)
            If pm = 0 Then
                Me.lblTxMarque.Value = Nothing
            Else
                Me.lblTxMarque.Value = CDbl(Me.tbPV.Value) / pm
            End If
        Catch ex As Exception
            Me.lblTxMarque.Value = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The method always returns True. Enter on tbPVS moves focus to tbPA; on any other control,
    ''' Enter is turned into a Tab to move to the next field.
    ''' </summary>
    Public Overloads Function HandleEnterKey() As Boolean
        'Ajout des 2 tavailles lors d'un enter
        If Me.ActiveControl Is tbPVS Then
            '28/03/2012 OK pour PVS
            Me.ActiveControl = tbPA
        Else
            System.Windows.Forms.SendKeys.Send(Chr(Keys.Tab))
        End If
        Return True
    End Function

#Region "Gestion des événements"

    Private Sub tbPA_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPA.Validated
        '28/03/2012 ajout validation tbPA
        If Me.tbPA.Value Is DBNull.Value = False Then
            RaiseEvent ValueChanged(ElemStockPart.pa, Me.tbPA.Value)
        End If
    End Sub

    Private Sub tbPV_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPV.Validated
        If Me.tbPV.Value Is DBNull.Value = False Then
            RaiseEvent ValueChanged(ElemStockPart.pv, Me.tbPV.Value)
            RefreshTaux()
        End If
    End Sub

    Private Sub tbPM_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPM.Validated
        '04/01/12 passage validation pour PM (plus de taux auto sur blur PV)
        If Me.tbPM.Value Is DBNull.Value = False Then
            RaiseEvent ValueChanged(ElemStockPart.pam, Me.tbPM.Value)
            '28/03/2012 mise à jour du taux uniquement sur validation PM
            RefreshTaux()
        End If
    End Sub

    Private Sub tbPVS_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPVS.Validated
        If Me.tbPVS.Value Is DBNull.Value = False Then
            RaiseEvent ValueChanged(ElemStockPart.pvs, Me.tbPVS.Value)
        End If
    End Sub

    '24/03/2012 gestion des emplacements
    Private Sub EmplacementChanged(fieldValue As String)
        ' A "|" is rejected because it is the separator used to store the three parts; no event is
        ' raised in that case.
        If fieldValue.Contains("|") Then
            SyvozaMessage.Show(My.Resources.UnEmplacementNeDoitPasContenirLeSigne, My.Resources.TitleErreurDeSaisie)
        Else
            Dim newVal As String = String.Format("{0}|{1}|{2}", Me.tbAllee.Text.Trim, _
                                                    Me.tbRangee.Text.Trim, _
                                                    Me.tbHauteur.Text.Trim)
            ' When all three parts are blank, the stored location becomes an empty string. A
            ' partly filled location keeps its separators; for example, "A", "" and "3" give
            ' "A||3".
            If newVal = "||" Then
                newVal = ""
            End If
            RaiseEvent ValueChanged(ElemStockPart.emplacement, newVal)
        End If
    End Sub

    Private Sub tbAllee_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAllee.Validated
        Me.EmplacementChanged(Me.tbAllee.Text)
    End Sub

    Private Sub tbRengee_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRangee.Validated
        Me.EmplacementChanged(Me.tbRangee.Text)
    End Sub

    Private Sub tbHauteur_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbHauteur.Validated
        Me.EmplacementChanged(Me.tbHauteur.Text)
    End Sub

#End Region

#End Region

End Class
