' Reads a delimited or fixed-width text file row by row and either rewrites each row into one or
' two semicolon-separated output files or folds it into a caller's dictionary. Before calling
' ProcessOutput, the caller sets inputFile, the flags and itemList. Each ProcessOutput overload
' hands StartTransform the name of a storage method and its arguments. StartTransform gives each
' row's fields to the cItemDesc entries by position, then calls that method through CallByName.
' GetLine and AddToDict then look up items by the names in the format arrays and read their value.
' File output is buffered in output1 and output2 and is written only when the whole input was
' read.
Option Strict On


Imports Microsoft.VisualBasic.FileIO
Imports System.Text

Public Class cFileConverter
    Implements IDisposable

    ''' <summary>
    ''' Set once Dispose(Boolean) has run, so later calls clear nothing again.
    ''' </summary>
    Private disposedValue As Boolean        ' Pour détecter les appels redondants

    Public inputIsFixedFormat As Boolean
    Public allowEmptyItems As Boolean
    Public addToValueIfExists As Boolean
    ''' <summary>
    ''' Used only as the input delimiter in delimited mode; fixed-width input ignores it.
    ''' </summary>
    Public separatorChar As String = ";"
    Public inputFile As String

    Dim output1 As StringBuilder            ' sortie principale, toujours présente
    Dim output2 As StringBuilder            ' sortie facultative
    Dim transformFailed As Boolean          ' vrai si la lecture de l'entrée s'est arrêtée sur une erreur

    ''' <summary>
    ''' Keys are the names used in the format arrays, while Values is matched to input columns by
    ''' position during reading.
    ''' </summary>
    Public itemList As New Dictionary(Of String, cItemDesc)

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not (output1 Is Nothing) Then
                    output1.Length = 0
                End If
                If Not (output2 Is Nothing) Then
                    output2.Length = 0
                End If
                itemList.Clear()
            End If
        End If
        ' Set outside the disposing check, so a call with disposing False also marks the object
        ' disposed without clearing anything.
        Me.disposedValue = True
    End Sub

    ' Ce code a été ajouté par Visual Basic pour implémenter correctement le modèle Dispose pouvant être supprimé.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ne modifiez pas ce code. Placez le code de nettoyage dans Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' Le fichier de sortie 1 a un format de sortie différent du fichier de sortie 2. Les deux ont la même clé primaire.
    ' Pour chaque ligne trouvée, l'enregistrement d'entrée est converti vers ces deux nouveaux formats ayant des champs différents.
    Public Sub ProcessOutput(ByVal fileName As String, ByVal format As String())
        ' A fresh builder per call keeps a reused instance from carrying lines over from an
        ' earlier run.
        output1 = New StringBuilder()
        ' The string must match a public method name exactly, because StartTransform reaches it by
        ' late binding; format travels as its only argument.
        StartTransform("StoreToFile1", format)
        If Not transformFailed Then
            ' The False argument overwrites any existing file rather than appending, using the
            ' platform default encoding.
            My.Computer.FileSystem.WriteAllText(fileName, output1.ToString(), False, System.Text.Encoding.Default)
        End If
    End Sub

    Public Sub ProcessOutput(ByVal fileName1 As String, ByVal format1 As String(), ByVal fileName2 As String, ByVal format2 As String())
        output1 = New StringBuilder()
        output2 = New StringBuilder()
        StartTransform("StoreToFile2", format1, format2)
        ' Either both files are written or neither is.
        If Not transformFailed Then
            My.Computer.FileSystem.WriteAllText(fileName1, output1.ToString(), False, System.Text.Encoding.Default)
            My.Computer.FileSystem.WriteAllText(fileName2, output2.ToString(), False, System.Text.Encoding.Default)
        End If
    End Sub

    Public Sub StoreToFile1(ByVal format As String())
        ' Called once per input row, after itemList has received that row's fields.
        output1.AppendLine(GetLine(format))
    End Sub

    Public Sub StoreToFile2(ByVal format1 As String(), ByVal format2 As String())
        output1.AppendLine(GetLine(format1))
        output2.AppendLine(GetLine(format2))
    End Sub

    Private Function GetLine(ByVal format As String()) As String
        Dim line As String = ""

        For Each f As String In format
            ' Each name in format must be a key of itemList, or Item throws KeyNotFoundException
            ' and the run stops; a name may repeat to duplicate a column.
            line &= itemList.Item(f).value & ";"
        Next

        ' Only the final separator is removed, so empty last fields keep their columns. For example,
        ' values "A", "" and "" give "A;;;", which becomes "A;;". The output always uses ";",
        ' whatever separatorChar holds.
        If line.Length > 0 Then
            line = line.Substring(0, line.Length - 1)
        End If
        Return line
    End Function

    ' Stocke plusieurs items dans un dictionnaire 
    Public Sub ProcessOutput(ByRef dict As Dictionary(Of String, String), ByVal format As String())
        ' transformFailed is not checked here, so entries added before a failing row stay in dict.
        ' Because args holds dict then format, CallByName picks the AddToDict overload by dict's
        ' runtime type.
        StartTransform("AddToDict", dict, format)
    End Sub

    Public Sub ProcessOutput(ByRef dict As Dictionary(Of String, String()), ByVal format As String())
        StartTransform("AddToDict", dict, format)
    End Sub


    Public Sub ProcessOutput(ByRef dict As Dictionary(Of String, Integer), ByVal format As String())
        StartTransform("AddToDict", dict, format)
    End Sub

    Public Sub ProcessOutput(ByRef dict As Dictionary(Of String, Decimal), ByVal format As String())
        StartTransform("AddToDict", dict, format)
    End Sub

    Public Sub ProcessOutput(ByRef dict As Dictionary(Of Long, Decimal), ByVal format As String())
        StartTransform("AddToDict", dict, format)
    End Sub

    Public Sub AddToDict(ByVal dict As Dictionary(Of String, String), ByVal format As String())
        ' format(0) names the key item and format(1) the value item; when a key repeats, the last
        ' row's value is kept.
        dict.Item(itemList.Item(format(0)).value) = itemList.Item((format(1))).value
    End Sub

    Public Sub AddToDict(ByVal dict As Dictionary(Of String, String()), ByVal format As String())
        Dim l As New List(Of String)
        ' Items from format(1) onward fill the array in listed order; a one-element format gives
        ' an empty array.
        For i As Integer = 1 To format.Length - 1
            l.Add(itemList.Item(format(i)).value)
        Next
        dict.Item(itemList.Item(format(0)).value) = l.ToArray
    End Sub

    Public Sub AddToDict(ByVal dict As Dictionary(Of String, Decimal), ByVal format As String())
        ' With addToValueIfExists True, rows ("A","2") then ("A","3") leave dict("A") = 5; with it
        ' False the second row overwrites it to 3. CDec throws on text that isn't a number.
        If addToValueIfExists AndAlso dict.ContainsKey(itemList.Item(format(0)).value) Then
            dict.Item(itemList.Item(format(0)).value) += CDec(itemList.Item(format(1)).value)
        Else
            dict.Item(itemList.Item(format(0)).value) = CDec(itemList.Item(format(1)).value)
        End If
    End Sub

    Public Sub AddToDict(ByVal dict As Dictionary(Of String, Integer), ByVal format As String())
        If addToValueIfExists AndAlso dict.ContainsKey(itemList.Item(format(0)).value) Then
            dict.Item(itemList.Item(format(0)).value) += CInt(itemList.Item(format(1)).value)
        Else
            dict.Item(itemList.Item(format(0)).value) = CInt(itemList.Item(format(1)).value)
        End If
    End Sub

    Public Sub AddToDict(ByVal dict As Dictionary(Of Long, Decimal), ByVal format As String())
        ' The key text goes through CLng, so "007" and "7" fold into the same key 7.
        If addToValueIfExists AndAlso dict.ContainsKey(CLng(itemList.Item(format(0)).value)) Then
            dict.Item(CLng(itemList.Item(format(0)).value)) += CDec(itemList.Item(format(1)).value)
        Else
            dict.Item(CLng(itemList.Item(format(0)).value)) = CDec(itemList.Item(format(1)).value)
        End If
    End Sub

    Public Sub AddToDict(ByVal dict As Dictionary(Of Long, Integer), ByVal format As String())
        If addToValueIfExists AndAlso dict.ContainsKey(CLng(itemList.Item(format(0)).value)) Then
            dict.Item(CLng(itemList.Item(format(0)).value)) += CInt(itemList.Item(format(1)).value)
        Else
            dict.Item(CLng(itemList.Item(format(0)).value)) = CInt(itemList.Item(format(1)).value)
        End If
    End Sub

    Private Sub StartTransform(ByVal lineStorageFunction As String, ByVal ParamArray args As Object())
        Dim currentFields As String()
        Dim currentLine As Integer
        Dim width As Integer()
        Dim i As Integer
        Dim itemDesc As cItemDesc

        Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(inputFile)
        ' Stays True unless the loop completes, so every Exit Sub and every exception leaves it
        ' True and ProcessOutput skips writing.
        transformFailed = True

        Try

            If inputIsFixedFormat Then
                MyReader.TextFieldType = FieldType.FixedWidth
                ' One width per itemList entry in Values order; for example, widths 5, 3 and 8
                ' read characters 1–5, 6–8 and 9–16 of each line.
                ReDim width(itemList.Count - 1)
                i = 0
                For Each itemDesc In itemList.Values
                    width(i) = itemDesc.width
                    i += 1
                Next
                MyReader.SetFieldWidths(width)
            Else
                MyReader.TextFieldType = FieldType.Delimited
                MyReader.SetDelimiters(separatorChar)
            End If

            ' Trimming happens before the empty check below, so a field of spaces alone counts as
            ' empty.
            MyReader.TrimWhiteSpace = True

            While Not MyReader.EndOfData
                Try
                    ' Counts rows read for the error messages; TextFieldParser skips blank lines,
                    ' so this can differ from the physical line number.
                    currentLine += 1
                    currentFields = MyReader.ReadFields()
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    MessageBox.Show(String.Format(My.Resources.ErreurDeFormatDansLeFichier0Ligne12, inputFile, currentLine, ex.Message), "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Exit Sub still runs the Finally below. ProcessOutput then writes no
                    ' output file.
                    Exit Sub
                End Try

                If Not allowEmptyItems Then
                    If inputIsFixedFormat Then
                        For i = 0 To MyReader.FieldWidths.Length - 1
                            If currentFields(i).Length = 0 Then
                                MessageBox.Show(String.Format(My.Resources.LaLigne0ContientUnÉlémentVide, currentLine), "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        Next
                    Else
                        ' Every field on the row is checked, including any beyond the entries of
                        ' itemList.
                        For Each s As String In currentFields
                            If s.Length = 0 Then
                                MessageBox.Show(String.Format(My.Resources.LaLigne0ContientUnÉlémentVide, currentLine), "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        Next
                    End If
                End If

                i = 0
                For Each itemDesc In itemList.Values
                    ' Fields go to items by position. A row with fewer fields than itemList has
                    ' entries throws IndexOutOfRangeException, which passes through Finally to the
                    ' caller. Extra fields are ignored.
                    itemDesc.ProcessValue(currentFields(i))
                    i += 1
                Next

                ' args is passed on as the method's parameters, so their count and types must fit
                ' one public overload of the named method.
                CallByName(Me, lineStorageFunction, CallType.Method, args)
            End While
            transformFailed = False
        Finally
            If Not MyReader Is Nothing Then
                ' Releases the input file whether the loop finished, exited early or threw.
                MyReader.Dispose()
            End If
        End Try
    End Sub

End Class
