' A modal message window that collects text line by line in a rich text box, styling each piece by
' message level, then lets the user read, print or save it. Callers fill it through the Add,
' AddLine and format overloads, which all funnel into one private Add that sets the style, appends
' and restores the default style. The dialog is opened last through the title and description
' overload of ShowDialog. A flag records whether any Fatal text was added, so callers can check
' HasFatal after building the message.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Printing

Public Class frmExtendedMessage
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Levels are Fatal=0 through Trace=4, and each alias below reuses one of those values, so for
  ''' example Err is 0 and the private Add styles it exactly like Fatal.
  ''' </summary>
  Public Enum MessageLevel
    Fatal
    Attention
    Information
    Title
    Trace
    ' Other names used by callers for the same levels.
    [Error] = Fatal
    Err = Fatal
    ErrorLevel = Fatal
    mlError = Fatal
    msgError = Fatal
    Alert = Attention
    warn = Attention
    mlWarn = Attention
    mlNotice = Information
    good = Information
  End Enum

  Private normalFont As Font
  Private normalColor As Color
  Private fatalFont As Font
  Private attentionFont As Font
  Private titleFont As Font
  ''' <summary>
  ''' Only Add sets this, when it receives Fatal text; nothing in the class clears it again,
  ''' ClearMessage included.
  ''' </summary>
  Private m_HasFatal As Boolean

  Public ReadOnly Property HasFatal() As Boolean
    Get
      Return m_HasFatal
    End Get
  End Property
  Public Property Title() As String
		Get
			Return Me.Text
		End Get
		Set(ByVal value As String)
			Me.Text = Value
		End Set
  End Property

  Public Property Description() As String
    Get
      Return lblDesc.Text
    End Get
    Set(ByVal Value As String)
      lblDesc.Text = Value
    End Set
  End Property

  Public Sub New()
    MyBase.New()

    'Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    'Conserver toutes les fonctions d'initialisation requises dans ce sous-programme InitializeComponent. 

    ' A copy: Dispose frees this font, and Mono hands out the control's shared default font here.
    normalFont = CType(rtbMessage.SelectionFont.Clone(), Font)
    normalColor = rtbMessage.SelectionColor

    ' Fatal and Title text get bold variants of the copied default font, while Attention reuses
    ' the default font and differs only by its brown color.
    fatalFont = New Font(normalFont, FontStyle.Bold)
    attentionFont = normalFont
    titleFont = New Font(normalFont, FontStyle.Bold)

    btCancel.Visible = False

    Me.Icon = cTools.GetIcon(My.Resources.about_16)
  End Sub

  Public Property AllowCancel() As Boolean
    Get
      Return btCancel.Visible
    End Get
    Set(ByVal Value As Boolean)
      btCancel.Visible = Value
    End Set
  End Property

  Public Overloads Function ShowDialog(ByVal title As String, ByVal desc As String) As DialogResult
    Me.Title = title
    Me.Description = desc
    ' Each Add scrolled the box to its end, so the caret goes back to the start and the text is
    ' shown from the top when the dialog opens.
    rtbMessage.Select(0, 0)
    rtbMessage.ScrollToCaret()

    Return MyBase.ShowDialog()
  End Function

  Public Sub NewLine()
    rtbMessage.AppendText(vbCrLf)
  End Sub

  Public Sub AddLineFormat(ByVal formatStr As String, ByVal ParamArray Args() As Object)
    Add(String.Format(formatStr, Args), MessageLevel.Information, True)
  End Sub

  Public Sub AddLineFormat(ByVal level As MessageLevel, ByVal formatStr As String, ByVal ParamArray Args() As Object _
                           )
    Add(String.Format(formatStr, Args), level, True)
  End Sub

  Public Sub AddFormat(ByVal formatStr As String, ByVal ParamArray Args() As Object)
    Add(String.Format(formatStr, Args), MessageLevel.Information, False)
  End Sub

  Public Sub AddFormat(ByVal level As MessageLevel, ByVal formatStr As String, ByVal ParamArray Args() As Object)
    Add(String.Format(formatStr, Args), level, False)
  End Sub

  Public Sub AddLine()
    Add("", MessageLevel.Information, True)
  End Sub

  Public Sub AddLine(ByVal msg As String, Optional ByVal level As MessageLevel = MessageLevel.Information)
    Add(msg, level, True)
  End Sub

  Public Sub Add(ByVal msg As String, Optional ByVal level As MessageLevel = MessageLevel.Information)
    Add(msg, level, False)
  End Sub

  ''' <summary>
  ''' The selection font and color must be set before AppendText so the appended text takes that
  ''' style, then restored so later text and the trailing line break use the default style.
  ''' Information and Trace skip this because the style is already the default.
  ''' </summary>
  Private Sub Add(ByVal msg As String, ByVal level As MessageLevel, ByVal newLine As Boolean)
    Select Case level
      Case MessageLevel.Fatal
        rtbMessage.SelectionFont = fatalFont
        rtbMessage.SelectionColor = Color.Red
        rtbMessage.AppendText(msg)
        rtbMessage.ScrollToCaret()
        rtbMessage.SelectionFont = normalFont
        rtbMessage.SelectionColor = normalColor
        m_HasFatal = True
      Case MessageLevel.Attention
        rtbMessage.SelectionFont = attentionFont
        rtbMessage.SelectionColor = Color.Brown
        rtbMessage.AppendText(msg)
        rtbMessage.ScrollToCaret()
        rtbMessage.SelectionFont = normalFont
        rtbMessage.SelectionColor = normalColor
      Case MessageLevel.Title
        rtbMessage.SelectionFont = titleFont
        rtbMessage.SelectionColor = Color.Blue
        rtbMessage.AppendText(msg)
        rtbMessage.ScrollToCaret()
        rtbMessage.SelectionFont = normalFont
        rtbMessage.SelectionColor = normalColor
      Case MessageLevel.Information, MessageLevel.Trace
        rtbMessage.AppendText(msg)
        rtbMessage.ScrollToCaret()
    End Select

    If newLine Then
      rtbMessage.AppendText(vbCrLf)
      rtbMessage.ScrollToCaret()
    End If
  End Sub

  Public Function HasMessage() As Boolean
    ' TextLength counts line breaks too, so a message made only of empty AddLine calls still
    ' counts as present.
    Return Me.rtbMessage.TextLength <> 0
  End Function

  Public Function GetMessage() As String
    Return Me.rtbMessage.Text
  End Function

  Public Sub ClearMessage()
    Me.rtbMessage.Text = ""
  End Sub

  Private WithEvents thePrinter As PrintDocument

  Public Sub PrintMessage()
    ' The text is copied into a field because the PrintPage handler consumes it page by page.
    stringToPrint = Me.rtbMessage.Text
    Using theDoc As New PrintDocument
      theDoc.DocumentName = Me.Title
      AddHandler theDoc.PrintPage, AddressOf Me.thePrinter_PrintPage
      theDoc.Print()
    End Using
  End Sub

  Private stringToPrint As String
  Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
    PrintMessage()
  End Sub

  Private Sub thePrinter_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles thePrinter.PrintPage

    ' Initialize the needed variables
    Dim charsFit As Integer , linesFit As Integer

    ' Measure how many characters and lines of text can fit into the page
    With e
      ' charsFit receives how many characters fit in the margin area; it drives the trimming
      ' below.
      .Graphics.MeasureString(stringToPrint, Me.Font, .MarginBounds.Size, StringFormat.GenericTypographic, charsFit, linesFit)

      ' Draw as many lines as possible, on the page
      .Graphics.DrawString(stringToPrint, Me.Font, Brushes.Black, .MarginBounds, StringFormat.GenericTypographic)

      ' Chop off the portion of the string that has already been printed
      stringToPrint = stringToPrint.Substring(charsFit)

      ' If there is more text to be printed, set HasMorePages to True,
      ' and the printer will invoke PrintPage again.
      .HasMorePages = (stringToPrint.Length > 0)
    End With
  End Sub


  Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
    SaveMessage("Nom du fichier de sauvegarde", Nothing)
  End Sub

  Public Sub SaveMessageToFile(ByVal file As String)
    Me.SaveMessage(Nothing, file)
  End Sub

  Public Sub SaveMessage(ByVal title As String)
    Me.SaveMessage(title, Nothing)
  End Sub

  Private Sub SaveMessage(ByVal title As String, ByVal file As String)
    Dim fileName As String

    ' Without an explicit path the user picks one through a dialog offering text files or all
    ' files; when the chosen name comes back as Nothing, nothing is saved.
    If file Is Nothing Then
      fileName = cTools.GetSaveFileName("Fichier texte (*.txt)|*.txt|Tous les fichiers|*.*", title)
    Else
      fileName = file
    End If

    If fileName IsNot Nothing Then
      ' PlainText keeps only the characters, so the colors and bold styling from Add are not
      ' saved.
      rtbMessage.SaveFile(fileName, System.Windows.Forms.RichTextBoxStreamType.PlainText)
    End If
  End Sub

End Class
