Imports System.Drawing.Printing
Imports C1.C1Preview

''' <summary>
''' Base of the document printers (CGridPrinter, cEtiqPrinter): holds the C1 print document that
''' the subclasses fill and the settings of the printer chosen in gPrinters, and sends the finished
''' document to the preview, the printer, a PDF file or a mail.
''' </summary>
Public Class cPrinter
    Implements IDisposable

    Protected WithEvents printDoc As C1PrintDocument
    Protected ps As PrinterSettings

    Public Sub New()
        printDoc = New C1PrintDocument
        ps = New PrinterSettings
        If Not String.IsNullOrEmpty(gPrinters.CurrentPrinter) Then
            ps.PrinterName = gPrinters.CurrentPrinter
        End If
    End Sub

    ''' <summary>
    ''' Page settings of the chosen printer. The subclasses add their own layout after this.
    ''' </summary>
    Protected Overridable Sub PrinterLoadPrintDefaults()
        printDoc.DocumentInfo.Creator = Application.ProductName
    End Sub

    ''' <summary>
    ''' Adds an object at the end of the document body and returns its index there.
    ''' </summary>
    Public Function AddElement(ByVal ro As RenderObject) As Integer
        printDoc.Body.Children.Add(ro)
        Return printDoc.Body.Children.Count - 1
    End Function

    ''' <summary>
    ''' Empties the document body, e.g. after a page is sent, so that the next page starts empty.
    ''' </summary>
    Public Sub ClearContent()
        printDoc.Body.Children.Clear()
    End Sub

    ''' <summary>
    ''' Adds nbLines empty lines to the document body.
    ''' </summary>
    Public Sub NewLine(Optional ByVal nbLines As Integer = 1)
        For i As Integer = 1 To nbLines
            printDoc.Body.Children.Add(New RenderText(" "))
        Next
    End Sub

    ''' <summary>
    ''' Shows the document in the preview window (where it can be printed with F5), or prints
    ''' nbCopies copies of it on the chosen printer.
    ''' </summary>
    Public Sub LaunchPrintDoc(ByVal title As String, ByVal preview As Boolean, Optional ByVal nbCopies As Integer = 1)
        printDoc.DocumentInfo.Title = title
        printDoc.Generate()
        If preview Then
            Using frm As New frmPrev
                frm.Text = title
                frm.Document = printDoc
                frm.PrinterName = ps.PrinterName
                frm.ShowDialog()
            End Using
        Else
            ps.Copies = CShort(Math.Max(1, nbCopies))
            printDoc.Print(ps)
        End If
    End Sub

    ''' <summary>
    ''' Writes the document to a PDF file. Without a file name, the user chooses it; nothing is
    ''' written if the choice is cancelled. Returns the name of the file written, Nothing if none.
    ''' </summary>
    Public Function BuildPdf(Optional ByVal fileName As String = Nothing) As String
        If String.IsNullOrEmpty(fileName) Then
            Using dlg As New SaveFileDialog
                dlg.Filter = "PDF (*.pdf)|*.pdf"
                dlg.DefaultExt = "pdf"
                dlg.FileName = printDoc.DocumentInfo.Title
                If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
                fileName = dlg.FileName
            End Using
        End If
        printDoc.Generate()
        printDoc.Export(fileName)
        Return fileName
    End Function

    ''' <summary>
    ''' Writes the document to a temporary PDF file and opens the mail window with that file
    ''' attached, addressed to destination. The mail window deletes the file when it closes.
    ''' </summary>
    Public Sub EmailDoc(ByVal title As String, ByVal destination As String)
        printDoc.DocumentInfo.Title = title
        Dim fileName As String = IO.Path.Combine(IO.Path.GetTempPath(), CleanFileName(title) & ".pdf")
        BuildPdf(fileName)
        Using frm As New frmMail(title, fileName)
            frm.Destination = destination
            frm.ShowDialog()
        End Using
    End Sub

    Private Shared Function CleanFileName(ByVal name As String) As String
        If String.IsNullOrEmpty(name) Then Return "Document"
        For Each c As Char In IO.Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        Return name
    End Function

    ''' <summary>
    ''' Screen pixels (96 per inch) to millimetres.
    ''' </summary>
    Public Shared Function PixToMM(ByVal pix As Integer) As Double
        Return pix * 25.4 / 96
    End Function

    ''' <summary>
    ''' Millimetres to hundredths of an inch, the unit of the printing margins.
    ''' </summary>
    Public Shared Function MMtoInch(ByVal mm As Integer) As Integer
        Return CInt(mm * 100 / 25.4)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If printDoc IsNot Nothing Then
            printDoc.Dispose()
            printDoc = Nothing
        End If
        GC.SuppressFinalize(Me)
    End Sub

End Class

''' <summary>
''' Print options chosen in a print options dialog: the page orientation. The callers derive
''' their own options from it.
''' </summary>
Public Class cPrinterOpt
    Public printOrientation As EPrintMode = EPrintMode.ModeAuto
End Class

''' <summary>
''' The printers of this computer and the one chosen for the next print (gPrinters). An empty
''' choice means the default printer.
''' </summary>
Public Class cPrinterLst
    Private _currentPrinter As String = ""

    Public ReadOnly Property Printers As List(Of String)
        Get
            Dim lst As New List(Of String)
            Try
                For Each name As String In PrinterSettings.InstalledPrinters
                    lst.Add(name)
                Next
            Catch ex As Exception
                ' No printing system: the list stays empty.
            End Try
            Return lst
        End Get
    End Property

    Public ReadOnly Property DefaultPrinter As String
        Get
            Try
                Return New PrinterSettings().PrinterName
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    Public Property CurrentPrinter As String
        Get
            Return _currentPrinter
        End Get
        Set(value As String)
            _currentPrinter = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' The next print goes to the default printer.
    ''' </summary>
    Public Sub ResetToDefault()
        _currentPrinter = ""
    End Sub
