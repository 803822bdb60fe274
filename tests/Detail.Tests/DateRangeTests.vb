Imports Syvoza.slCommun

''' <summary>
''' The period shortcuts every date range of the back office takes (typed in a date, or set by a
''' screen such as the purchase-voucher search, which starts on the year: "a").
''' </summary>
Public Class DateRangeTests

    <Fact>
    Public Sub DefaultShortcuts_SetTheCurrentPeriodUpToToday_OtherKeysAreRefused()
        gDateShortcutMgr.Initialize()
        Dim today As Date = Date.Today
        Dim monday As Date = today.AddDays(-((CInt(today.DayOfWeek) + 6) Mod 7))
        Using range As New ucDateRange
            For Each shortcut In {Tuple.Create("a"c, New Date(today.Year, 1, 1)), Tuple.Create("M"c, New Date(today.Year, today.Month, 1)), Tuple.Create("s"c, monday), Tuple.Create("j"c, today)}
                Assert.True(range.ProcessKey(shortcut.Item1))
                Assert.Equal(shortcut.Item2, range.StartDate())
                Assert.Equal(today, range.EndDate())
            Next
            Assert.Equal(DayOfWeek.Monday, monday.DayOfWeek)
            range.StartDate(#1/1/2020#)
            Assert.False(range.ProcessKey("z"c))
            Assert.Equal(#1/1/2020#, range.StartDate())
        End Using
    End Sub
End Class
