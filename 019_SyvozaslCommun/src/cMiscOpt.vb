''' <summary>
''' Reads and writes named string options kept as nom/version rows of the Versions table, opening a
''' new data context for each call. Enum members are turned into row names by Key, so several
''' members resolve to one row: CompanyName reads Company, and both CloseDate and miscDate1 read
''' DateCloture. SetOption updates the first matching row or inserts a new one, then submits at
''' once. Dates are written with Date.ToString and read back with CType, so both use the current
''' culture's format. GetDateOption returns Date's default value when no row exists, and GetOption
''' returns Nothing for a missing name.
''' </summary>
Public Class cMiscOpt

#Region "Structure"
    Public Enum MiscOpt
        Company
        Email
        CompanyCode
        DateCloture
        LastArchiveDate
        LastClotureDate
        Database
        di4
        allowUpdate5
        UpdateNotifier
        DateToCompare
        miscStr1
        miscStr2
        ' Other names of the options above: Key gives the name they are stored under.
        CompanyName
        PMSender
        DBVersion
        CloseDate
        miscDate1
        MOP_MaxArchiveDate
    End Enum

    ''' <summary>
    ''' The nom under which an option is stored: the member's name, or for a member that is another
    ''' name of an option, the name of that option.
    ''' </summary>
    Private Shared Function Key(optionName As MiscOpt) As String
        Select Case optionName
            Case MiscOpt.CompanyName : Return MiscOpt.Company.ToString
            Case MiscOpt.PMSender : Return MiscOpt.Email.ToString
            Case MiscOpt.DBVersion : Return MiscOpt.Database.ToString
            Case MiscOpt.CloseDate, MiscOpt.miscDate1 : Return MiscOpt.DateCloture.ToString
            Case MiscOpt.MOP_MaxArchiveDate : Return MiscOpt.LastArchiveDate.ToString
            Case Else : Return optionName.ToString
        End Select
    End Function
#End Region

#Region "Public Get/Set"
    Public Shared Function GetOption(optionName As MiscOpt) As String
        Return GetOption(Key(optionName))
    End Function

    Public Shared Function GetDateOption(optionName As MiscOpt) As Date
        Dim res = GetOption(Key(optionName))
        If res Is Nothing Then Return Nothing
        Return CType(res, Date)
    End Function

    Public Shared Function GetOption(optionName As String) As String
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim f = Db.Versions.FirstOrDefault(Function(x) x.nom = optionName)
            If f IsNot Nothing Then Return f.version
        End Using
        Return Nothing
    End Function

    Public Shared Sub SetOption(optionName As MiscOpt, optionValue As String)
        SetOption(Key(optionName), optionValue)
    End Sub

    Public Shared Sub SetDateOption(optionName As MiscOpt, optionValue As Date)
        SetOption(Key(optionName), optionValue.ToString)
    End Sub

    Public Shared Sub SetOption(optionName As String, optionValue As String)
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim f = Db.Versions.FirstOrDefault(Function(x) x.nom = optionName)
            If f Is Nothing Then
                Db.Versions.InsertOnSubmit(New Version With {
                                           .nom = optionName,
                                           .version = optionValue})
            Else
                f.version = optionValue
            End If

            Db.SubmitChanges()
        End Using
    End Sub

#End Region

End Class
