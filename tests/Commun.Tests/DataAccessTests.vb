Imports Syvoza.slCommun
Imports Syvoza.slConnect

''' <summary>The program's own data classes over the database: LINQ to SQL and the shared transaction.</summary>
Public Class DataAccessTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so the connection is checked before
    ''' every test.
    ''' </summary>
    Public Sub New()
        TestDb.EnsureConnected()
    End Sub

    <Fact>
    Public Sub LinqChangeIsSubmittedAndReadBackByANewContext()
        Dim saved As String
        ' The first context changes option 1 and submits; its value is kept in saved so the
        ' Finally block can put it back.
        Using dc As New dcCommunDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            Dim opt = dc.Options.Single(Function(o) o.id = 1)
            saved = opt.optionStr
            opt.optionStr = "linq" & saved
            dc.SubmitChanges()
        End Using
        Try
            ' A second context reads the row again, so the value comes from the database and not
            ' from the first context's cached entity.
            Using dc As New dcCommunDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
                Assert.Equal("linq" & saved, dc.Options.Where(Function(o) o.id = 1).Select(Function(o) o.optionStr).Single())
            End Using
        Finally
            ' Quotes in the saved text are doubled so they stay inside the SQL literal.
            SqlUtils.ExecuteCommand("UPDATE Options SET optionStr = '" & saved.Replace("'", "''") & "' WHERE id = 1")
        End Try
    End Sub

    <Fact>
    Public Sub ChangeMadeInARolledBackTransactionIsGone()
        Dim saved As String = SqlUtils.GetStringFromBase("SELECT optionStr FROM Options WHERE id = 1")
        Syvoza.slConnect.defs.gTxMgr.StartTransaction()
        ' Nothing back means the update ran without error inside the shared transaction; the
        ' rollback must then bring back the value read first.
        Assert.Null(SqlUtils.ExecuteCommandInTransaction("UPDATE Options SET optionStr = 'annulé' WHERE id = 1"))
        Syvoza.slConnect.defs.gTxMgr.RollbackTransaction()
        Assert.Equal(saved, SqlUtils.GetStringFromBase("SELECT optionStr FROM Options WHERE id = 1"))
    End Sub

End Class
