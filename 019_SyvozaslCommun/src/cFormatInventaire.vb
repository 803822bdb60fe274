' Reads and writes inventory lines in one of two layouts: fixed-width columns, or a code and a
' quantity split by a separator character. The layout comes from a seven-field pipe-joined
' description that Initialize parses into the shared fields and Format rebuilds in the same order,
' so Initialize must run before any line is read or written. The per-line properties pull the
' code, quantity and optional price out of a line, and FormatLine builds the reverse. ExportTable
' ties these together: it loads the description, asks for a target file and writes one line per
' table entry.
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports Syvoza.slBase
Imports System.Text
Imports System.IO
Imports System.Math

Public Class cFormatInventaire
    Implements IDisposable
    '   Variables
    Private disposed As Boolean
    Friend formatInvent As formatType
    Friend fileMask As String
    Friend sepChar As Char
    ''' <summary>
    ''' 1-based column where the code starts in fixed-size lines; readers subtract one before
    ''' calling Substring, and posQte follows the same rule.
    ''' </summary>
    Friend posCode As Integer
    Friend sizeCode As Integer
    Friend posQte As Integer
    Friend sizeQte As Integer
    '   Properties Get/Set
    Public ReadOnly Property Format() As String
        Get
            ' Fields come out in the order Initialize reads them, with the layout as its byte
            ' value, e.g. "*.txt|1|13|15|5|0| " for fixed-size columns and a space separator.
            Return String.Format( _
                        "{0}|{1}|{2}|{3}|{4}|{5}|{6}", _
                        fileMask, _
                        posCode, _
                        sizeCode, _
                        posQte, _
                        sizeQte, _
                        CByte(formatInvent), _
                        sepChar)
        End Get
    End Property
    '   Fonctions
    Public Sub Initialize(ByVal strInventaire As String)
        ' The description must split into seven fields or an exception is raised; the last
        ' field, the separator, may itself be a pipe. Non-numeric positions, widths or format
        ' type throw from the conversions.
        Dim tabDesc As String() = strInventaire.Split(New Char() {"|"c}, 7)

        If tabDesc.Length = 7 Then
            formatInvent = CType(CByte(tabDesc(5)), formatType)
            ' CChar keeps only the first character, so a separator field holding more text, pipes
            ' included, is cut to its first character.
            sepChar = CChar(tabDesc(6))
        Else
            Throw New SyvozaException(My.Resources.FormatDeFichierDInventaireIncorrect & strInventaire & ")")
        End If

        fileMask = tabDesc(0)
        posCode = CInt(tabDesc(1))
        sizeCode = CInt(tabDesc(2))
        posQte = CInt(tabDesc(3))
        sizeQte = CInt(tabDesc(4))
    End Sub

    ''' <summary>
    ''' No resources are held; the only effect is to record that disposal happened.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
        End If
        Me.disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Default Public ReadOnly Property Code(ByVal line As String) As String
        Get
            If formatInvent = formatType.fixedSize Then
                ' With posCode 1 and sizeCode 13 this takes characters 0 to 12; a line shorter
                ' than posCode - 1 + sizeCode makes Substring throw.
                Return line.Substring(posCode - 1, sizeCode).Trim()
            Else
                ' In separator layout the text is split on the separator, turned into a string,
                ' and the result is trimmed as in the fixed-size case.
                Return SubstringBeforeFirst(line, CStr(sepChar)).Trim()
            End If

        End Get
    End Property
    Public ReadOnly Property Qte(ByVal line As String) As Decimal
        Get
            If formatInvent = formatType.fixedSize Then
                ' Val reads leading numeric characters and stops at the first one it cannot parse,
                ' so "  12abc" gives 12 and a blank field gives 0; it always takes '.' as the
                ' decimal point, whatever the culture.
                Return CDec(Val(line.Substring(posQte - 1, sizeQte)))
            Else
                Return CDec(Val(SubstringAfterFirst(line, CStr(sepChar))))
            End If
        End Get
    End Property
    Public ReadOnly Property HasPrice(ByVal line As String) As Boolean
        Get
            ' A price is present only in separator layout and only when the line splits into
            ' exactly three fields, such as code, quantity and price.
            Return formatInvent = formatType.separator AndAlso line.Split(sepChar).Length = 3
        End Get
    End Property
    Public ReadOnly Property Price(ByVal line As String) As Double
        Get
            Return CDbl(Val(SubstringAfter(line, CStr(sepChar))))
        End Get
    End Property
    Public Function FormatLine(ByVal code As Long, ByVal qte As Decimal) As String
        Dim sb As StringBuilder = New StringBuilder
        Dim i As Integer

        ' Convert.ToInt32 rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4; the quantity is
        ' written with no decimals, and a value beyond the Int32 range throws OverflowException.
        qte = Convert.ToInt32(qte)
        ' Builds a composite format string: with posCode 1, sizeCode 5, posQte 8 and sizeQte 3 it
        ' gives "{0:00000}  {1:000}", and code 42 with qty 7 gives "00042  007"; a value wider
        ' than its field is not cut and pushes later columns right.
        If formatInvent = formatType.fixedSize Then
            For i = 1 To posCode - 1
                sb.Append(" ")
            Next

            sb.Append("{0:")
            For i = posCode To posCode + sizeCode - 1
                sb.Append("0")
            Next
            sb.Append("}")

            For i = posCode + sizeCode To posQte - 1
                sb.Append(" ")
            Next

            sb.Append("{1:")
            For i = posQte To posQte + sizeQte - 1
                sb.Append("0")
            Next
            sb.Append("}")
        Else
            ' Separator layout writes only code and quantity, with no price column.
            sb.Append("{0}")
            sb.Append(sepChar)
            sb.Append("{1}")
        End If

        Return String.Format(sb.ToString, code, qte)
    End Function
    Public Function OpenFile() As String
        Using openDialog As New OpenFileDialog
            ' Configure open file dialog box
            openDialog.InitialDirectory = String.Format("{0}\data", Application.StartupPath)
            openDialog.Title = "Selection du fichier"
            openDialog.RestoreDirectory = True

            If fileMask.Length <> 0 Then
                openDialog.DefaultExt = fileMask
                openDialog.Filter = "Masque prédéfini (" & fileMask & ")|" & fileMask & _
                                        "|Tous les fichiers|*.*"
                ' A mask with no wildcard and no backslash that names an existing file, resolved
                ' against the current directory, is preselected in the dialog.
                If fileMask.IndexOfAny("*\".ToCharArray) < 0 AndAlso File.Exists(fileMask) Then openDialog.FileName = fileMask
            End If
            ' Show open file dialog box
            If openDialog.ShowDialog() = DialogResult.OK Then
                Return openDialog.FileName
            Else
                Return Nothing
            End If
        End Using
    End Function
    Public Function SelectSaveFile() As String
        Using saveDialog As New SaveFileDialog
            ' Configure save file dialog box
            saveDialog.InitialDirectory = Application.StartupPath
            saveDialog.Filter = "Masque prédéfini (" & fileMask & ")|" & fileMask & _
                                        "|Tous les fichiers|*.*"
            saveDialog.Title = "Sélection du fichier d'exportation"
            If fileMask.IndexOfAny("*\".ToCharArray) < 0 AndAlso File.Exists(fileMask) Then saveDialog.FileName = fileMask
            ' Show save file dialog box
            If saveDialog.ShowDialog() = DialogResult.OK Then
                Return saveDialog.FileName
            Else
                Return Nothing
            End If
        End Using
    End Function
    Public Sub ExportTable(ByVal artTable As SortedList)
        If artTable.Count <> 0 Then
            Dim fileName, l As String
            Dim c As Long

            ' The workstation's description wins; the global option is used only when the
            ' workstation's is empty.
            If MyPoste.FormatInventaire = "" Then
                Me.Initialize(gGlobalOptions.FormatInventaire)
            Else
                Me.Initialize(MyPoste.FormatInventaire)
            End If
            fileName = SelectSaveFile()

            If fileName IsNot Nothing Then
                Try
                    Using sw As New StreamWriter(fileName, False)
                        ' SortedList enumerates keys in sorted order, so the file comes out
                        ' ordered by code; every key must convert to Long and every value to
                        ' Decimal.
                        For Each c In artTable.Keys
                            l = Me.FormatLine(c, CDec(artTable(c)))
                            sw.WriteLine(l)
                        Next
                    End Using
                Catch ex As Exception
                    ' Any failure while opening or writing is shown to the user with the exception
                    ' text and does not propagate.
                    SyvozaMessage.Show( _
                            My.Resources.ErreurDÉcritureDuFichierVérifiezQueLeFichierNEstPasOuvertDansUneAutreApplication, _
                            ex.Message, My.Resources.Exportation, _
                            SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub
    '   Types
    Public Enum formatType As Byte
        ''' <summary>
        ''' These byte values are what the sixth field of the description holds.
        ''' </summary>
        fixedSize = 0
        separator = 1
    End Enum
End Class
