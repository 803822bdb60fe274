' Dialog that shows a chart held by ucGraph1 and prints it or exports it to PDF, with the option
' of adding an attached grid. Most public methods pass data, titles, legend and tooltip settings
' straight to ucGraph1, so callers should set these before showing or exporting the form. If
' SetGrid has been called, the form keeps a printable copy of that grid and shows the combined
' print button. The buttons, the F5 and F6 keys, and the PDF path of ShowDialog all go through
' ProcessPrint.
Imports C1.C1Report
Public Class frmGraph
    ''' <summary>
    ''' Stays Nothing until SetGrid runs, and while it is Nothing ProcessPrint outputs only the
    ''' chart.
    ''' </summary>
    Dim myFlex As C1.Win.C1FlexGrid.C1FlexGridPrintable = Nothing
    ''' <summary>
    ''' When a file name is given, the form is never displayed: a PDF of the chart alone is written,
    ''' because printGrid is False, and Abort is returned so the caller can tell no dialog ran.
    ''' </summary>
    Public Overloads Function ShowDialog(fileName As String) As DialogResult
        If fileName IsNot Nothing Then
            ProcessPrint(False, False, fileName)
            Return DialogResult.Abort
        Else
            Return MyBase.ShowDialog
        End If
    End Function

    Private Sub frmGraph_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        HelpIndex = slBase.HelpPage.Impression_Graphe
        ' Print buttons are disabled only when the station is not set to preview and no printer
        ' exists, because a preview can still be shown without a printer.
        If Not slBase.defs.MyPoste.DispPrintPrev AndAlso Not Utils.HasPrinterInstalled() Then
            btPrint.Enabled = False
            btPrintGraphAndGrid.Enabled = False
        End If
    End Sub

    Public Sub SetData(xp() As Integer, yp() As Integer, serieNumber As Integer)
        ucGraph1.SetData(xp, yp, serieNumber)
    End Sub

    Public Sub SetData(xp() As String, yp() As Double, serieNumber As Integer)
        ucGraph1.SetData(xp, yp, serieNumber)
    End Sub

    Public Sub SetData(xp() As String, yp() As Integer, serieNumber As Integer)
        ucGraph1.SetData(xp, yp, serieNumber)
    End Sub

    Public Sub SetData(xp() As String, yp() As Double, ypFormat As String, serieNumber As Integer)
        ucGraph1.SetData(xp, yp, ypFormat, serieNumber)
    End Sub

    Public Sub AddExtendedXData(xpText() As String)
        ucGraph1.SetTooltipLabel(xpText)
    End Sub
    Public Sub AddHiddenData(title As String, y1p() As String)
        ucGraph1.AddHiddenData(title, y1p)
    End Sub
    Public Sub AddHiddenData(title1 As String, y1p() As String, title2 As String, y2p() As String)
        ucGraph1.AddHiddenData(title1, y1p, title2, y2p)
    End Sub
    Public Sub AddHiddenData(title1 As String, y1p() As String, title2 As String, y2p() As String, title3 As String, y3p() As String)
        ucGraph1.AddHiddenData(title1, y1p, title2, y2p, title3, y3p)
    End Sub
    Public Sub SetTitle(text As String)
        ucGraph1.SetTitle(text)
    End Sub
    Public Sub SetAxesText(xtext As String, ytext As String)
        ucGraph1.SetAxesText(xtext, ytext)
    End Sub
    Public Sub RotateAxisX()
        ucGraph1.RotateAxisX()
    End Sub
    Public Sub ShowLegend()
        ucGraph1.ShowLegend()
    End Sub
    Public Sub HideLegend()
        ucGraph1.HideLegend()
    End Sub
    Public Sub SetSerieToolTipDisplay(serieNum As Integer)
        ucGraph1.SerieToolTipDisplay = serieNum
    End Sub
    Public Sub SetLegendText(ParamArray legendText() As String)
        ucGraph1.SetLegendText(legendText)
    End Sub

    Private Sub ProcessPrint(printGrid As Boolean, forcePreview As Boolean, pdfOutput As String)
        Dim OGPrint As New CGridPrinter
        OGPrint.AddChart(ucGraph1.GetChart)
        ' The grid is added only when one is attached and the caller asked for it.
        If Not (myFlex Is Nothing) And printGrid Then
            ' Highlighting is switched off so the current selection does not show in the printed
            ' grid, then restored so the on-screen setting is unchanged.
            Dim svHighlight As C1.Win.C1FlexGrid.HighLightEnum = myFlex.HighLight
            myFlex.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            OGPrint.AddGrid(myFlex)
            myFlex.HighLight = svHighlight
        End If
        If pdfOutput IsNot Nothing Then
            OGPrint.BuildPdf(pdfOutput)
        Else
            ' A preview is shown when the station setting asks for it or the caller forced it. The
            ' form caption is passed as the document text.
            OGPrint.LaunchPrintDoc(Text, slBase.defs.MyPoste.DispPrintPrev Or forcePreview, 1)
        End If
        OGPrint = Nothing

    End Sub
    Public Sub SetGrid(myFlexG As C1.Win.C1FlexGrid.C1FlexGrid)
        ' Attaching a grid is the only thing that reveals the grid-and-graph print button.
        myFlex = New C1.Win.C1FlexGrid.C1FlexGridPrintable(myFlexG)
        btPrintGraphAndGrid.Visible = True
    End Sub

    Private Sub btPrintGraphAndGrid_Click(sender As Object, e As EventArgs) Handles btPrintGraphAndGrid.Click
        ' Holding Shift while clicking forces a preview, for example to check the page before
        ' printing.
        ProcessPrint(True, (Control.ModifierKeys And Keys.Shift) = Keys.Shift, Nothing)
    End Sub

    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click
        ProcessPrint(False, (Control.ModifierKeys And Keys.Shift) = Keys.Shift, Nothing)
    End Sub

    Private Sub frmGraph_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F5 and F6 act like the two buttons. They check Visible and Enabled, so a shortcut key
        ' cannot print when the button is hidden because no grid is attached, or disabled because
        ' no printer exists.
        If e.KeyCode = Keys.F5 Then
            If btPrint.Visible AndAlso btPrint.Enabled Then ProcessPrint(False, (Control.ModifierKeys And Keys.Shift) = Keys.Shift, Nothing)
        End If
        If e.KeyCode = Keys.F6 Then
            If btPrintGraphAndGrid.Visible AndAlso btPrintGraphAndGrid.Enabled Then ProcessPrint(True, (Control.ModifierKeys And Keys.Shift) = Keys.Shift, Nothing)
        End If
    End Sub
End Class
