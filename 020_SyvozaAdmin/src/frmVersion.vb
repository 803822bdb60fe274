' Dialog that lists every poste with its type, current version and required version, and lets the
' user mark which postes must move to the running application's version. ShowDialog fills the
' poste dataset sorted by description. The base form then calls FillGrid, which copies each row
' into the grid and pre-checks some postes by comparing versions. Confirming with OK or F8 runs
' SetPosteReqVersion once per checked row and closes the dialog with OK.
Imports Syvoza.slCommun
Imports Syvoza.slConnect.Utils
Imports Syvoza.slConnect
Imports Syvoza


Public Class frmVersion
    Inherits Syvoza.slBaseGrid.frmBaseRech
    ''' <summary>
    ''' Columns are addressed through coldef, so this list must keep the enum's order: id 0, sel 1,
    ''' type 2, nom 3, version 4, reqVersion 5. The type column has a blank header and shows only an
    ''' icon.
    ''' </summary>
    Dim myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) From {New cGridColDesc("id", cGridColDesc.gridColType.Number, 1),
                                                                            New cGridColDesc(My.Resources.ButtonSel, cGridColDesc.gridColType.Check, 4),
                                                                            New cGridColDesc("  ", GetType(Object)),
                                                                            New cGridColDesc(My.Resources.ButtonNom, cGridColDesc.gridColType.Text),
                                                                            New cGridColDesc(My.Resources.ButtonVersionActuelle, cGridColDesc.gridColType.Text),
                                                                            New cGridColDesc(My.Resources.ButtonVersionRequise, cGridColDesc.gridColType.Text)}

    ''' <summary>
    ''' These values are stored in the type column, and imageMapTypePoste maps each one to its icon.
    ''' </summary>
    Private Enum TypePosteEnum
        Detail = 0
        Caisse
    End Enum

    Public Enum coldef
        id = 0
        sel
        type
        nom
        version
        reqVersion
        lastCol
    End Enum


    Dim imageMapTypePoste As New Hashtable

    Private aInfo As New AssemblyInfo

    Public Sub New()
        MyBase.New()
        Call Me.InitializeComponent()
        fgAllowEdit = True
        hasTotalRow = False
        ColList = myColList
        fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        firstSortCol = 2
        lastSortCol = 3
        handleRowColChange = False
        allowGridExport = False
        hideStatusBar = True
    End Sub

    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
        Me.SetIcon(My.Resources.Refresh_16)

        dvPoste.Sort = "description"
        DSPoste.Fill()

        lblLatestVersion.Text = String.Format(My.Resources.TxtFormatLaVersionCouranteEstLa01SelectionnezLesPostesQuiDoivent, aInfo.ShortVersion, vbCrLf)
        Return MyBase.ShowDialog()

    End Function

    Protected Overrides Sub PostInitializeDialog()
        Me.btPrint.Visible = False
        imageMapTypePoste.Add(TypePosteEnum.Detail, My.Resources.Detail_16)
        imageMapTypePoste.Add(TypePosteEnum.Caisse, My.Resources.Caisse_16)
        ' The type cell holds a TypePosteEnum value. The image map draws the matching icon, and
        ' ImageAndText False keeps the number itself hidden.
        fgResult.Cols(coldef.type).ImageMap = imageMapTypePoste
        fgResult.Cols(coldef.type).ImageAndText = False
        fgResult.Cols(coldef.type).ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
    End Sub

    Protected Overrides Sub CloseForm()
        imageMapTypePoste.Clear()
        imageMapTypePoste = Nothing
        MyBase.CloseForm()
    End Sub

    Protected Overrides Function FillGrid() As Integer
        Dim i As Integer
        Dim row As C1.Win.C1FlexGrid.Row
        Dim dvRow As C1.Data.C1DataRow
        For i = 0 To dvPoste.Count - 1
            dvRow = dvPoste.Item(i)
            row = fgResult.Rows.Add
            row.Item(coldef.id) = dvRow("id")
            ' A poste with no idMag counts as Detail, and any idMag value makes it Caisse.
            If dvRow("idMag") Is DBNull.Value Then
                row.Item(coldef.type) = TypePosteEnum.Detail
            Else
                row.Item(coldef.type) = TypePosteEnum.Caisse
            End If
            row.Item(coldef.nom) = dvRow("description")
            row.Item(coldef.version) = dvRow("version")
            row.Item(coldef.reqVersion) = dvRow("reqVersion")

            ' A poste with no recorded version keeps its sel cell empty. Otherwise the box is
            ' checked only when CompareVersion of the application version against the poste's
            ' version returns a positive result. Nothing here ever unchecks a box.
            If dvRow("version") IsNot DBNull.Value Then
                If slCommun.Utils.CompareVersion(aInfo.ShortVersion, CStr(dvRow("version"))) > 0 Then
                    row.Item(coldef.sel) = True
                End If
            End If
        Next
        fgResult.AutoSizeCols()
        Return dvPoste.Count
    End Function

    Protected Overrides Function PostProcessSearch() As Boolean
        ' If the selection is not on the first data row, it is moved there. If it already is,
        ' ChangeRowPosition is called directly.
        If fgResult.RowSel <> firstDataRow Then
            fgResult.Select(firstDataRow, 0)
        Else
            ChangeRowPosition()
        End If
        Return True
    End Function

    Private Sub ProcessNotification()
        Dim row As C1.Win.C1FlexGrid.Row

        ' One command is reused for all rows. The version parameter, limited to 10 characters,
        ' stays fixed, and only idPoste is replaced before each Exec. With no rows checked,
        ' nothing runs, but the dialog still closes with OK.
        Using cmd As New cProcExec("SetPosteReqVersion")
            cmd.AddParam("idPoste", 0)
            cmd.AddParam("version", aInfo.ShortVersion, 10, ParameterDirection.Input)
            For Each row In CheckedRows()
                cmd.ChangeParamValue("idPoste", row.Item(coldef.id))
                cmd.Exec()
            Next
        End Using
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ProcessNotification()
    End Sub

    Private Sub frmVersion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 works as a shortcut for OK, but only while the OK button is both enabled and visible.
        If e.KeyCode = Keys.F8 AndAlso btOK.Enabled AndAlso btOK.Visible Then
            ProcessNotification()
        End If
    End Sub


End Class
