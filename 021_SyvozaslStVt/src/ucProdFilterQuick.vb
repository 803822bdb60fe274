' Implements a product filter control whose supplier, category, sub-category, model and criteria
' boxes are filled by picking from lists read through SqlUtils and shown in frmCombo or
' frmMultiCrit dialogs. Each pick stores the chosen id in a private field behind the overridden id
' properties, writes the label into its text box, then calls RaiseFilterChanged. Picking a
' supplier, category or sub-category clears a picked model, and sub-category picking needs a
' category first because its query filters on idCat. The model query is built from every other
' active filter, and text typed in the model box is searched on while no model id is held.
Imports Syvoza.slTools
Imports Syvoza.slCommun

Public Class ucProdFilterQuick
    Inherits ucBaseProdFilter

    ''' <summary>
    ''' Backing fields for the overridden id properties; 0 means no selection in every selection and
    ''' clear routine below.
    ''' </summary>
    Private _idFourn As Integer
    Private _idCat As Integer
    Private _idMod As Integer
    Private _idCrit As Integer
    Private _idSCat As Integer

    'Liste en memoire pour eviter d y acceder en base a chaque fois
    Private lstFourn As List(Of ListItem)
    Private lstCat As List(Of ListItem)
    Private lstCrit As List(Of ListItem)

    Public Overrides ReadOnly Property ModText() As String
        Get
            ' Trimmed, so a box holding only spaces counts as empty in SelMod's length test.
            Return Trim(tbMod.Text)
        End Get
    End Property

    Public Overrides ReadOnly Property ObsText() As String
        Get
            Return Trim(tbObs.Text)
        End Get
    End Property

    Protected Overrides ReadOnly Property FournText() As String
        Get
            ' Unlike ModText and ObsText, the other labels are returned untrimmed.
            Return tbFourn.Text
        End Get
    End Property

    Protected Overrides ReadOnly Property CatText() As String
        Get
            Return tbCat.Text
        End Get
    End Property

    Protected Overrides ReadOnly Property SCatText() As String
        Get
            Return tbSCat.Text
        End Get
    End Property

    Protected Overrides ReadOnly Property CritText() As String
        Get
            Return tbCrit.Text
        End Get
    End Property


    Public Overrides Property idFourn() As Integer
        Get
            Return _idFourn
        End Get
        Set(ByVal value As Integer)
            _idFourn = value
        End Set
    End Property


    Public Overrides Property idCat() As Integer
        Get
            Return _idCat
        End Get
        Set(ByVal value As Integer)
            _idCat = value
        End Set
    End Property


    Public Overrides Property idMod() As Integer
        Get
            Return _idMod
        End Get
        Set(ByVal value As Integer)
            _idMod = value
        End Set
    End Property

    Public Overrides Property idCrit() As Integer
        Get
            Return _idCrit
        End Get
        Set(ByVal value As Integer)
            _idCrit = value
        End Set
    End Property


    Public Overrides Property idSCat() As Integer
        Get
            Return _idSCat
        End Get
        Set(ByVal value As Integer)
            _idSCat = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the name looked up for the id before the base class receives the id; the same pattern
    ''' is used by the category, model and criterion variants below.
    ''' </summary>
    Public Overrides Sub ForceIdFourn(ByVal value As Integer)
        tbFourn.Text = SqlUtils.GetStringFromBase("select raison_sociale from fournmag " & _
                                             " WITH (nolock) " & _
                                             "where id=" & value)
        MyBase.ForceIdFourn(value)

    End Sub

    Public Overrides Sub ForceIdCat(ByVal value As Integer)
        tbCat.Text = SqlUtils.GetStringFromBase("select nom from categorie " & _
                                           " WITH (nolock) " & _
                                           "where id=" & value)
        MyBase.ForceIdCat(value)
    End Sub


    Public Overrides Sub ForceIdMod(ByVal value As Integer)
        tbMod.Text = SqlUtils.GetStringFromBase("select nom from model " & _
                                                " WITH (nolock) " & _
                                                "where id=" & value)
        MyBase.ForceIdMod(value)
    End Sub

    Public Overrides Sub ForceIdCrit(ByVal value As Integer)
        tbCrit.Text = SqlUtils.GetStringFromBase("select nom from critere " & _
                                            " WITH (nolock) " & _
                                            "where id=" & value)
        MyBase.ForceIdCrit(value)
    End Sub

    ''' <summary>
    ''' Constructeur vide (pour designer)
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' No category is selected yet, so sub-category selection starts disabled.
        btSelSCat.Enabled = False

        ' Hidden at run time here; the second constructor does not touch it.
        lblDesignWarning.Visible = False

    End Sub


    ''' <summary>
    ''' Initialisation du controle a partir d'un autre BaseCtrl
    ''' </summary>
    Public Sub New(ByVal baseCtrl As ucBaseProdFilter)

        MyBase.New()

        InitializeComponent()

        InitControls(baseCtrl)

        ' Disabled after InitControls has copied the other control's state, so sub-category
        ' picking becomes available again only through SelCat.
        btSelSCat.Enabled = False

        ' When suppliers may not be shown, the whole supplier row is hidden, leaving idFourn at
        ' whatever InitControls set.
        If Not slCommun.Utils.CanShowFourn() Then
            lblFourn.Visible = False
            btSelFourn.Visible = False
            btDelFourn.Visible = False
            tbFourn.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Selection dans une liste sql
    ''' </summary>
    ''' <param name="title">Titre de la fenetre</param>
    ''' <param name="request">requete sql</param>
    ''' <param name="nom">retourne texte selectionne</param>
    ''' <returns>Id selectionne</returns>
    Private Function GetId(ByVal title As String, ByVal request As String, ByRef nom As String) As Integer

        ' Returns 0 on an empty list (with a beep) or on cancel. On an empty list nom is left
        ' untouched. Any failure is rethrown as SyvozaException.
        Try

            ' Used for queries that depend on the current filter state, so the result is never
            ' cached.
            Dim ilist As List(Of ListItem) = SqlUtils.GetListOfListItemFromDB(request)

            If ilist.Count = 0 Then
                Beep()
                Return 0
            Else

                Using dialog As frmCombo = New frmCombo
                    If dialog.ShowDialog(title, ilist) = System.Windows.Forms.DialogResult.OK Then
                        nom = dialog.Result
                        Return CInt(dialog.ResultValue)
                    Else
                        nom = ""
                        Return 0
                    End If
                End Using

            End If

        Catch ex As Exception
            ' Wraps both query errors and dialog errors, so callers see a single exception type.
            Throw New cTools.SyvozaException("Erreur de récupération de la liste", ex)
        End Try

    End Function

    ''' <summary>
    ''' Selection dans une liste d'ListeItems
    ''' </summary>
    ''' <param name="title">Titre de la fenetre</param>
    Private Function GetId(ByVal title As String, ByVal listitems As List(Of ListItem), ByRef nom As String) As Integer

        ' Differs from the query overload: an empty list shows an error message instead of a beep,
        ' and nom is still left as it was.
        If listitems.Count = 0 Then
            SyvozaMessage.Show(My.Resources.ErrorLaListeEstVide, _
                               title, _
                               SyvozaMessageBoxButtons.OK, _
                               MessageBoxIcon.Error)
            Return 0
        Else
            Using dialog As frmCombo = New frmCombo()
                If dialog.ShowDialog(title, listitems) = System.Windows.Forms.DialogResult.OK Then
                    nom = dialog.Result
                    ' ResultValue is converted with CInt, so the list values must be numeric ids.
                    Return CInt(dialog.ResultValue)
                Else
                    nom = ""
                    Return 0
                End If
            End Using
        End If

    End Function

    Private Sub SelFourn()

        Dim nom As String = ""

        ' Si la premiere utilisation
        If lstFourn Is Nothing Then
            ' Only rows with type = 1 and a non-zero id are offered, sorted by name, so 0 can keep
            ' meaning no supplier.
            lstFourn = SqlUtils.GetListOfListItemFromDB("SELECT id, raison_sociale " & _
                                        "FROM FournMag " & _
                                        " WITH (nolock) " & _
                                        "WHERE (type = 1) AND (id <> 0) " & _
                                        "ORDER BY raison_sociale")
        End If

        Dim id As Integer = GetId(My.Resources.TxtFournisseurs, lstFourn, nom)

        ' A cancelled dialog or an empty list returns 0, which leaves the current supplier
        ' untouched.
        If id <> 0 Then
            tbFourn.Text = nom
            _idFourn = id

            'cleaner et recharger filtre commercial
            CleanMod()
            RaiseFilterChanged()
        End If
    End Sub

    ''' <summary>
    ''' Clearing the supplier leaves the model as it is, unlike selecting one.
    ''' </summary>
    Private Sub btDelFourn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelFourn.Click
        tbFourn.Text = ""
        idFourn = 0
        RaiseFilterChanged()
    End Sub

    Private Sub SelCat()

        Dim nom As String = ""

        ' Si la premiere utilisation
        If lstCat Is Nothing Then
            lstCat = SqlUtils.GetListOfListItemFromDB("SELECT id, nom " & _
                                        "FROM Categorie " & _
                                        " WITH (nolock) " & _
                                        "WHERE (id <> 0) " & _
                                        "ORDER BY nom")
        End If

        ' Categories are cached like suppliers, so categories added later appear only in a new
        ' control.
        Dim id As Integer = GetId(My.Resources.TxtCategories, lstCat, nom)

        If id <> 0 Then
            tbCat.Text = nom
            idCat = id

            ' The old sub-category belongs to the previous category, so both it and any picked
            ' model are reset before sub-category picking is enabled.
            CleanMod()
            CleanSCat()
            btSelSCat.Enabled = True
            RaiseFilterChanged()
        End If


    End Sub

    ''' <summary>
    ''' Does not call CleanMod, so a model picked under the removed category remains selected.
    ''' </summary>
    Private Sub btDeleteCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteCat.Click
        tbCat.Text = ""
        idCat = 0

        CleanSCat()

        btSelSCat.Enabled = False

        RaiseFilterChanged()
    End Sub

    Private Sub SelSCat()
        Dim nom As String = ""
        ' The list depends on idCat, so it goes through the query overload and is reread at each
        ' opening; an empty list only beeps.
        Dim id As Integer = GetId(My.Resources.TxtSousCategories, _
                                  String.Format("SELECT id, nom " & _
                                                "FROM SousCategorie " & _
                                                " WITH (nolock) " & _
                                                "WHERE (idCat = {0}) " & _
                                                "ORDER BY nom", idCat), nom)


        If id <> 0 Then
            tbSCat.Text = nom
            idSCat = id

            'reset filtre commercial

            CleanMod()

            RaiseFilterChanged()
        End If
    End Sub

    Private Sub CleanSCat()
        tbSCat.Text = ""
        idSCat = 0
    End Sub

    Private Sub btDelSCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelSCat.Click

        CleanSCat()
        RaiseFilterChanged()
    End Sub

    ''' <summary>
    ''' Builds one SELECT from the active filters, joining with " AND " through separator, which
    ''' stays empty until the first condition is added.
    ''' </summary>
    Private Sub SelMod()
        Dim nom As String = ""

        Dim request As String = "SELECT Model.id, Model.nom " & _
                                "FROM Model  WITH (nolock) "

        Dim condition As String = ""
        Dim separator As String = ""

        If idCat <> 0 Then
            ' With a sub-category the filter applies directly to Model.idSCat; without one, the
            ' join lets models of every sub-category in the category match. Example: idCat = 3,
            ' idSCat = 0, idFourn = 7 gives a join plus "WHERE SousCategorie.idCat = 3 AND idFourn
            ' = 7".
            If idSCat <> 0 Then
                condition = "Model.idSCat = " & idSCat
            Else
                request += "INNER JOIN SousCategorie " & _
                           "ON Model.idSCat = SousCategorie.id"
                condition = "SousCategorie.idCat = " & idCat
            End If
            separator = " AND "
        End If

        If idFourn <> 0 Then
            condition += separator & "idFourn = " & idFourn
            separator = " AND "
        End If

        ' The observation filter is a starts-with match, while the model name below matches
        ' anywhere in the name.
        If tbObs.Text.Length <> 0 Then
            condition += separator & cTools.PrepareSQLLikeSearch("obsMod", cTools.SearchMode.StartsWith, tbObs.Text)
            separator = " AND "
        End If

        ' Typed model text is used as a search only while no model id is held; once a model is
        ' picked its name would otherwise narrow the list to itself.
        If idMod = 0 AndAlso ModText.Length <> 0 Then
            condition += separator & _
                         cTools.PrepareSQLLikeSearch("Model.nom", cTools.SearchMode.Everywhere, ModText)
            separator = " AND "
        End If


        'test visibilite des modeles

        If Me.onlyVisibleMod Then condition += separator & " Model.visible = 'True'"

        ' With no active filter the WHERE clause is left out and every model is listed.
        If condition.Length <> 0 Then request += " WHERE " & condition

        request += " ORDER BY Model.nom"

        Dim id As Integer = GetId(My.Resources.TxtModeles, request, nom)

        If id <> 0 Then
            tbMod.Text = nom
            idMod = id

            RaiseFilterChanged()
        End If

    End Sub

    ''' <summary>
    ''' Acts only on a held id, so text typed as a search is kept when upstream filters change.
    ''' </summary>
    Private Sub CleanMod()
        If idMod <> 0 Then
            idMod = 0
            tbMod.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Unlike CleanMod, this always clears the text, including a typed search.
    ''' </summary>
    Private Sub btDelMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelMod.Click
        idMod = 0
        tbMod.Text = ""
        RaiseFilterChanged()
    End Sub

    ''' <summary>
    ''' Opens a multi-select dialog over all criteria, seeded with the current critArray and critOr.
    ''' </summary>
    Private Sub SelCrit()

        Try
            ' Si la premiere utilisation
            If lstCrit Is Nothing Then
                lstCrit = SqlUtils.GetListOfListItemFromDB("select id, nom from critere " & " WITH (nolock) " & "ORDER BY nom")
            End If

            If lstCrit.Count = 0 Then
                SyvozaMessage.Show(My.Resources.ErrorLaListeEstVide, _
                                   My.Resources.TxtCriteres, _
                                   SyvozaMessageBoxButtons.OK, _
                                   MessageBoxIcon.Error)
                ' Exit Sub inside Try still runs the Finally block.
                Exit Sub
            End If

            Using dialog As frmMultiCrit = New frmMultiCrit
                dialog.IsOr = critOr
                If dialog.ShowDialog(lstCrit, critArray) = Windows.Forms.DialogResult.OK Then

                    ' One checked criterion is held in idCrit with critArray emptied; several are
                    ' held in critArray with idCrit at 0 and the and/or choice saved in critOr.
                    ' Zero clears everything.
                    Select Case dialog.CountChecked
                        Case 0
                            DelCrit()
                        Case 1
                            idCrit = dialog.ItemCheck
                            tbCrit.Text = dialog.ReadableCritList
                            tt.SetToolTip(tbCrit, tbCrit.Text)
                            critArray.Clear()
                        Case Else
                            idCrit = 0
                            tbCrit.Text = dialog.ReadableCritList
                            tt.SetToolTip(tbCrit, tbCrit.Text)
                            critArray = dialog.GetCritList
                            critOr = dialog.IsOr
                    End Select
                    ' Raised for every confirmed dialog, even if the checked set did not change; a
                    ' cancel raises nothing.
                    RaiseFilterChanged()
                End If
            End Using

        Catch ex As Exception
            Throw New cTools.SyvozaException(My.Resources.ErrorErreurDeRemplissageDesCriteres, ex)
        Finally
            ' Runs on success, cancel, empty list and error alike.
            If lstCrit IsNot Nothing Then lstCrit.Clear()
            lstCrit = Nothing
        End Try

    End Sub

    Private Sub DelCrit()
        idCrit = 0
        tbCrit.Text = ""
        ' The tooltip mirrors the criteria text, so it is cleared too.
        tt.SetToolTip(tbCrit, "")
        critArray.Clear()
    End Sub


    Private Sub btDelCrit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelCrit.Click
        DelCrit()
        RaiseFilterChanged()
    End Sub

    
    Private Sub tbFourn_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFourn.DoubleClick
        SelFourn()
    End Sub

    Private Sub tbFourn_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbFourn.KeyDown
        ' Enter opens the picker; e.Handled stops the key being processed further by the text box.
        If e.KeyCode = Keys.Enter Then
            SelFourn()
            e.Handled = True
        End If
    End Sub

    Private Sub btSelFourn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelFourn.Click
        SelFourn()
    End Sub

    Private Sub tbCat_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCat.DoubleClick
        SelCat()
    End Sub

    Private Sub tbCat_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbCat.KeyDown
        If e.KeyCode = Keys.Enter Then
            SelCat()
            e.Handled = True
        End If
    End Sub

    Private Sub btSelCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelCat.Click
        SelCat()
    End Sub

    Private Sub tbSCat_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSCat.DoubleClick
        ' Double-click and Enter are gated on the button state because, unlike a disabled button,
        ' the text box still receives them.
        If btSelSCat.Enabled Then SelSCat()
    End Sub

    Private Sub tbSCat_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSCat.KeyDown
        If btSelSCat.Enabled AndAlso e.KeyCode = Keys.Enter Then
            SelSCat()
            e.Handled = True
        End If
    End Sub

    Private Sub btSelSCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelSCat.Click
        SelSCat()
    End Sub

    Private Sub tbMod_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbMod.DoubleClick
        SelMod()
    End Sub

    Private Sub btSelMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelMod.Click
        SelMod()
    End Sub

    Private Sub tbMod_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbMod.KeyPress
        ' KeyDown fires before KeyPress, so by the time Enter reaches here tbMod_KeyDown has
        ' already set idMod to 0 and SelMod searches on the typed text.
        If e.KeyChar = vbCr Then
            SelMod()
            e.Handled = True
        End If
    End Sub

    Private Sub tbMod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbMod.KeyDown
        ' Any key except F3 turns the box back into free text: the held model id is dropped and
        ' the filter is refreshed on each keystroke.
        If e.KeyCode <> Keys.F3 Then
            idMod = 0
            RaiseFilterChanged()
        End If
    End Sub

    Private Sub tbCrit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCrit.DoubleClick
        SelCrit()
    End Sub

    ''' <summary>
    ''' Enter opens the criteria dialog like double-click and the button.
    ''' </summary>
    Private Sub tbCrit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbCrit.KeyDown
        If e.KeyCode = Keys.Enter Then
            SelCrit()
            e.Handled = True
        End If
    End Sub

    Private Sub btSelCrit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelCrit.Click
        SelCrit()
    End Sub

End Class
