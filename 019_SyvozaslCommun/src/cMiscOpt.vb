Public Class cMiscOpt

#Region "Structure"
    ''' <summary>
    ''' Member names are stored as the nom key, so renaming one loses its stored value.
    ''' </summary>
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
    End Enum
#End Region

#Region "Public Get/Set"
    Public Shared Function GetOption(optionName As MiscOpt) As String
        Return GetOption(optionName.ToString)
    End Function

    Public Shared Function GetDateOption(optionName As MiscOpt) As Date
        Dim res = GetOption(optionName.ToString)
        ' A missing option comes back as Date's default value.
        If res Is Nothing Then Return Nothing
        ' Parsing uses the current culture, as does the ToString in SetDateOption. Reading and
        ' writing must therefore run under the same culture.
        Return CType(res, Date)
    End Function

    ''' <summary>
    ''' Options live in Versions, with nom as the key and version as the value. The first matching
    ''' row wins.
    ''' </summary>
    Public Shared Function GetOption(optionName As String) As String
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim f = Db.Versions.FirstOrDefault(Function(x) x.nom = optionName)
            If f IsNot Nothing Then Return f.version
        End Using
        Return Nothing
    End Function

    Public Shared Sub SetOption(optionName As MiscOpt, optionValue As String)
        SetOption(optionName.ToString, optionValue)
    End Sub

    Public Shared Sub SetDateOption(optionName As MiscOpt, optionValue As Date)
        SetOption(optionName.ToString, optionValue.ToString)
    End Sub

    Public Shared Sub SetOption(optionName As String, optionValue As String)
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim f = Db.Versions.FirstOrDefault(Function(x) x.nom = optionName)
            ' Inserts the row when the name is absent and updates it otherwise.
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
