Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs
Imports C1.Win.C1FlexGrid

''' <summary>
''' Base of every document detail (orders, delivery notes, invoices): loads the document IdBon
''' into DSBon/dvBon (the view named by the subclass), shows its header and lines, and saves on
''' OK. Subclasses fill the lines (FillGrid) and decide what a save writes.
''' </summary>
Public Class frmDetailBon

    Public IdBon As Integer
    Protected idSource As Integer = -1
    Protected idDest As Integer = -1
    Protected sourceInfo As cFournMagInfo
    Protected destInfo As cFournMagInfo
    Protected modeDeBon As ModeBon = ModeBon.Fournisseur
    Protected typeDeBon As TypeBon = TypeBon.General
    Protected typeBonText As String = ""
    Protected initialTotal As Double
    Protected initialQtt As Double
    Protected modeSaisieCB As Boolean
    Protected selectAllOnInit As Boolean
    Protected CheckStocks As Boolean = True
    Private _readOnly As Boolean
    Private _printCanceled As Boolean

    Public Sub New()
        ' The controls keep the places of the resources and follow the form by their anchors: the
        ' sizer's grid is off before they are added, else it binds them to its lines at the form's
        ' first size and moves them when the form takes its own.
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        InitializeComponent()
        hasTotalRow = True
        ' Placed again once the dialog has its final size: the sizer, docked in the form, grew after
        ' they were placed, and those anchored to its right or bottom followed it.
        Dim res As New System.ComponentModel.ComponentResourceManager(GetType(frmDetailBon))
        For Each c As Control In szDialog.Controls
            res.ApplyResources(c, c.Name)
        Next
    End Sub

    ''' <summary>True when the automatic print of the last ShowDialog was cancelled.</summary>
    Public Property PrintCanceled As Boolean
        Get
            Return _printCanceled
        End Get
        Set(value As Boolean)
            _printCanceled = value
        End Set
    End Property

    Public ReadOnly Property ReadOnlyMode As Boolean
        Get
            Return _readOnly
        End Get
    End Property

    ''' <summary>Consultation only: OK closes without saving.</summary>
    Public Sub SetReadOnlyMode()
        _readOnly = True
    End Sub

    ''' <summary>The document was just created by a barcode entry: OK validates it.</summary>
    Public Sub SetSaisieCBMode()
        modeSaisieCB = True
    End Sub

    ''' <summary>True for the invoice screens (numbering and printing of invoices).</summary>
    Protected Overridable ReadOnly Property TypeBonFacture As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Loads the document and opens it; printMode Printer/Pdf prints it without showing it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idBon As Integer, ByVal printMode As AutoPrintMode) As DialogResult
        Me.IdBon = idBon
        Me.PrintMode = printMode
        LoadBon()
        If dvBon.Count = 0 Then
            SyvozaMessage.Show("Ce document n'existe plus.", Me.Text)
            Return DialogResult.Abort
        End If
        Me.AutoSearch = True
        Dim res = MyBase.ShowDialog()
        _printCanceled = (res = DialogResult.Cancel AndAlso printMode <> AutoPrintMode.Disabled)
        Return res
    End Function

    Protected Overridable Sub LoadBon()
        DSBon.Fill(dvBon.TableViewName)
        If dvBon.Count = 0 Then Exit Sub
        Dim r = dvBon(0)
        If dvBon.Table.Columns.Contains("idMag") Then idSource = CInt(r("idMag"))
        If dvBon.Table.Columns.Contains("idFourn") AndAlso r("idFourn") IsNot DBNull.Value Then idDest = CInt(r("idFourn"))
        If idSource > 0 Then sourceInfo = New cFournMagInfo(idSource) Else sourceInfo = New cFournMagInfo()
        If idDest > 0 Then destInfo = New cFournMagInfo(idDest) Else destInfo = New cFournMagInfo()
    End Sub

    Private Sub DSBon_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSBon.BeforeFill
        e.Filter.Add(New C1.Data.FilterCondition(DSBon, dvBon.TableViewName, "id = " & CStr(IdBon)))
    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        If dvBon.Count = 0 Then Exit Sub
        Dim r = dvBon(0)
        If dvBon.Table.Columns.Contains("numero") Then
            ' Bound, so a number typed in (a supplier's invoice number) reaches the row that is saved.
            ' The number drawn on saving (an invoice's, after the form's EndCurrentEdit, which Mono's binding
            ' no longer follows) is shown, logged and printed.
            If tbNum.DataBindings.Count = 0 Then
                tbNum.DataBindings.Add("Value", dvBon, "numero", True)
                AddHandler dvBon.Table.ColumnChanged, Sub(s, e)
                                                          If e.Column.ColumnName <> "numero" Then Exit Sub
                                                          tbNum.Value = e.ProposedValue
                                                          lblNum.Text = tbNum.Text
                                                      End Sub
            End If
            lblNum.Text = tbNum.Text
        End If
        For Each dateCol In {"dateLivr", "dateCom", "dateFact"}
            If dvBon.Table.Columns.Contains(dateCol) AndAlso r(dateCol) IsNot DBNull.Value Then
                lblDate.Value = r(dateCol)
                dtpDate.Value = r(dateCol)
            End If
        Next
        If dvBon.Table.Columns.Contains("obs") AndAlso r("obs") IsNot DBNull.Value Then tbObs.Text = CStr(r("obs"))
        lblSource.Text = If(sourceInfo IsNot Nothing, sourceInfo.nom, "")
        lblDest.Text = If(destInfo IsNot Nothing, destInfo.nom, "")
        If typeBonText.Length <> 0 Then Me.Text = typeBonText & " " & tbNum.Text
        btOK.Visible = Not _readOnly
        RefreshPrintModeBoundControls()
    End Sub

    ''' <summary>
    ''' Header block of the printed document: one row with its number, date, sender and recipient,
    ''' which the subclasses replace or complete (margin, discount...).
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        MyBase.PrepareHeaders()
        headerTable = cp.PrepareHeaderTable()
        headerTable.Cells(0, 0).Text = "N° " & tbNum.Text & If(TypeOf lblDate.Value Is Date, " du " & CDate(lblDate.Value).ToShortDateString(), "")
        headerTable.Cells(0, 1).Text = String.Format("{0} : {1} - {2} : {3}", lblTSource.Text.TrimEnd(" "c, ":"c), lblSource.Text, lblTDest.Text.TrimEnd(" "c, ":"c), lblDest.Text)
    End Sub

    ''' <summary>Controls whose value follows the document row (printing, reload).</summary>
    Protected Overridable Sub RefreshPrintModeBoundControls()
    End Sub

    Protected Overridable Function DataHasChanged() As Boolean
        Me.BindingContext(dvBon).EndCurrentEdit()
        If dvBon.Count <> 0 AndAlso dvBon.Table.Columns.Contains("obs") Then
            Dim obs = If(dvBon(0)("obs") Is DBNull.Value, "", CStr(dvBon(0)("obs")))
            If obs <> tbObs.Text Then dvBon(0)("obs") = tbObs.Text
        End If
        Return modeSaisieCB OrElse DSBon.HasChanges
    End Function

    ''' <summary>Saves the document and logs it (WriteLog); the invoice screens (002), which log in their own SaveDataChanges, do not call this one.</summary>
    Protected Overridable Function SaveDataChanges() As Boolean
        If DSBon.HasChanges Then DSBon.Update()
        WriteLog()
        Return True
    End Function

    Protected Overridable Sub CancelDataChanges()
        ' Nothing reaches the database before SaveDataChanges: the edits are dropped with the form.
    End Sub

    Protected Overridable Sub WriteLog()
        Syvoza.slCommun.Utils.LogOperation(idSource, String.Format("Validation {0} N°{1}", typeBonText, tbNum.Text), initialTotal, CDec(initialQtt), TypeOperation.BL, IdBon, modeSaisieCB, False)
    End Sub

    ''' <summary>Number given to a new document of this kind.</summary>
    Protected Overridable Function GetNumBon() As String
        Return tbNum.Text
    End Function

    ''' <summary>Stock moves of a validated document.</summary>
    Protected Overridable Sub UpdateStocks()
    End Sub

    ''' <summary>Statistics of a validated document.</summary>
    Protected Overridable Sub UpdateStats()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Try
            If DataHasChanged() Then
                If Not SaveDataChanges() Then Exit Sub
                If modeSaisieCB Then
                    UpdateStocks()
                    UpdateStats()
                End If
            End If
            If chkPrint.Checked Then ProcessPrintGrid(False)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, Me.Text)
        End Try
    End Sub

    Private Sub frmDetailBon_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> DialogResult.OK Then CancelDataChanges()
    End Sub

End Class
