' Lists the sellers of the selected stores in a search grid and lets the user edit, add, activate
' or deactivate, move to another store or reset the password of a seller. Every change is saved
' through one data context kept for the form's life. FillGrid stores each Vendeur entity in its
' row, so the button handlers cast the row's object, change it, call SubmitChanges and then update
' the visible cells. Edits and additions rerun the search instead. A second class keeps two detail
' options in a structure read from and written to the configuration store under one key.
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports System.Security.Cryptography


Public Class frmVendeursDet
    Inherits slBaseGrid.frmBaseRech


    ''' <summary>
    ''' Each value is used as a column index in grid rows, so the order must match myColList entry
    ''' for entry; lastCol equals the number of columns.
    ''' </summary>
    Public Enum colDef
        id
        nom
        prenom
        adresse
        cp
        ville
        tel1
        tel2
        nomMag
        actif
        vendObj
        lastCol
    End Enum

    Private myColList As New List(Of slCommun.cGridColDesc) From {
          New slCommun.cGridColDesc("Id", slCommun.cGridColDesc.gridColType.intCol, 1),
          New slCommun.cGridColDesc("Nom"),
          New slCommun.cGridColDesc("Prénom"),
          New slCommun.cGridColDesc("Adresse"),
          New slCommun.cGridColDesc("C.P."),
          New slCommun.cGridColDesc("Ville"),
          New slCommun.cGridColDesc("Tel 1"),
          New slCommun.cGridColDesc("Tel 2"),
          New slCommun.cGridColDesc(My.Resources.ButtonMagasin),
          New slCommun.cGridColDesc("Actif", slCommun.cGridColDesc.gridColType.chkCol),
          New slCommun.cGridColDesc("vendObj", slCommun.cGridColDesc.gridColType.noCol, 1)}

    ''' <summary>
    ''' FillGrid, ZoomGrid and the button handlers all use this context, and the rows hold entities
    ''' it tracks, so SubmitChanges here saves changes made through any row; CloseForm disposes it.
    ''' </summary>
    Private db As New ECaisse.dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)


    Public Sub New()
        MyBase.New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        Me.ColList = myColList
        fixedRows = 1
        Me.hasTotalRow = False

        Me.RequiredAccess = UserAccess.acVente
        SetIcon(My.Resources.vendeurs_16)
    End Sub

    ''' <summary>
    ''' The sellers of the stores chosen in the selector (of all its stores when chkMultiMag is
    ''' ticked), each row keeping its Vendeur object so the buttons change it through db.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim mags As List(Of Integer) = If(chkMultiMag.Checked, slCommun.defs.gMagSelector.ElemIdList(), slCommun.defs.gMagSelector.SelectedElemListOfInt())
        ' Maps store id to store name for the store column; a seller whose idMag has no entry gets
        ' an empty cell.
        Dim nomMags = SqlUtils.GetListOfListItemFromDB("SELECT id, raison_sociale FROM FournMag WHERE type = 2").ToDictionary(Function(x) x.ID, Function(x) x.Value)
        Dim vendeurs = (From v In db.Vendeurs Where mags.Contains(v.idMag) Order By v.nom, v.prenom).ToList
        For Each v In vendeurs
            With fgResult.Rows.Add
                .Item(colDef.id) = v.id
                .Item(colDef.nom) = v.nom
                .Item(colDef.prenom) = v.prenom
                .Item(colDef.adresse) = v.adresse
                .Item(colDef.cp) = v.cp
                .Item(colDef.ville) = v.ville
                .Item(colDef.tel1) = v.tel1
                .Item(colDef.tel2) = v.tel2
                .Item(colDef.nomMag) = If(nomMags.ContainsKey(v.idMag), nomMags(v.idMag), "")
                .Item(colDef.actif) = v.actif
                .Item(colDef.vendObj) = v
            End With
        Next
        Return vendeurs.Count
    End Function

    Protected Overrides Sub CloseForm()
        db.Dispose()
        MyBase.CloseForm()
    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        btChangeActiveState.Enabled = enable
        btResetPass.Enabled = enable
        btChangeMag.Enabled = enable
        MyBase.EnableActionButtons(enable)
    End Sub

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Dim id = CInt(gridRow(colDef.id))

        ' First throws if the row's id no longer exists. The dialog edits the tracked entity
        ' directly, so on OK, SubmitChanges saves it and the search reruns to refresh the row.
        Dim v = (From x In db.Vendeurs Where x.id = id).First
        Using frm As New frmVendeurEditDet
            If frm.ShowDialog(v) = DialogResult.OK Then
                db.SubmitChanges()
                ProcessStartSearch()
            End If

        End Using

    End Sub

    Private Sub btResetPass_Click(sender As Object, e As EventArgs) Handles btResetPass.Click
        Dim gridRow = SelectedRow

        Dim bytes(3) As Byte
        Using rng = RandomNumberGenerator.Create()
            rng.GetBytes(bytes)
        End Using
        ' Four random bytes read as an unsigned value, taken modulo 9000 and raised by 1000,
        ' always give a code from 1000 to 9999; for example 12345 gives 3345 + 1000 = 4345.
        Dim pass = CInt(BitConverter.ToUInt32(bytes, 0) Mod 9000UI) + 1000

        ' The code is stored as text on the row's entity and appears only in the message below;
        ' the grid has no password column.
        DirectCast(gridRow(colDef.vendObj), ECaisse.Vendeur).password = CStr(pass)
        db.SubmitChanges()

        SyvozaMessage.Show(String.Format("Le nouveau mot de passe pour le vendeur {0} {1} est {2}", gridRow(colDef.nom), gridRow(colDef.prenom), pass), "Génération de mot de passe")

    End Sub

    Private Sub btChangeActiveState_Click(sender As Object, e As EventArgs) Handles btChangeActiveState.Click
        Dim gridRow = SelectedRow

        ' The new value is the inverse of the grid cell. The cell is flipped only after
        ' SubmitChanges returns, so an exception there leaves the grid showing the old state.
        DirectCast(gridRow(colDef.vendObj), ECaisse.Vendeur).actif = Not CBool(gridRow(colDef.actif))
        db.SubmitChanges()
        gridRow(colDef.actif) = Not CBool(gridRow(colDef.actif))
    End Sub

    Private Sub btChangeMag_Click(sender As Object, e As EventArgs) Handles btChangeMag.Click
        Dim gridRow = SelectedRow

        Using frm As New frmMagList
            frm.NoStorage = True
            ' Only Cancel stops here. For any other result, ResultValue becomes the seller's idMag
            ' and the Result text fills the store column.
            If frm.ShowDialog("Nouveau magasin") = DialogResult.Cancel Then
                Return
            End If

            DirectCast(gridRow(colDef.vendObj), ECaisse.Vendeur).idMag = CInt(frm.ResultValue)
            db.SubmitChanges()
            gridRow(colDef.nomMag) = frm.Result
        End Using


    End Sub

    Private Sub btAddVendeur_Click(sender As Object, e As EventArgs) Handles btAddVendeur.Click
        Dim v As New ECaisse.Vendeur
        Using frm As New frmVendeurEditDet
            If frm.ShowDialog(v) = DialogResult.OK Then
                ' The entity inserted is the dialog's theVendeur, not v. The rerun search shows
                ' the new seller only if its store is among those selected.
                db.Vendeurs.InsertOnSubmit(frm.theVendeur)
                db.SubmitChanges()
                ProcessStartSearch()
            End If

        End Using

    End Sub

    Private Sub chkMultiMag_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultiMag.CheckedChanged
        ' When all stores are used, FillGrid ignores the selector's selection, so the selector is
        ' disabled.
        elemSel.Enabled = Not chkMultiMag.Checked
    End Sub
End Class


Public Class cDetailOptMgr
    Private tr As slTools.CBaseTrace

    Public Sub New()
        tr = slTools.CBaseTrace.GetTracePtr
    End Sub

    ''' <summary>
    ''' Starts at zero and False and changes only through LoadOptions and the two properties.
    ''' </summary>
    Private detailOptions As detOpt

    Public Structure detOpt
        Public m_posteId As Integer
        Public m_hideVertBar As Boolean
    End Structure

    Public Sub LoadOptions()
        tr.TraceFunctionEntry(False)

        ' Options are read only when DetailConfig.xml (where slConfigMgr keeps "DetailConfig2")
        ' sits beside the executable. Otherwise they stay at zero and False.
        If My.Computer.FileSystem.FileExists(Windows.Forms.Application.StartupPath + "\DetailConfig.xml") Then

            Dim detConfig As Object = slConfigMgr.ConfigurationManager.Read("DetailConfig2")

            ' A missing entry resets both options to defaults; a stored value of another type
            ' makes CType throw.
            detailOptions = If(detConfig Is Nothing, New detOpt, CType(detConfig, detOpt))

        End If

        tr.TraceFunctionExit()

    End Sub

    Public Sub SaveOptions()
        ' Writes the whole structure under the key LoadOptions reads, whether or not the config
        ' file existed at load.
        slConfigMgr.ConfigurationManager.Write("DetailConfig2", detailOptions)

    End Sub

    Public Property PosteId() As Integer
        Get
            Return detailOptions.m_posteId
        End Get
        Set(ByVal value As Integer)
            detailOptions.m_posteId = value
        End Set
    End Property

    Public Property HideVertBar() As Boolean
        Get
            Return detailOptions.m_hideVertBar
        End Get
        Set(ByVal value As Boolean)
            detailOptions.m_hideVertBar = value
        End Set
    End Property
End Class
