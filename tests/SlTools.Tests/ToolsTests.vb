Imports System.Text

''' <summary>
''' Rules of cTools and of the helpers it rests on.
''' </summary>
Public Class ToolsTests

    ''' <summary>
    ''' Encrypting a file must hide its text and keep its last-write time, and decrypting must give
    ''' back the same text and the same time.
    ''' </summary>
    <Fact>
    Public Sub EncryptFileThenDecryptFileGivesBackTheFile()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), "sltools-crypt-" & Guid.NewGuid.ToString("N") & ".dat")
        ' Accented characters and a trailing line break test the round trip in the system's
        ' default encoding, not only on ASCII.
        Dim content As String = "Mot1Pass" & vbCrLf & "Caisse n°2 : prêt à l'emploi (été)" & vbCrLf
        File.WriteAllText(fileName, content, Encoding.Default)
        Dim stamp As New DateTime(2020, 5, 17, 10, 30, 0)
        ' A fixed past time means any change that encryption or decryption makes to the stamp
        ' fails the equality checks.
        File.SetLastWriteTime(fileName, stamp)
        Try
            cTools.EncryptFile(fileName)
            Dim crypted As String = File.ReadAllText(fileName, Encoding.Default)
            Assert.DoesNotContain("Mot1Pass", crypted)
            Assert.DoesNotContain("Caisse", crypted)
            Assert.Equal(stamp, File.GetLastWriteTime(fileName))

            cTools.DecryptFile(fileName)
            Assert.Equal(content, File.ReadAllText(fileName, Encoding.Default))
            Assert.Equal(stamp, File.GetLastWriteTime(fileName))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptStringAndScrambleStringRoundTrip()
        Dim secret As String = "Serveur: pôle-€ 42"
        Assert.NotEqual(secret, cTools.EncryptString(secret))
        Assert.Equal(secret, cTools.DecryptString(cTools.EncryptString(secret)))

        Dim scrambled As String = cTools.ScrambleString("MotAdminPass")
        Assert.NotEqual("MotAdminPass", scrambled)
        ' Scrambling the same text twice gives the same result, and unscrambling is given the
        ' original length, here 12.
        Assert.Equal(scrambled, cTools.ScrambleString("MotAdminPass"))
        Assert.Equal("MotAdminPass", cTools.UnScrambleString(scrambled, "MotAdminPass".Length))
        ' A scrambled name is used as a login password: printable characters only.
        Assert.True(scrambled.All(Function(c) AscW(c) > 32 AndAlso AscW(c) < 127))
    End Sub

    <Fact>
    Public Sub BuildEANMakesCodesThatCheckEANAccepts()
        ' The prefix "200" and the id 1234 fill 12 digits, "200000001234", and the 13th is the
        ' check digit.
        Dim ean As String = cTools.BuildEAN(1234, "200")
        Assert.Equal(13, ean.Length)
        Assert.StartsWith("200000001234", ean)
        Assert.True(cTools.CheckEAN(ean))
        ' Under the EAN-13 rule the first twelve digits weigh 1, 3, 1, 3…, so the sum is 89 and
        ' the check digit is (10 - 9) mod 10 = 1. A code ending in 2 fails, and a code of 12
        ' digits fails on its length.
        Assert.True(cTools.CheckEAN("4006381333931"))
        Assert.False(cTools.CheckEAN("4006381333932"))
        Assert.False(cTools.CheckEAN("400638133393"))
    End Sub

    <Fact>
    Public Sub FileConverterSumsQuantitiesOfTheSameCode()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), "sltools-conv-" & Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllText(fileName, "A12;2" & vbCrLf & "B7;3" & vbCrLf & "A12;5" & vbCrLf)
        Try
            Dim result As New Dictionary(Of String, Integer)
            Using conv As New cFileConverter
                conv.inputFile = fileName
                ' A repeated code adds its quantity to the one already stored, so A12 gives 2 + 5
                ' = 7 and two keys remain.
                conv.addToValueIfExists = True
                conv.itemList.Add("code", New cItemDesc(ItemTypes.Text))
                conv.itemList.Add("qtt", New cItemDesc(ItemTypes.Numeric))
                conv.ProcessOutput(result, New String() {"code", "qtt"})
            End Using
            Assert.Equal(2, result.Count)
            Assert.Equal(7, result("A12"))
            Assert.Equal(3, result("B7"))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub LikeSearchQuotesTheTextAndFollowsTheMode()
        ' The text is trimmed and its quote is doubled, and Beginning puts the wildcard only at
        ' the end.
        Assert.Equal(" nom LIKE 'l''ours%'", cTools.PrepareSQLLikeSearch("nom", cTools.SearchMode.Beginning, " l'ours "))
        Assert.Equal(" nom LIKE '%bleu%'", cTools.PrepareSQLLikeSearch("nom", cTools.SearchMode.SM_CONTAINS, "bleu"))
        ' Blank text gives no condition at all.
        Assert.Equal("", cTools.PrepareSQLLikeSearch("nom", cTools.SearchMode.Contains, "  "))
    End Sub

    <Fact>
    Public Sub WeekRunsFromMondayToSunday()
        ' Wednesday 17 January 2024
        Assert.Equal(#1/15/2024#, cTools.FirstDayOfWeekDate(#1/17/2024#))
        ' 17 January 2024 is a Wednesday, so its week runs from Monday the 15th to Sunday the
        ' 21st.
        Assert.Equal(#1/21/2024#, cTools.LastDayOfWeekDate(#1/17/2024#))
    End Sub

End Class
