' A Windows form that lists criteria from the database and lets the user add or delete them
' through one LINQ to SQL data context shared by every handler. Load binds the list box to the
' criteria table. Add and delete each submit their changes and then rebind the list to a fresh
' binding list. Deleting a criterion that models use asks for confirmation, then removes its link
' rows together with the criterion.
Imports Syvoza.Detail.dtCateg.ECateg
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slBase

Public Class frmCrit

#Region " Private variables "
    ''' <summary>
    ''' One context lives as long as the form, so its change tracking covers every add and delete
    ''' made here.
    ''' </summary>
    Private db As New dcCategDataContext(slConnect.defs.gDBConfigMgr.cxString)
#End Region

#Region " Constructor "
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#End Region

#Region "Load event "
    Private Sub frmCrit_Load(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles Me.Load
        lstCrit.DisplayMember = "nom"
        lstCrit.ValueMember = "id"
        lstCrit.DataSource = db.Criteres.GetNewBindingList
    End Sub
#End Region

#Region " ShowDialog override"
    ''' <summary>
    ''' Overloads hides the base ShowDialog, so these settings apply only when the call is made
    ''' through a frmCrit reference.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        Me.RequiredLevel = AccessLevel.Responsable
        Me.RevertToOldLevel = True
        Return MyBase.ShowDialog()
    End Function
#End Region

#Region " Delete button event "
    Private Sub btDelete_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles btDelete.Click
        ' With nothing selected, the delete does nothing.
        If (IsNothing(lstCrit.SelectedValue)) Then Exit Sub
        Dim idCrit As Integer = CInt(lstCrit.SelectedValue)
        Dim nb As Integer = (From m As Mod_Crit _
                             In db.Mod_Crits() _
                             Where m.idCrit = idCrit).Count()
        If (nb <> 0) Then
            Dim lst As String = db.GetCritModNoms(idCrit)
            If (SyvozaMessage.Show("Ce critère est utilisé dans " & nb & " modèles:", _
                        lst, "Confirmez-vous l'effacement ?", "Effacement", _
                        SyvozaMessageBoxButtons.YesNo, _
                        System.Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.No) Then
                Exit Sub
            End If
            ' The link rows are queued for deletion so that the single SubmitChanges below removes
            ' them together with the criterion.
            For Each a As Mod_Crit In (From m As Mod_Crit _
                             In db.Mod_Crits() _
                             Where m.idCrit = idCrit)
                db.Mod_Crits.DeleteOnSubmit(a)
            Next
        End If
        ' First throws if no criterion with this id is found.
        db.Criteres.DeleteOnSubmit((From c As Critere In db.Criteres() Where c.id = idCrit).First)
        db.SubmitChanges()
        lstCrit.DataSource = db.Criteres.GetNewBindingList
    End Sub
#End Region

#Region " Add button event "
    Private Sub btAdd_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btAdd.Click
        Dim [lib] As String = cTools.GetInput("Nom du nouveau critère", 30)
        ' Nothing from the input abandons the add.
        If (IsNothing([lib])) Then Exit Sub
        ' Names must be unique, so an existing row with the same name stops the insert.
        Dim existant As Critere = (From c As Critere In db.Criteres() Where c.nom = [lib]).FirstOrDefault
        If (Not IsNothing(existant)) Then
            SyvozaMessage.Show("Ce nom de critère existe déjà", "Erreur de saisie")
            Exit Sub
        End If
        db.Criteres.InsertOnSubmit(New Critere() With {.nom = [lib]})
        db.SubmitChanges()
        lstCrit.DataSource = db.Criteres.GetNewBindingList
    End Sub
#End Region

End Class
