Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slBaseGrid

''' <summary>
''' A search screen as the programs derive them from frmBaseRech: the fill runs on a worker thread
''' and an empty result shows the "no result" label.
''' </summary>
Public Class SearchFormTests

    Private Class frmTestRech
        Inherits frmBaseRech
        Public FillThread As Integer
        Public Rows As Integer
        Public NoResultShown As Boolean
        Public NoResultText As String

        Protected Overrides Sub InitializeDialog()
            MyBase.InitializeDialog()
            ColList = New List(Of cGridColDesc) From {New cGridColDesc("Modèle", cGridColDesc.gridColType.tString)}
        End Sub

        Protected Overrides Function FillGrid() As Integer
            FillThread = Threading.Thread.CurrentThread.ManagedThreadId
            For i As Integer = 1 To Rows
                fgResult.Rows.Add()(0) = "ligne " & i
            Next
            Return Rows
        End Function

        Protected Overrides Function PostProcessSearch() As Boolean
            NoResultShown = lblNoResult.Visible
            NoResultText = lblNoResult.Text
            Return MyBase.PostProcessSearch()
        End Function

        Public Sub Search()
            btSearch.PerformClick()
        End Sub
    End Class

    Public Sub New()
        TestDb.EnsureConnected()
        ' A search screen reads the workstation's options, so the program has one loaded.
        Syvoza.slBase.defs.MyPoste = New cPoste(CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail'); SELECT CAST(SCOPE_IDENTITY() AS int)")))
        Syvoza.slCommun.defs.gMagSelector = New cMagSel
    End Sub

    Private Shared Function RunSearch(rows As Integer) As frmTestRech
        Dim frm As New frmTestRech With {.Rows = rows}
        AddHandler frm.Shown, Sub()
                                  frm.Search()
                                  frm.Close()
                              End Sub
        frm.ShowDialog()
        Return frm
    End Function

    ''' <summary>
    ''' The options a screen keeps (a check box, a text) are saved, then read back as at the next
    ''' start, with an underscore in a name and in a value.
    ''' </summary>
    <Fact>
    Public Sub DialogOptionsWithAnUnderscoreAreReadBackAsSaved()
        Using dlg As New Form With {.Name = "frmOptionsTest"}, chk As New CheckBox With {.Name = "chk_Stock", .Checked = True}
            Dim saved As New cDialogOptMgr
            saved.SetOption(dlg, chk)
            saved.SetOption(dlg, "MailTitle", "Relance_client")
            saved.SaveOptions()

            Dim loaded As New cDialogOptMgr
            loaded.LoadOptions()
            chk.Checked = False
            loaded.GetOption(dlg, chk, False)
            Assert.True(chk.Checked)
            Assert.Equal("Relance_client", loaded.GetOption(dlg, "MailTitle", ""))
        End Using
    End Sub

    <Fact>
    Public Sub EmptySearchRunsOnAWorkerThreadAndShowsNoResult()
        Using frm As frmTestRech = RunSearch(0)
            Assert.NotEqual(0, frm.FillThread)
            Assert.NotEqual(Threading.Thread.CurrentThread.ManagedThreadId, frm.FillThread)
            Assert.True(frm.NoResultShown)
            Assert.Equal("Aucun résultat", frm.NoResultText)
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithRowsHidesTheNoResultLabel()
        Using frm As frmTestRech = RunSearch(2)
            Assert.False(frm.NoResultShown)
        End Using
    End Sub

End Class
