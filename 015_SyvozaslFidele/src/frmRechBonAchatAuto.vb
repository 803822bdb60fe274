Option Explicit On
Option Infer On
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

''' <summary>
''' Listing des règles d'achat automatique, on réutilise la fenêtre de recherche d'achat
''' </summary>
''' <remarks></remarks>
Public Class frmRechBonAchatAuto
    Inherits Syvoza.slBaseGrid.frmBaseRech

    Private Enum coldef
        ''' <summary>nom du magasin</summary>
        magName
        ''' <summary>label de la règle</summary>
        label
        ''' <summary>début de la période de validité de l'offre</summary>
        debut
        ''' <summary>fin de la période de validité de l'offre</summary>
        fin
        ''' <summary>début de la validité du bon</summary>
        validDebut
        ''' <summary>fin de la validité du bon</summary>
        validFin

        ''' <summary>id du magasin, caché</summary>
        idMag

        lastCol
    End Enum

    ''' <summary>
    ''' The entries must follow the order of coldef, because grid cells are indexed by those enum
    ''' values.
    ''' </summary>
    Private myColList As New List(Of slCommun.cGridColDesc) From {
        New cGridColDesc("Magasin", cGridColDesc.gridColType.flat),
        New cGridColDesc("Label", cGridColDesc.gridColType.flat),
        New cGridColDesc("Début", cGridColDesc.gridColType.DateH),
        New cGridColDesc("Fin", cGridColDesc.gridColType.DateH),
        New cGridColDesc("Valid. début", cGridColDesc.gridColType.DateH),
        New cGridColDesc("Valid. fin", cGridColDesc.gridColType.DateH),
        New cGridColDesc("idMag", cGridColDesc.gridColType.numeric, 1)}

    ''' <summary> en réalité, on n'appelle jamais avec un idFidel, mais on le garde afin de respecter la signature standard des formulaires de recherche paramétrés</summary>
    Public Overloads Function ShowDialog(ByVal idFidel As Integer) As DialogResult
        ' idFidel is ignored.
        Return MyBase.ShowDialog
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        SetIcon(My.Resources.BonAchatAuto_16)
        ColList = myColList
        fgAllowEdit = False
        fgAllowGrouping = False
        hasTotalRow = False
        btPrint.Visible = False
    End Sub

    Protected Overrides Function FillGrid() As Integer

        'On va chercher tous les formules de bon d'achat automatiques, cela doit être trivial
        Dim es = gMagSelector.SelectedElemListOfInt
        Dim nb As Integer

        Using ctx As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Each BonAchatAutomatique record holds one article of a rule. Grouping on store,
            ' label and the four dates folds those records into one grid row per rule, since a
            ' rule has no id of its own.
            Dim flt = From r In ctx.BonAchatAutomatique
                      Join m In ctx.FournMags On r.idMag Equals m.id
                      Where es.Contains(r.idMag)
                      Group By keys = New With {m.raison_sociale, r.label, r.offreDebut, r.offreFin, r.validiteDebut, r.validiteFin, r.idMag}
                          Into Group
                      Select keys

            If Not chkShowExpired.Checked Then
                ' Expiry is judged on the voucher end date, not the offer end. A rule ending today
                ' stays visible.
                flt = flt.Where(Function(x) x.validiteFin >= DateTime.Now.Date)
            End If

            'et on charge!
            For Each r In flt
                Dim gridRow = fgResult.Rows.Add
                gridRow(coldef.label) = r.label
                gridRow(coldef.magName) = r.raison_sociale
                gridRow(coldef.debut) = r.offreDebut
                gridRow(coldef.fin) = r.offreFin
                gridRow(coldef.validDebut) = r.validiteDebut
                gridRow(coldef.validFin) = r.validiteFin
                gridRow(coldef.idMag) = r.idMag
            Next

            ' Count runs the grouped query again on the database, so it must stay inside the Using
            ' block.
            nb = flt.Count
        End Using
        Return nb
    End Function

    Protected Overrides Sub ZoomGrid(gridRow As C1.Win.C1FlexGrid.Row)
        Using ctx As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' The rule is found again by matching all six grid values. Any records sharing them
            ' are treated as one rule, shown together and deleted together.
            Dim rules = From r In ctx.BonAchatAutomatique
                          Where r.label = CStr(gridRow(coldef.label)) _
                          And r.idMag = CInt(gridRow(coldef.idMag)) _
                          And r.offreDebut = CDate(gridRow(coldef.debut)) _
                          And r.offreFin = CDate(gridRow(coldef.fin)) _
                          And r.validiteDebut = CDate(gridRow(coldef.validDebut)) _
                          And r.validiteFin = CDate(gridRow(coldef.validFin))
                          Select r

            'fabrique de la liste d'articles associés à la règle (pas si simple en Linq 2 Sql)
            Dim ress As New List(Of String)
            For Each art In rules
                ' The percentage is stored as a whole number and "p" multiplies by 100, so 15
                ' becomes 0.15 and shows as 15.00 %.
                ress.Add(String.Format("{0} - {1:p}", art.idArt, art.pourcentage / 100D))
            Next

            'Une liste de tous les articles sur lesquels la règle peut être mise en oeuvre
            'on donne la possibilité de supprimer la règle ainsi (sans repasser par le code de la fenêtre BonAchatAuto)
            Using frm As New slTools.frmList
                frm.CancelButtonLabel = My.Resources.ToutEffacer
                ' The cancel button is relabelled as delete-all, so a Cancel result from this list
                ' deletes every matched record once the deletion is confirmed.
                If frm.ShowDialog(My.Resources.ListeDesArticlesConcernés, ress) = DialogResult.Cancel _
                   AndAlso slTools.SyvozaMessage.Show("Supprimer la règle et tous ses articles ?", My.Resources.ToutEffacer,
                                                      slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    'si annulation alors supression des articles liés (normalement correspondant à la règle!)
                    ctx.BonAchatAutomatique.DeleteAllOnSubmit(rules)
                    ctx.SubmitChanges()
                    ProcessStartSearch()
                End If
            End Using
        End Using
    End Sub

    Private Sub btNewRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNewRule.Click
        Using frm As New frmBonAchatAuto
            frm.ShowDialog()
            ' The grid is reloaded only when the new-rule form reports changes.
            If frm.hasChanges Then
                ProcessStartSearch()
            End If
        End Using
    End Sub

End Class
