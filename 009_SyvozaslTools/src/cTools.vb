Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Reflection
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Xml
Imports C1.Win.C1Input
Imports Microsoft.Win32

''' <summary>
''' Holds only shared helpers; the private constructor on the next line stops instances from being
''' created, so every member is called on the type itself. Two nested types are included: an
''' exception that carries extra name/value text, and an application-level handler that traces
''' unhandled exceptions and shows a dialog.
''' </summary>
Public NotInheritable Class cTools
    Private Sub New()
    End Sub

    'Retourne la chaine de caractères suivant la dernière occurence de la valeure spécifiée
    Public Shared Function SubstringAfter(ByVal lookIn As String, ByVal value As String) As String
        Dim pos As Integer

        ' LastIndexOf searches from the end, so SubstringAfter("a.b.c", ".") returns "c". When the
        ' value is absent the whole input comes back unchanged, not an empty string.
        pos = lookIn.LastIndexOf(value)
        If pos >= 0 Then
            Return lookIn.Substring(pos + value.Length)
        Else
            Return lookIn
        End If
    End Function

    Public Shared Function SubstringAfterFirst(ByVal lookIn As String, ByVal value As String) As String
        Dim pos As Integer

        ' This uses the first occurrence, so SubstringAfterFirst("a.b.c", ".") returns "b.c". An
        ' absent value returns the input unchanged, and a value that ends the input yields an
        ' empty string.
        pos = lookIn.IndexOf(value)
        If pos >= 0 Then
            If pos + value.Length = lookIn.Length Then Return ""
            Return lookIn.Substring(pos + value.Length)
        Else
            Return lookIn
        End If
    End Function

    'Retourne la chaine de caractères précédant la dernière occurence de la valeure spécifiée
    Public Shared Function SubstringBefore(ByVal lookIn As String, ByVal value As String) As String
        Dim pos As Integer

        ' With the last occurrence, SubstringBefore("3.5.1", ".") returns "3.5". A missing value
        ' returns the input as it is.
        pos = lookIn.LastIndexOf(value)
        If pos >= 0 Then
            Return lookIn.Substring(0, pos)
        Else
            Return lookIn
        End If
    End Function

    'Retourne la chaine de caractères précédant la première occurence de la valeure spécifiée
    Public Shared Function SubstringBeforeFirst(ByVal lookIn As String, ByVal value As String) As String
        Dim pos As Integer

        ' With the first occurrence, SubstringBeforeFirst("3.5.1", ".") returns "3". A value found
        ' at position 0 yields an empty string.
        pos = lookIn.IndexOf(value)
        If pos >= 0 Then
            Return lookIn.Substring(0, pos)
        Else
            Return lookIn
        End If
    End Function

    'Prépare une chaine de caractères pour une recherche commencant (StartsWith) ou contenant contains la chaine de caractère spécifiée
    Public Enum SearchMode
        ''' <summary>
        ''' StartsWith is 0 and Contains is 1. Every alias below shares one of those two values, so
        ''' a Select Case on StartsWith or Contains also matches each alias.
        ''' </summary>
        StartsWith
        Contains
        ' Other names used by callers for the same modes.
        Begin = StartsWith
        Beginning = StartsWith
        VeryStartingBy = StartsWith
        Anywhere = Contains
        Everywhere = Contains
        SM_CONTAINS = Contains
    End Enum

    ''' <summary>
    ''' Builds a fragment in DataView/DataColumn expression syntax, where * is the wildcard.
    ''' Example: fieldName "Name", mode Contains and search " O'Neil " give " Name LIKE
    ''' '*O''Neil*'". The search text is trimmed and each single quote is doubled; fieldName is
    ''' inserted verbatim.
    ''' </summary>
    Public Shared Function PrepareDataviewLikeSearch(ByVal fieldName As String, ByVal mode As SearchMode, ByVal searchString As String) As String
        'qualifie la clause composée de la recherche, prend les quotes en compte
        If searchString.Trim.Length = 0 Then Return "NULL"
        ' A blank or whitespace-only search returns the text NULL here, whereas
        ' PrepareSQLLikeSearch returns an empty string in the same case. A Nothing search string
        ' throws on Trim.
        Select Case mode
            Case SearchMode.Contains
                Return String.Format(" {0} LIKE '*{1}*'", fieldName, searchString.Trim.Replace("'", "''"))
            Case SearchMode.StartsWith
                Return String.Format(" {0} LIKE '{1}*'", fieldName, searchString.Trim.Replace("'", "''"))
            ' Reached only for integer values other than 0 and 1 cast to SearchMode, since every
            ' named member maps onto those two.
            Case Else
                Throw New SyvozaException("SearchMode invalide " & mode)
        End Select
    End Function


    Public Shared Function PrepareSQLLikeSearch(ByVal fieldName As String, ByVal mode As SearchMode, ByVal searchString As String) As String
        'qualifie la clause composée de la recherche, prend les quotes en compte
        If searchString.Trim.Length = 0 Then Return ""
        ' Same shape as the DataView version but with the SQL wildcard %: StartsWith with "ab"
        ' gives " fieldName LIKE 'ab%'". The result begins with a space, so it can be concatenated
        ' straight after a keyword; a blank search gives an empty string.
        Select Case mode
            Case SearchMode.Contains
                Return String.Format(" {0} LIKE '%{1}%'", fieldName, searchString.Trim.Replace("'", "''"))
            Case SearchMode.StartsWith
                Return String.Format(" {0} LIKE '{1}%'", fieldName, searchString.Trim.Replace("'", "''"))
            Case Else
                Throw New SyvozaException("SearchMode invalide " & mode)
        End Select
    End Function

    'retourne le premier jour du mois pour une date
    Public Shared Function FirstDayOfMonth(ByVal initialDate As Date) As Date
        ' The result is at midnight; the time of day in initialDate is dropped.
        Return New Date(initialDate.Year, initialDate.Month, 1)
    End Function

    'retourne le premier jour de l'année
    Public Shared Function FirstDayOfYear(ByVal year As Integer) As Date
        Return New Date(year, 1, 1)
    End Function

    'retourne le dernier jour de l'année
    Public Shared Function LastDayOfYear(ByVal year As Integer) As Date
        Return New Date(year, 12, 31)
    End Function

    'retourne le premier jour du mois pour une année/date donnée
    Public Shared Function FirstDayOfMonth(ByVal month As Integer, ByVal year As Integer) As Date
        Return New Date(year, month, 1)
    End Function

    'retourne le dernier jour du mois pour une année/date donnée
    Public Shared Function LastDayOfMonth(ByVal month As Integer, ByVal year As Integer) As Date
        ' Date.DaysInMonth accounts for leap years, so February gives 29 in a leap year and 28
        ' otherwise. A month outside 1 to 12 makes the Date constructor throw
        ' ArgumentOutOfRangeException.
        Return New Date(year, month, Date.DaysInMonth(year, month))
    End Function

    'retourne le dernier jour du mois pour une date
    Public Shared Function LastDayOfMonth(ByVal initialDate As Date) As Date
        Return New Date(initialDate.Year, initialDate.Month, Date.DaysInMonth(initialDate.Year, initialDate.Month))
    End Function

    'retourne le premier jour de la semaine d'une date (Lundi=1, Vendredi=5, Samedi= 6)
    Public Shared Function FirstDayOfWeekDate(ByVal initialDate As Date) As Date
        Dim ws As Integer
        ' Weekday with Monday as the first day numbers Monday 1 through Sunday 7, and adding 1 -
        ' ws days lands on Monday. A Wednesday gives ws = 3 and moves back two days; a Sunday
        ' gives 7 and moves back six. The time of day is kept.
        ws = Weekday(initialDate, FirstDayOfWeek.Monday)
        Return initialDate.AddDays(1 - ws)
    End Function

    'retourne le dernier jour de la semaine
    Public Shared Function LastDayOfWeekDate(ByVal initialDate As Date) As Date
        ' Adds six days to that Monday, which gives the Sunday of the same week with the original
        ' time of day.
        Return FirstDayOfWeekDate(initialDate).AddDays(6)
    End Function

    'permet d'obtenir une réponse textuelle de l'utilisateur
    Shared Function GetInput(ByVal title As String, ByVal maxSize As Integer, ByVal defaultValue As String, ByVal isPassword As Boolean) As String
        ' Using disposes the form once the dialog closes. OK returns the trimmed text and any
        ' other result returns Nothing, so a cancel can be told apart from an empty answer, which
        ' comes back as "".
        Using frm As New frmEnterName()
            frm.MaxSize = maxSize
            frm.HideEntry = isPassword
            If frm.ShowDialog(title, "", defaultValue) = DialogResult.OK Then
                Return frm.Result.Trim
            Else
                Return Nothing
            End If
        End Using
    End Function
    ''' <summary>
    ''' Each shorter overload funnels into the four-argument version, defaulting to an empty
    ''' starting text and a visible, non-password entry.
    ''' </summary>
    Shared Function GetInput(ByVal title As String, ByVal maxSize As Integer, ByVal defaultValue As String) As String
        Return GetInput(title, maxSize, defaultValue, False)
    End Function

    Shared Function GetInput(ByVal title As String, ByVal maxSize As Integer, ByVal isPassword As Boolean) As String
        Return GetInput(title, maxSize, "", isPassword)
    End Function

    Shared Function GetInput(ByVal title As String, ByVal maxSize As Integer) As String
        Return GetInput(title, maxSize, "", False)
    End Function

    'permet d'obtenir une réponse textuelle de l'utilisateur (multi lignes)
    Shared Function GetMultilineInput(ByVal title As String, ByVal defaultValue As String, ByVal maxLength As Integer) As String
        Using frm As New frmEnterMultiline
            ' -1 is the value the shorter overloads pass when no limit is given; in that case the
            ' form's own MaxLength is left untouched.
            If maxLength <> -1 Then frm.MaxLength = maxLength
            If frm.ShowDialog(title, "", defaultValue) = DialogResult.OK Then
                Return frm.Result.Trim
            Else
                Return Nothing
            End If
        End Using
    End Function
    Shared Function GetMultilineInput(ByVal title As String, ByVal defaultValue As String) As String
        Return GetMultilineInput(title, defaultValue, -1)
    End Function
    Shared Function GetMultilineInput(ByVal title As String) As String
        Return GetMultilineInput(title, "", -1)
    End Function
    Shared Function GetMultilineInput(ByVal title As String, ByVal maxLength As Integer) As String
        Return GetMultilineInput(title, "", maxLength)
    End Function

    'permet de valider une adresse email
    Public Shared Function IsEmail(ByVal inputEmail As String) As Boolean
        ' The pattern is anchored at both ends and requires a local part, an @, a domain with at
        ' least one dot, and a final run of two or more letters. A user@host form without a dotted
        ' suffix fails. Passing Nothing makes Regex.IsMatch throw ArgumentNullException.
        Dim strRegex As String = "^[A-Za-z0-9._%+-]+@[A-Za-z0-9.-]+\.[A-Za-z]{2,}$"
        Return Regex.IsMatch(inputEmail, strRegex)
    End Function

    'permet de valider un numéro de telephone
    Public Shared Function IsTel(ByVal inputTel As String, Optional ByVal country As String = "") As Boolean
        ' The country name is trimmed and upper-cased, so " france " selects the French rule. Any
        ' other name, including the empty default, falls back to the loose check below.
        Select Case country.Trim.ToUpper
            Case "FRANCE"
                Return IsValidFrenchPhoneNumber(inputTel)
            Case "BELGIQUE"
                Return IsValidBelgianPhoneNumber(inputTel)
            Case "ITALIE"
                Return IsValidItalianPhoneNumber(inputTel)
            Case Else
                ' Accepts any non-empty string made only of digits, underscores, hyphens, plus
                ' signs, dots and spaces, with no check on length.
                Dim strRegex As String = "^([0-9_\-\+\.\ ]+)$"
                Return Regex.IsMatch(inputTel, strRegex)
        End Select
    End Function

    Public Shared Function IsValidFrenchPhoneNumber(ByVal phoneNumber As String) As Boolean
        ' Requires the prefix 0, +33 or 0033, then a digit from 1 to 9, then exactly eight more
        ' digits. No separators are allowed, so a ten-digit number written with spaces between
        ' digit pairs fails.
        Dim strRegex As String = "^(0|\+33|0033)[1-9](\d{2}){4}$"
        Return Regex.IsMatch(phoneNumber, strRegex)
    End Function

    Public Shared Function IsValidBelgianPhoneNumber(ByVal phoneNumber As String) As Boolean
        ' Requires the prefix 0, +32 or 0032 followed by exactly nine digits, so a national number
        ' is ten digits long including the leading 0.
        Dim strRegex As String = "^(0|\+32|0032)\d{9}$"
        Return Regex.IsMatch(phoneNumber, strRegex)
    End Function

    Public Shared Function IsValidItalianPhoneNumber(ByVal phoneNumber As String) As Boolean
        ' Allows an optional +39 or 0039 and one optional whitespace, then five two-digit groups.
        ' Each of the first four groups may be followed by one hyphen, dot or whitespace, so
        ' exactly ten digits are required after the prefix.
        Dim strRegex As String = "^(?:\+39|0039)?\s?(?:\d{2}[-.\s]?){4}\d{2}$"
        Return Regex.IsMatch(phoneNumber, strRegex)
    End Function

    'normalise un numéro de téléphone
    Public Shared Function NormalizeTel(ByVal tel As String) As String
        ' Produces a digits-only national form: "+33 1 23 45 67 89" becomes "0123456789", since
        ' +33 is replaced by 0 and then every non-digit is dropped. The +33 replacement is not
        ' anchored to the start of the string.
        Try


            ' Vérifie si la chaîne de caractères est vide
            If String.IsNullOrEmpty(tel) Then
                Return ""
            End If

            ' Vérifie si la chaîne ne contient que des espaces
            If tel.Trim.Length = 0 Then
                Return ""
            End If

            ' Remplace l'indicatif +33 par 0
            tel = tel.Replace("+33", "0")

            ' Vérifie si le numéro de téléphone commence par un + autre que les indicateurs français
            If tel.StartsWith("+") Then
                ' This test runs after the +33 replacement, so only numbers with another
                ' international prefix reach it, and they come back as an empty string.
                Return ""
            End If

            ' Supprime tout ce qui n'est pas un chiffre
            tel = New String(tel.Where(Function(x) Char.IsDigit(x)).ToArray())

            ' Ajoute le 0 initial si le numéro a 9 chiffres
            If tel.Length = 9 Then tel = "0" & tel

            ' A nine-digit result has gained a leading 0 to make ten digits. Every other length is
            ' returned as it stands, whether ten digits, longer or shorter.
            Return tel


        Catch ex As Exception

            Throw

        End Try

    End Function

    'permet de vérifier qu'une rentrée est un entier
    Public Shared Function IsInteger(ByVal inputNumber As String) As Boolean
        ' Long.TryParse accepts an optional sign and surrounding whitespace. It fails on Nothing,
        ' decimals and thousands separators. Because it parses into Long, values beyond the
        ' Integer range, such as 3000000000, are accepted.
        Dim parsed As Long = 1
        Return Long.TryParse(inputNumber, parsed)
    End Function

    'permet de vérifier qu'une rentrée est un entier ou empty
    Public Shared Function IsIntegerOrEmpty(ByVal inputNumber As String) As Boolean
        If String.IsNullOrEmpty(inputNumber) Then
            Return True
        End If
        Dim parsed As Integer = 1
        ' This parses into Integer, unlike IsInteger, so 3000000000 passes IsInteger but fails
        ' here.
        Return Integer.TryParse(inputNumber, parsed)
    End Function

    ''' <summary>
    ''' Suited to a KeyPress-style filter. Char.IsNumber covers every Unicode numeric category, not
    ''' just 0 to 9. Both . and , pass, so either decimal separator works, and control characters
    ''' such as Backspace pass, so editing keys are not blocked.
    ''' </summary>
    Public Shared Function IsGridCharNumeric(ByVal inputChar As Char) As Boolean
        'Alphabetic characters are indicated with the following:
        '
        'Lu-type characters (Uppercase letters); Ll-type characters (Lowercase letters); Lt-type characters (Titlecase); Lm-type characters (Modifier letters); Lo-type characters (Other letters); Diacritic markings. Nonspacing and combining marks.
        'Numeric characters are indicated with the Nd-type characters (decimal digits).
        'Punctuation marks are indicated with the Pc-type characters (connecting punctuation) Symbols include the following types Sm (mathematical symbols), Sc (currency symbol), Sk (modifier symbol), and So (other symbol).

        'nd, separators for numerical fields, control characters
        Return Char.IsNumber(inputChar) OrElse _
            inputChar = "."c OrElse _
            inputChar = ","c OrElse Char.IsControl(inputChar)
    End Function

    'Permet de vérifier qu'une adresse IP est valide
    Public Shared Function ISValidIP(ByVal ipAddress As String) As Boolean

        ' Nothing and empty are rejected up front, before Split is reached.
        If String.IsNullOrEmpty(ipAddress) Then Return False

        ' CType turns the one-character string into a single-element Char array, so the split is
        ' on dots only.
        Dim ip As String() = ipAddress.Split(CType(".", Char()))
        Dim octet As Integer

        If ip.Length <> 4 Then Return False

        For Each s As String In ip
            If (Not Integer.TryParse(s, octet)) OrElse octet < 0 OrElse octet > 255 Then Return False
        Next

        Return True

    End Function

    'Permet de passer une image en array de bytes pour stockage BDD
    Public Shared Function ImageToByteArray(ByVal imageIn As Drawing.Image) As Byte()
        Using oStream As New MemoryStream()
            ' RawFormat keeps the encoding the image was loaded with, so an image read from JPEG
            ' data is saved back as JPEG bytes.
            imageIn.Save(oStream, imageIn.RawFormat)
            Return oStream.ToArray()
        End Using
    End Function

    'Permet de passer un array de bytes provenant de la BDD en image
    Public Shared Function ByteArrayToImage(ByVal byteArrayIn As Byte()) As Drawing.Image
        ' le flux doit rester ouvert pendant toute la durée de vie de l'image
        Dim oStream As New MemoryStream(byteArrayIn)
        Return Drawing.Image.FromStream(oStream)

    End Function
    'retourne 1 si la valeur est positive ou null
    Public Shared Function SignPos(ByVal value As Double) As Integer
        ' Zero counts as positive and returns 1. NaN fails the comparison and returns -1.
        If (value >= 0) Then
            Return 1
        Else
            Return -1
        End If
    End Function

    Public Shared Function IsRuntimeMode(ByVal frm As Control) As Boolean

        ' Site is Nothing for a control that no designer hosts, so runtime is assumed. Only a
        ' sited control whose site reports DesignMode returns False.
        If frm.Site Is Nothing OrElse (Not frm.Site.DesignMode) Then
            Return True
        Else
            Return False
        End If
    End Function

    'ouvre la page d'info demandée
    Public Shared Sub OpenSyvozaWebpage(ByVal page As String)
        'process les hyperliens arrivant ici (compatible .NET 3.5)
        System.Diagnostics.Process.Start(New ProcessStartInfo() With {.UseShellExecute = True, .FileName = SyvozaInfoURL() & page})
    End Sub

    Public Shared Sub SendEmail(ByVal adress As String)
        ' UseShellExecute hands the mailto: URI to whatever program the system associates with it.
        ' The address is concatenated without any encoding.
        System.Diagnostics.Process.Start(New ProcessStartInfo() With {.UseShellExecute = True, .FileName = "mailto:" + adress})
    End Sub


    'retourne l'URL d'info a utiliser
    Public Shared Function SyvozaInfoURL() As String
        ' The environment variable, when set, replaces the built-in base URL. It is read twice,
        ' once for the test and once for the returned value.
        If System.Environment.GetEnvironmentVariable("SOLSYSINFOURL") Is Nothing Then
            Return "http://www.support-portal.example"
        Else
            Return System.Environment.GetEnvironmentVariable("SOLSYSINFOURL")
        End If
    End Function
    ''' <summary>
    ''' The folder name comes from the text before the last dot of version, so a version of the form
    ''' a.b.c gives "va.b/". Without the override the base is the info URL plus a fixed path. An
    ''' override gets a trailing slash added if it lacks one, then the version folder is appended.
    ''' </summary>
    Public Shared Function Detail2DownloadURL(ByVal version As String) As String
        Dim downloadUrl As String
        downloadUrl = System.Environment.GetEnvironmentVariable("DETAIL2DOWNLOADURL")
        If downloadUrl Is Nothing Then
            Return String.Format("{0}/detail2/download/v{1}/", SyvozaInfoURL(), SubstringBefore(version, "."))
        Else
            If Not downloadUrl.EndsWith("/") Then
                downloadUrl += "/"
            End If
            Return String.Format("{0}v{1}/", downloadUrl, SubstringBefore(version, "."))
        End If
    End Function
    ''' <summary>
    ''' Appends a fixed transfer folder path to whatever SyvozaInfoURL returns, so the same
    ''' environment override applies here.
    ''' </summary>
    Public Shared Function TeamViewerDownloadURL() As String
        Return String.Format("{0}/transfer/TeamViewer/", SyvozaInfoURL())
    End Function

    'check network
    Public Shared Function CheckNetworkConnection(ByVal server As String) As defs.ConnectionStatus
        'Check if Computer is connected to a network.
        If My.Computer.Network.IsAvailable = False Then
            Return defs.ConnectionStatus.ClientComputerDisconnected
        End If

        ' Only the local network availability is tested. Whenever a network is available the
        ' result is NoError, so this method never returns ServerComputerDisconnected or
        ' SQLServerDisconnected.
        Return defs.ConnectionStatus.NoError

    End Function
    'mapping error type vers error text
    Public Shared Function GetConnexionErrorStr(ByVal errorType As defs.ConnectionStatus) As String
        ' NoError and any status without its own case both map to the no-error text.
        Select Case errorType
            Case defs.ConnectionStatus.ClientComputerDisconnected
                Return My.Resources.ErrorVotreOrdinateurSembleNePasEtreConnecteAInternetVerifiez
            Case defs.ConnectionStatus.ServerComputerDisconnected
                Return My.Resources.ErrorLOrdinateurServeurSembleNePasEtreActifContactezVotre
            Case defs.ConnectionStatus.SQLServerDisconnected
                Return My.Resources.ErrorLaBaseDeDonneesEstInnaccessibleContactezVotreAdministrateur
            Case Else
                Return My.Resources.TxtAucuneErreur
        End Select
    End Function

    ' enhanced to accept mixture of case letters for searching
    ' not specific to listboxes but certainly appropriate for
    ' returning the first item position in a listbox in a
    ' case-insensitive way 
    Public Shared Function FindStringInListBox(ByVal lst As ListBox, ByVal searchStr As String) As Integer
        Dim i As Integer

        ' Compares the displayed text from GetItemText, which honours DisplayMember, after
        ' lower-casing both sides, and returns the first matching index. Only whole-text equality
        ' counts, not a prefix. An empty list or no match returns -1.
        For i = 0 To lst.Items.Count - 1
            If lst.GetItemText(lst.Items(i)).ToLower = searchStr.ToLower Then
                Return i
            End If

        Next i
        Return -1

    End Function


    'convertit une image bitmap image en icon
    Public Shared Function GetIcon(ByVal img As System.Drawing.Bitmap) As System.Drawing.Icon
        ' GetHicon creates an unmanaged icon handle that the Bitmap does not track, so it has to
        ' be released explicitly.
        Dim hIcon As IntPtr = img.GetHicon
        Try
            Using ico As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
                ' The clone is what is returned. The temporary Icon wrapping hIcon is disposed by
                ' Using, and the handle itself is released in the Finally block.
                Return CType(ico.Clone(), System.Drawing.Icon)
            End Using
        Finally
            Try
                ' Finally runs whether the clone succeeds or throws, so the handle from GetHicon
                ' is released on every path where the native function can be called.
                DestroyIcon(hIcon)
            Catch ex As TypeLoadException
                ' user32's DestroyIcon is missing under Mono on Linux (EntryPointNotFound/DllNotFound).
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Declared Private, so in this class only GetIcon calls it.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Public Shared Function HasFrameworkInstalled(ByVal requestedVersion As defs.FWVersion) As Boolean
        Select Case requestedVersion
            Case defs.FWVersion.v35SP1
                ' GetValue returns the default 0 when the value is absent and Nothing when the key
                ' itself is absent. Assigning Nothing to an Integer gives 0, so both cases report
                ' not installed; a non-zero SP value is required.
                Dim sp As Integer = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5", "SP", 0)
                Return sp > 0

            Case defs.FWVersion.v40
                ' The v4 Full key's Install value must be present and non-zero for the result to
                ' be True.
                Dim sp As Integer = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Install", 0)
                Return sp > 0

            Case defs.FWVersion.v48
                ' 4.8 est installé
                Const subkey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
                Const keyName As String = "Release"
                ' The test below is greater than or equal to this minimum Release value, so any
                ' higher release number also reports True.
                Const minValue As Integer = 528040
                ' The 32-bit registry view is opened explicitly, so a 64-bit process reads the
                ' same location as a 32-bit one. A missing key or a missing value falls through to
                ' False.
                Using ndpKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32).OpenSubKey(subkey)
                    If ndpKey IsNot Nothing AndAlso ndpKey.GetValue(keyName) IsNot Nothing Then
                        Return (Convert.ToInt32(ndpKey.GetValue(keyName)) >= minValue)
                    End If
                End Using
                Return False
            Case Else
                ' Any FWVersion member without its own case throws here, so adding an enum member
                ' needs a matching branch.
                Throw New Exception("Test non implémenté")
        End Select
    End Function

    Public Shared Function GetProgramFilesDir() As String
        ' ProgramFiles(x86) exists on 64-bit Windows, so there the 32-bit program folder is
        ' chosen. Either way the result ends with a backslash.
        If System.Environment.GetEnvironmentVariable("ProgramFiles(x86)") Is Nothing Then
            Return System.Environment.GetEnvironmentVariable("ProgramFiles") & "\"
        Else
            Return System.Environment.GetEnvironmentVariable("ProgramFiles(x86)") & "\"
        End If
    End Function

    Public Shared Function IsDevSyvozaMachine() As Boolean
        ' Only the presence of the variable matters; its value is ignored.
        Return Not System.Environment.GetEnvironmentVariable("IS_DEV_SYVOZA_MACHINE") Is Nothing
    End Function

    'retourne l'adresse IP ou nothing
    Public Shared Function GetIPAddress() As String
        Try
            Dim Rawdata As String
            Dim ips As MatchCollection

            Using Client As New WebClient
                ' Downloads the public check page over HTTP. Any network failure drops to the
                ' Catch block and returns Nothing.
                Rawdata = Client.DownloadString("http://checkip.dyndns.org/")
            End Using

            ' Takes the first run of four dot-separated groups of one to three digits in the
            ' response. If there is none, Item(0) throws, and the Catch block turns that into
            ' Nothing as well.
            ips = (New Regex("\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}").Matches(Rawdata))
            Return ips.Item(0).ToString

        Catch
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' These bits are combined in the Integer opt of GetExceptionInfo. ExcOffset (2) adds IL and
    ''' native offsets, ExcSystem (4) keeps frames from every namespace, ExcAll (6) sets both, and
    ''' ExcSyvoza (0) sets neither.
    ''' </summary>
    <Flags()> _
    Friend Enum ExceptionOptions
        ExcOffset = &H2
        ExcSystem = &H4
        ExcAll = &H6
        ExcSyvoza = &H0
    End Enum

    'sauvegarder un message dans un fichier de trace
    Public Shared Sub QuickLogToFile(ByVal fileName As String, ByVal ex As Exception, ByVal message As String)
        ' Sets properties on the shared LogHelper type before writing, so these settings stay in
        ' effect for later LogHelper calls elsewhere.
        FileLogHelper.PrepareSimpleLogFileName(fileName)
        LogHelper.LogTime = True
        LogHelper.SetLogOutputs(False, True)
        ' With no exception only the message is logged, at Info gravity. Otherwise the exception
        ' overload receives both the exception and the message.
        If ex Is Nothing Then
            LogHelper.WriteLine(message, LogGravity.Info)
        Else
            LogHelper.WriteLine(ex, message)
        End If
    End Sub

    Public Shared Function GetExceptionInfo(ByVal e As Exception, ByVal opt As Integer) As String
        Dim stack As StackTrace
        Dim builder As New Text.StringBuilder
        Dim i As Integer 'stack frame index
        Dim syvozaOnlyDisplayed As Boolean = False

        ' Passing True asks for file names and line numbers, which are filled in only when debug
        ' symbols are available. Without them GetFileName gives Nothing, which VB treats as equal
        ' to "", so the location part is skipped.
        stack = New StackTrace(e, True)
        ' The output starts with the message and a blank line, followed by one line per kept
        ' frame, or two lines when a location is known.
        builder.AppendLine(e.Message)
        builder.AppendLine()
        For i = 0 To stack.FrameCount - 1
            Dim sb As New Text.StringBuilder
            Dim frame As StackFrame
            Dim method As MemberInfo

            frame = stack.GetFrame(i)
            method = frame.GetMethod
            If Not method Is Nothing AndAlso Not method.DeclaringType Is Nothing Then
                Dim classname As String
                Dim subModule As String
                ' The dot is appended before taking the first segment, so IndexOf always finds
                ' one: namespace "Syvoza.Tools" gives "Syvoza", and a type with no namespace gives
                ' "." and an empty segment.
                classname = method.DeclaringType.Namespace & "."
                subModule = classname.Substring(0, classname.IndexOf("."c))
                ' With ExcSystem set, every frame is written. Without it, frames are written until
                ' the first frame whose first segment is "Syvoza", and after that only such
                ' frames. Example with opt 0 and frames System, System, Syvoza, System, Syvoza:
                ' the first three and the last are written, and the fourth is dropped.
                If (opt And ExceptionOptions.ExcSystem) <> 0 Or subModule = "Syvoza" Or Not syvozaOnlyDisplayed Then
                    If (opt And ExceptionOptions.ExcSystem) = 0 And subModule = "Syvoza" Then
                        ' Set only in filtered mode, once a matching frame has been written; from
                        ' then on the Not syvozaOnlyDisplayed term no longer lets other frames
                        ' through.
                        syvozaOnlyDisplayed = True
                    End If
                    sb.Append(classname)
                    sb.Append(method.DeclaringType.Name & ".")
                    sb.Append(method.Name)
                    Dim params As ParameterInfo() = frame.GetMethod.GetParameters
                    Dim p As ParameterInfo
                    Dim param As New System.Text.StringBuilder
                    param.Append("(")
                    For Each p In params
                        ' The builder holds just "(" until the first parameter is added, so a
                        ' separator goes before every parameter except the first, giving "(a As
                        ' String, b As Int32)".
                        If param.Length <> 1 Then
                            param.Append(", ")
                        End If
                        param.Append(p.Name & " As " & p.ParameterType.Name)
                    Next
                    param.Append(")")
                    sb.Append(param)
                    If frame.GetFileName() <> "" Then
                        sb.AppendLine()
                        ' Only the file name after the last backslash is kept. The parenthesis
                        ' opened here is closed further down, after the optional offsets.
                        sb.Append(vbTab & "(" & frame.GetFileName.Substring(frame.GetFileName.LastIndexOf("\"c) + 1) & ", Line " & frame.GetFileLineNumber() & ", Col " & frame.GetFileColumnNumber)
                    End If
                    If (opt And ExceptionOptions.ExcOffset) <> 0 Then
                        If frame.GetILOffset <> StackFrame.OFFSET_UNKNOWN Then
                            sb.Append(", IL offset " & frame.GetILOffset.ToString)
                        End If
                        ' When no file name is known, these offsets follow the parameter list
                        ' directly, with no surrounding parentheses.
                        sb.Append(", native offset " & frame.GetNativeOffset)
                    End If
                    ' Repeats the earlier file-name test so that the parenthesis opened with the
                    ' location is closed.
                    If frame.GetFileName <> "" Then
                        sb.Append(")")
                    End If
                    builder.AppendLine(sb.ToString)
                End If
            End If
        Next
        ' Assigning to the function name sets its return value, which is equivalent to Return
        ' here.
        GetExceptionInfo = builder.ToString
    End Function

    Public Shared Function GetExceptionInfo(ByVal e As Exception) As String
        ' The default includes frames from every namespace plus both offsets.
        Return GetExceptionInfo(e, ExceptionOptions.ExcAll)
    End Function

    Public Shared Function ExceptionContains(ByVal ex As Exception, ByVal str As String) As Boolean
        ' Walks the InnerException chain and tests each message and each full type name, namespace
        ' included, with a case-sensitive substring match. "SqlException" therefore matches a
        ' System.Data.SqlClient.SqlException at any depth, and Nothing returns False.
        Do While (ex IsNot Nothing)
            If (ex.Message.Contains(str) OrElse ex.GetType().ToString.Contains(str)) Then Return True
            ex = ex.InnerException
        Loop
        Return False
    End Function

    Public Shared Function GetFullExceptionText(ByVal ex As Exception) As String
        Dim builder As New Text.StringBuilder

        Dim newline As String = vbCrLf
        ' Each level of the chain gets a header with its short type name, then GetExceptionInfo
        ' with all options, outermost exception first.
        Do While Not ex Is Nothing
            ' In the format string {0} is the newline, {1} the type name and {2} the frame text,
            ' so the header and the body each end with CRLF.
            builder.Append(String.Format("--- Exception: {1} ---{0}{2}{0}", newline, ex.GetType().Name, GetExceptionInfo(ex)))
            ex = ex.InnerException
        Loop
        Return builder.ToString
    End Function

    'sauvegarder un message dans un fichier de trace
    Public Shared Sub LogSyvozaException(ByVal message As String, ByVal ex As Exception, Optional ByVal filename As String = "slsException.log")
        ' Uses the same shared LogHelper setup as QuickLogToFile, but defaults to its own file
        ' name and puts two blank lines before and after each entry.
        FileLogHelper.PrepareSimpleLogFileName(filename)
        LogHelper.LogTime = True
        LogHelper.SetLogOutputs(False, True)
        LogHelper.SkipLine()
        LogHelper.SkipLine()
        If ex Is Nothing Then
            LogHelper.WriteLine(message, LogGravity.Info)
        Else
            LogHelper.WriteLine(ex, message)
        End If
        LogHelper.SkipLine()
        LogHelper.SkipLine()
    End Sub


    '-------------------------------------------------------------------
    ' déclaration de la classe exception de base
    '-------------------------------------------------------------------

    <Serializable()> _
    Public Class SyvozaException
        Inherits Exception
        ''' <summary>
        ''' Holds the extra parameter text built up by AddParam; it starts empty.
        ''' </summary>
        Dim msg As String = ""
        Public Overrides ReadOnly Property Message As String
            Get
                ' Message always ends with a CRLF followed by the accumulated parameters, even
                ' when none were added.
                Return MyBase.Message & vbCrLf & msg
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Only this constructor logs. Building the exception writes its message and inner
        ''' exception to the default exception log through LogSyvozaException, whether or not the
        ''' exception is then thrown.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
            cTools.LogSyvozaException(message, innerException)
        End Sub

        ''' <summary>
        ''' Restores msg from the "msg" entry written by GetObjectData, so added parameters survive
        ''' a serialization round trip.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            msg = info.GetString("msg")
        End Sub

        <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Stored under the same key that the serialization constructor reads back.
            info.AddValue("msg", msg)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Sub AddParam(ByVal param As String, ByVal value As String)
            ' Each call appends a tab-indented "name=value" line. Calling twice with the same name
            ' keeps both lines.
            msg &= vbTab & param & "=" & value & vbCrLf
        End Sub

        Public Sub AddParam(ByVal param As String, ByVal value As Integer)
            ' The Integer and Long overloads turn the value into text through the & operator and
            ' produce the same line format.
            msg &= vbTab & param & "=" & value & vbCrLf
        End Sub

        Public Sub AddParam(ByVal param As String, ByVal value As Long)
            msg &= vbTab & param & "=" & value & vbCrLf
        End Sub


    End Class

    '-------------------------------------------------------------------
    ' classe de traitement correct des Exceptions au niveau de l'applicaton
    '-------------------------------------------------------------------

    Public Class GlobalExceptionHandler
        ' trace passe par réf le global trace
        Private tr As CBaseTrace = defs.trReal

        ' handler qui intercepte les Exceptions System
        ' il suffit juste d'avoir implémenter cette class et de l'instancier
        Public Sub OnThreadException(ByVal thrdExcInfo As System.Threading.ThreadExceptionEventArgs)
            ' première étape, on traces les Exceptions ds le trace listener
            If Not tr Is Nothing Then

                ' Tracing is wrapped in Try, so a failure while formatting or writing the trace
                ' cannot prevent the dialog below from being shown.
                Try
                    Dim myexc As Exception
                    Dim details As String = Nothing

                    myexc = thrdExcInfo.Exception
                    ' Each exception in the InnerException chain gets its own trace block at Error
                    ' level, outermost first.
                    While myexc IsNot Nothing
                        details = GetExceptionInfo(myexc, ExceptionOptions.ExcAll)

                        tr.TraceMsg("---------- EXCEPTION -----------" & vbCrLf & _
                                    details & vbCrLf & _
                                    "----------------------------------", TraceLevel.Error)
                        myexc = myexc.InnerException

                    End While
                Catch ex As Exception
                End Try
            End If

            ' The type comparison is exact. A SqlException at the top or as the direct
            ' InnerException selects the SQL dialog; deeper nesting or any other type selects the
            ' general dialog.
            If Not thrdExcInfo.Exception.GetType Is GetType(SqlClient.SqlException) _
             AndAlso (thrdExcInfo.Exception.InnerException Is Nothing _
             OrElse thrdExcInfo.Exception.InnerException.GetType IsNot GetType(SqlClient.SqlException)) Then

                Using exceptionFrm As New ExceptionMail()
                    ' An Abort result ends the process at once with exit code 1. Any other result
                    ' returns and lets the application continue.
                    If exceptionFrm.ShowDialog(thrdExcInfo.Exception) = DialogResult.Abort Then
                        System.Environment.Exit(1)
                    End If
                End Using

            Else
                Using exceptionSQLFrm As New ExceptionSQL()
                    If exceptionSQLFrm.ShowDialog(thrdExcInfo.Exception) = DialogResult.Abort Then
                        System.Environment.Exit(1)
                    End If
                End Using
            End If
        End Sub

        ' get and open the xml hints file
        Private mxmlHints As XmlDocument
        ''' <summary>
        ''' Records that no hints file was found, so the disk is not searched again on later reads.
        ''' </summary>
        Private noHints As Boolean
        Private ReadOnly Property xmlHints As XmlDocument
            Get
                ' Lazy load: the first read searches for the file, and later reads return the
                ' cached document, or Nothing, without touching the disk.
                If noHints Then
                    Return Nothing
                ElseIf mxmlHints Is Nothing Then
                    OpenXMLHintFile()
                    If mxmlHints Is Nothing Then noHints = True
                End If
                Return mxmlHints
            End Get
        End Property

        Private Sub OpenXMLHintFile()
            Dim execPath, executableName, transformFileName As String

            'recup execpath (autod)
            execPath = Path.GetDirectoryName(Application.ExecutablePath)
            ' The hints file name is the executable's name without its extension plus
            ' "_Hints.xml".
            executableName = Path.GetFileNameWithoutExtension(Application.ExecutablePath)
            transformFileName = Path.GetFileNameWithoutExtension(Application.ExecutablePath)

            ' regarde dans le répertoire d'execution
            transformFileName = Path.Combine(execPath, executableName) & "_Hints.xml"
            ' Falls back to the parent of the executable's folder when the file is not next to the
            ' executable; only these two places are searched.
            If Not File.Exists(transformFileName) Then
                ' regarde dans le répertoire parent
                execPath = Path.GetDirectoryName(execPath)
                transformFileName = Path.Combine(execPath, executableName) & "_Hints.xml"
            End If
            ' check l'existence du fichier sinon pas de hints
            If File.Exists(transformFileName) Then
                mxmlHints = New XmlDocument
                ' With no XmlResolver, DTDs and external entities referenced by the file are not
                ' fetched while loading.
                mxmlHints.XmlResolver = Nothing
                ' Errors from Load propagate to whoever read the xmlHints property.
                mxmlHints.Load(transformFileName)
            End If

        End Sub
    End Class

    ''' <summary>
    ''' A Nothing filter becomes the all-files filter and a Nothing startup directory becomes the
    ''' application's startup path. Cancelling returns Nothing rather than an empty string.
    ''' </summary>
    Public Shared Function GetSaveFileName(ByVal filter As String, ByVal title As String, ByVal startupDir As String, ByVal overwritePrompt As Boolean, Optional ByVal startupName As String = "") As String
        Using dlg As New SaveFileDialog
            ' Set filter for file extension and default file extension
            If filter Is Nothing Then
                dlg.Filter = "Tous les fichiers|*.*"
            Else
                dlg.Filter = filter
            End If
            If startupDir Is Nothing Then
                dlg.InitialDirectory = Application.StartupPath
            Else
                dlg.InitialDirectory = startupDir
            End If
            dlg.Title = title
            dlg.OverwritePrompt = overwritePrompt
            dlg.FileName = startupName

            ' Display SaveFileDialog by calling ShowDialog method 
            Dim result As DialogResult = dlg.ShowDialog()


            ' Get the selected file name
            If result = DialogResult.OK Then
                Return dlg.FileName
            End If
        End Using
        Return Nothing
    End Function

    Public Shared Function GetSaveFileName(ByVal title As String) As String
        ' The shorter overloads always turn the overwrite prompt on and leave the file name empty
        ' unless one is given.
        Return GetSaveFileName(Nothing, title, Nothing, True, "")
    End Function

    Public Shared Function GetSaveFileName(ByVal filter As String, ByVal title As String) As String
        Return GetSaveFileName(filter, title, Nothing, True, "")
    End Function

    Public Shared Function GetSaveFileName(ByVal filter As String, ByVal title As String, ByVal startupDir As String) As String
        Return GetSaveFileName(filter, title, startupDir, True, "")
    End Function

    Public Shared Function GetSaveFileName(ByVal filter As String, ByVal title As String, ByVal startupDir As String, ByVal startupName As String) As String
        Return GetSaveFileName(filter, title, startupDir, True, startupName)
    End Function

    Public Shared Function GetOpenFileName(ByVal title As String, ByVal filter As String, ByVal startupDir As String) As String
        Using dlg As New OpenFileDialog
            ' CheckFileExists makes the dialog refuse names of files that do not exist, so an OK
            ' result points to a file that existed when it was chosen.
            dlg.CheckFileExists = True
            ' Set filter for file extension and default file extension
            If filter Is Nothing Then
                dlg.Filter = "Tous les fichiers|*.*"
            Else
                dlg.Filter = filter
            End If
            If startupDir Is Nothing Then
                dlg.InitialDirectory = Application.StartupPath
            Else
                dlg.InitialDirectory = startupDir
            End If
            dlg.Title = title

            ' Display OpenFileDialog by calling ShowDialog method 
            Dim result As DialogResult = dlg.ShowDialog()

            ' Get the selected file name
            If result = DialogResult.OK Then
                Return dlg.FileName
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Arguments come title first, then filter, which is the reverse of the GetSaveFileName order.
    ''' </summary>
    Public Shared Function GetOpenFileName(ByVal title As String, ByVal filter As String) As String
        Return GetOpenFileName(title, filter, Nothing)
    End Function

    Public Shared Function GetOpenFileName(ByVal title As String) As String
        Return GetOpenFileName(title, Nothing, Nothing)
    End Function

    'interface compat
    Public Shared Function EnterInteger(ByVal title As String, ByRef result As Integer, ByVal min As Integer, ByVal max As Integer) As Boolean
        Using frm As New frmEnterNumber
            ' The form starts from the caller's current value. Only Cancel leaves result
            ' untouched; any other dialog result writes the form's value back into result.
            frm.Result = result
            If frm.ShowDialog(title, FormatTypeEnum.Integer, min, max) = DialogResult.Cancel Then
                Return False
            Else
                result = frm.Result
                Return True
            End If
        End Using
    End Function
    'interface compat
    Public Shared Function EnterInteger(ByVal title As String, ByRef result As Integer) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            ' Nothing is passed for both bounds, whatever the form does with that.
            If frm.ShowDialog(title, FormatTypeEnum.Integer, Nothing, Nothing) = DialogResult.Cancel Then
                Return False
            Else
                result = frm.Result
                Return True
            End If
        End Using
    End Function


    'récupérer un long par rempart de limiter
    Public Shared Function EnterNumeric(ByVal title As String) As Long
        Using frm As New frmEnterNumber
            ' A minimum of 1 is passed and -1 is returned on cancel, so a return of -1 marks a
            ' cancelled entry.
            If frm.ShowDialog(title, FormatTypeEnum.Integer, 1, Nothing) = DialogResult.Cancel Then
                Return -1
            Else
                Return frm.Result
            End If
        End Using
    End Function

    'interface compat
    Public Shared Function EnterDecimalNumber(ByVal title As String, ByRef result As Decimal, ByVal min As Decimal, ByVal max As Decimal) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            ' Uses the GeneralNumber format with the given bounds; as with the integer version,
            ' result changes only when the dialog is not cancelled.
            If frm.ShowDialog(title, FormatTypeEnum.GeneralNumber, min, max) = DialogResult.Cancel Then
                Return False
            Else
                result = frm.Result
                Return True
            End If
        End Using
    End Function
    'interface compat
    Public Shared Function EnterDecimalNumber(ByVal title As String, ByRef result As Decimal) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            If frm.ShowDialog(title, FormatTypeEnum.GeneralNumber, Nothing, Nothing) = DialogResult.Cancel Then
                Return False
            Else
                result = frm.Result
                Return True
            End If
        End Using
    End Function

    Public Shared Function EnterDoubleNumber(ByVal title As String, ByRef result As Double) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            ' Same flow as the Decimal version, with frm.Result converted to Double when assigned
            ' to result.
            If frm.ShowDialog(title, FormatTypeEnum.GeneralNumber, Nothing, Nothing) = DialogResult.Cancel Then
                Return False
            Else
                result = frm.Result
                Return True
            End If
        End Using
    End Function

    Public Shared Function EnterDoubleNumber(ByVal title As String, ByRef result As Double, ByVal min As Double, ByVal max As Double) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            If frm.ShowDialog(title, FormatTypeEnum.GeneralNumber, min, max) = DialogResult.Cancel Then
                Return False
            Else
                result = frm.Result
                Return True
            End If
        End Using
    End Function

    Public Shared Function EnterPercent(ByVal title As String, ByRef result As Double) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            ' The bounds 0 and 1 mean the value is a fraction, not a figure from 0 to 100.
            If frm.ShowDialog(title, FormatTypeEnum.Percent, 0, 1) = DialogResult.Cancel Then
                Return False
            Else
                ' Rounded to four decimals, which is two decimals once shown as a percentage:
                ' 0.123456 becomes 0.1235.
                result = Math.Round(CDbl(frm.Result), 4)
                Return True
            End If
        End Using
    End Function

    Public Shared Function EnterCurrency(ByVal title As String, ByRef result As Double) As Boolean
        Using frm As New frmEnterNumber
            frm.Result = result
            ' No bounds are passed for a currency amount.
            If frm.ShowDialog(title, FormatTypeEnum.Currency) = DialogResult.Cancel Then
                Return False
            Else
                ' Rounded to two decimals with Math.Round's default round-half-to-even rule, so
                ' 12.3456 becomes 12.35.
                result = Math.Round(CDbl(frm.Result), 2)
                Return True
            End If
        End Using
    End Function

    Public Shared Function EnterDate(ByVal title As String, ByRef result As Date) As Boolean
        Using frm As New frmEnterDate
            frm.Desc = title
            ' Unlike the number dialogs, only an OK result is accepted. result serves as the
            ' starting date and is left unchanged on any other result.
            If frm.ShowDialog(result) = DialogResult.OK Then
                result = frm.Result
                Return True
            End If
        End Using
        Return False
    End Function

    'construction de code EAN
    Public Shared Function BuildEAN(ByVal id As Long, ByVal prefix As String) As String
        ' id is padded with zeros so that prefix and id fill 12 digits, then one check digit is
        ' appended. Example: prefix "20" and id 123 give "200000000123", check digit 4, result
        ' "2000000001234". PadLeft never truncates, so an id too long for the space gives a longer
        ' string, and a prefix over 12 characters makes PadLeft throw.
        Dim EAN As String
        'compute value from prefix and value and increment value
        EAN = prefix & id.ToString.PadLeft(12 - prefix.Length, "0"c)
        'retourne le code
        Return EAN & ComputeEANCheck(EAN)

    End Function

    ''' <summary>
    ''' Needs at least 12 characters and reads only indexes 0 to 11. Digits at odd indexes are
    ''' weighted 3 and those at even indexes 1, and the check digit lifts the weighted sum to a
    ''' multiple of 10. For "200000000123" the odd indexes sum to 4, times 3 gives 12, the even
    ''' indexes sum to 4, the total is 16, so the check digit is 4.
    ''' </summary>
    Public Shared Function ComputeEANCheck(ByVal EAN As String) As Integer
        Dim total1 As Integer = 0
        Dim total2 As Integer = 0
        Dim total3 As Integer
        Dim i As Integer = 1

        Do
            'on extrait les chiffres de 2 en 2 en partant du deuxième, sans prendre en compte le dernier chiffre
            total1 += Val(EAN.Chars(i))
            i += 2
        Loop While i <= 11
        'extrait les chiffres de 2 en 2 en partant du debut cette fois
        i = 0
        Do
            ' Val of a non-digit character is 0, so letters count as zero instead of raising an
            ' error.
            total2 += Val(EAN.Chars(i))
            i += 2
        Loop While i <= 11
        'additionne les deux totaux obtenus, le premier multiplié par 3
        total3 = total1 * 3 + total2
        ' A total that is already a multiple of 10 gives 0 rather than 10, which keeps the result
        ' a single digit.
        If total3 Mod 10 = 0 Then
            total3 = 0
        Else
            total3 = 10 - total3 Mod 10
        End If

        Return total3
    End Function


    'test de verification du code EAN
    Public Shared Function CheckEAN(ByVal EAN As String) As Boolean
        ' Recomputes the check digit from the first 12 characters and compares it with the
        ' thirteenth; any length other than 13 is rejected.
        If EAN.Length <> 13 Then Return False
        'verif de la checksum
        Return ComputeEANCheck(EAN.Substring(0, 12)) = Val(EAN.Chars(12))
    End Function

    ' helper function for image resize
    Public Shared Function ResizeImage(ByVal image As System.Drawing.Image, ByVal width As Int32, ByVal height As Int32, Optional ByVal preserveAspectRatio As Boolean = True) As System.Drawing.Image
        Dim NewWidth As Int32
        Dim NewHeight As Int32

        If preserveAspectRatio Then

            Dim originalWidth As Int32 = image.Width
            Dim originalHeight As Int32 = image.Height
            ' A scale factor is taken for each axis and the smaller one is used, so the result
            ' fits inside width by height. Example: 400×200 into 100×100 gives factors 0.25 and
            ' 0.5, so 0.25 is used and the result is 100×50. Images smaller than the target are
            ' scaled up the same way.
            Dim percentWidth As Single = CSng(width) / CSng(originalWidth)
            Dim percentHeight As Single = CSng(height) / CSng(originalHeight)
            Dim percent As Single = If(percentHeight < percentWidth, percentHeight, percentWidth)
            NewWidth = CInt(originalWidth * percent)
            NewHeight = CInt(originalHeight * percent)
        Else
            NewWidth = width
            NewHeight = height
        End If

        ' A new Bitmap is always returned and the source image is not modified; the caller owns
        ' the result and disposes it.
        Dim newImage As Image = New Bitmap(NewWidth, NewHeight)

        Using graphicsHandle As Graphics = Graphics.FromImage(newImage)
            graphicsHandle.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            graphicsHandle.DrawImage(image, 0, 0, NewWidth, NewHeight)
        End Using
        Return newImage
    End Function

    'chiffrement et déchiffrage d'une chaine de caractère
    Public Shared Function ScrambleString(ByVal str As String, ByVal nbr As Integer) As String
        ' A new RC4 object is created on each call, as in the other wrappers below, so these
        ' helpers share no object between calls.
        Dim rc4 As New RC4
        Return rc4.Scramble(str, nbr)
    End Function

    Public Shared Function ScrambleString(ByVal str As String) As String
        ' Passes the string's own length as the count argument, so a Nothing string throws here.
        Return ScrambleString(str, str.Length)
    End Function

    Public Shared Function UnScrambleString(ByVal str As String, ByVal nbr As Integer) As String
        Dim rc4 As New RC4
        Return rc4.UnScramble(str, nbr)
    End Function

    Public Shared Function BuildPassword(ByVal str As String) As String
        Dim rc4 As New RC4
        Return rc4.BuildPassword(str)
    End Function

    'routine de chiffrage pour utilisation DEV ONLY (ne pas TOUCHER <=> accès sécurisé DeCrypt)
    Public Shared Sub EncryptFile(ByVal fileName As String)
        Dim rc4 As New RC4
        Dim dt As DateTime
        Dim cryptedString As String

        ' The last-write time is captured before the rewrite and restored after it, so the file's
        ' date does not change.
        dt = File.GetLastWriteTime(fileName)
        cryptedString = rc4.CryptFile(fileName)
        ' Overwrites the whole file using Encoding.Default, which on .NET Framework is the
        ' system's ANSI code page.
        My.Computer.FileSystem.WriteAllText(fileName, cryptedString, False, Encoding.Default)
        File.SetLastWriteTime(fileName, dt)
    End Sub

    'routine de décryptage pour utilisation DEV ONLY (ne pas TOUCHER <=> accès sécurisé DeCrypt)
    Public Shared Sub DecryptFile(ByVal filename As String)
        Dim rc4 As New RC4
        Dim dt As DateTime
        Dim cryptedString As String

        dt = File.GetLastWriteTime(filename)
        ' Same in-place rewrite as EncryptFile, with the same capture and restore of the
        ' last-write time.
        cryptedString = rc4.DecryptFile(filename)
        My.Computer.FileSystem.WriteAllText(filename, cryptedString, False, Encoding.Default)
        File.SetLastWriteTime(filename, dt)

    End Sub

    'chiffrage/déchiffrement de chaines de caractères
    Public Shared Function EncryptString(ByVal Str As String) As String
        Dim rc4 As New RC4
        Return rc4.Crypt(Str)
    End Function

    Public Shared Function DecryptString(ByVal Str As String) As String
        Dim rc4 As New RC4
        Return rc4.Decrypt(Str)
    End Function

    'chiffrage et déchiffrage par vigenère (pour stockage en DB)
    Public Shared Function Unclarify(ByVal clearString As String) As String
        Dim rc4 As New RC4
        Return rc4.Unclarify(clearString)
    End Function

    Public Shared Function Clarify(ByVal clearString As String) As String
        Dim rc4 As New RC4
        Return rc4.Clarify(clearString)
    End Function

    ' Summary:
    '     Compute Hash for str (SHA256-code)
    ' Parameters:
    '     str:
    '      string to hash
    Public Shared Function HashStr(ByVal str As String) As String
        ' Nothing and empty both map to an empty string instead of a hash.
        If String.IsNullOrEmpty(str) Then Return ""
        Using sha256Hash = New SHA256Managed()
            Dim hash As Byte() = sha256Hash.ComputeHash(Encoding.UTF8.GetBytes(str))
            Dim builder As New StringBuilder()
            For i As Integer = 0 To hash.Length - 1
                ' Each byte becomes two lower-case hex digits, so the 32-byte digest gives a
                ' 64-character string.
                builder.Append(hash(i).ToString("x2"))
            Next i

            Return builder.ToString()
        End Using
    End Function
End Class