End Class

''' <summary>
''' Choice of the printer for the next print, among the printers of this computer.
''' </summary>
Public Class ucPrinterList
    Inherits UserControl

    Private WithEvents cbPrinters As New ComboBox
    Private lblPrinter As New Label

    Public Sub New()
        lblPrinter.Text = "Imprimante :"
        lblPrinter.AutoSize = True
        lblPrinter.Location = New Point(3, 6)
        cbPrinters.DropDownStyle = ComboBoxStyle.DropDownList
        cbPrinters.Location = New Point(80, 3)
        cbPrinters.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Controls.Add(lblPrinter)
        Controls.Add(cbPrinters)
        Size = New Size(300, 28)
        cbPrinters.Width = Width - 83
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If DesignMode Then Return
        cbPrinters.Items.Clear()
        For Each name As String In gPrinters.Printers
            cbPrinters.Items.Add(name)
        Next
        Dim current As String = If(gPrinters.CurrentPrinter.Length <> 0, gPrinters.CurrentPrinter, gPrinters.DefaultPrinter)
        cbPrinters.SelectedItem = current
        If cbPrinters.SelectedIndex = -1 AndAlso cbPrinters.Items.Count <> 0 Then cbPrinters.SelectedIndex = 0
    End Sub

    Public ReadOnly Property SelectedPrinter As String
        Get
            Return If(cbPrinters.SelectedItem Is Nothing, "", CStr(cbPrinters.SelectedItem))
        End Get
    End Property

    ''' <summary>
    ''' The printer shown becomes the one of the next print.
    ''' </summary>
    Public Sub SetPrinter()
        gPrinters.CurrentPrinter = SelectedPrinter
    End Sub
End Class

''' <summary>
''' Choice of the page orientation: portrait, landscape or automatic.
''' </summary>
Public Class ucOrientation
    Inherits UserControl

    Private rbPortrait As New RadioButton With {.Text = "Portrait", .AutoSize = True, .Location = New Point(3, 3)}
    Private rbLandscape As New RadioButton With {.Text = "Paysage", .AutoSize = True, .Location = New Point(3, 26)}
    Private rbAuto As New RadioButton With {.Text = "Automatique", .AutoSize = True, .Location = New Point(3, 49)}

    Public Sub New()
        Controls.AddRange(New Control() {rbPortrait, rbLandscape, rbAuto})
        Size = New Size(150, 72)
        rbAuto.Checked = True
    End Sub

    Public Property Orientation As EPrintMode
        Get
            If rbPortrait.Checked Then Return EPrintMode.ModePortrait
            If rbLandscape.Checked Then Return EPrintMode.ModeLandscape
            Return EPrintMode.ModeAuto
        End Get
        Set(value As EPrintMode)
            rbPortrait.Checked = (value = EPrintMode.ModePortrait)
            rbLandscape.Checked = (value = EPrintMode.ModeLandscape)
            rbAuto.Checked = (value = EPrintMode.ModeAuto)
        End Set
    End Property
End Class
