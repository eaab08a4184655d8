<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Checks the helpers that turn form and database values into date text, numbers and quoted paths.
''' </summary>
Public Class ValidationTests

    <Fact>
    Public Sub DateTimeFromAnything_FormatsDatesAndGivesNullForReservedOrEmpty()
        ' With the first flag True the time is kept, and with it False only the date is.
        ' bPreAndPostHash wraps the result in #, and blank text, DBNull and Nothing all give
        ' "NULL".
        Assert.Equal("2026-12-13 14:05:09", DateTimeFromAnything(New Date(2026, 12, 13, 14, 5, 9), True, True))
        Assert.Equal("2026-12-13", DateTimeFromAnything("2026-12-13 14:05:09", False, True))
        Assert.Equal("#2026-12-13#", DateTimeFromAnything("2026-12-13", False, True, bPreAndPostHash:=True))
        ' The date 2001-01-01 01:01:01 with the second flag False gives "NULL" instead of a date.
        Assert.Equal("NULL", DateTimeFromAnything(New Date(2001, 1, 1, 1, 1, 1), True, False))
        Assert.Equal("NULL", DateTimeFromAnything("  ", True, True, bPreAndPostHash:=True))
        Assert.Equal("NULL", DateTimeFromAnything(DBNull.Value, True, False))
        Assert.Equal("NULL", DateTimeFromAnything(Nothing, False, True))
    End Sub

    <Fact>
    Public Sub MakeZeroIfNull_TakesNumbersAndNumericTextElseTheFallbackOrZero()
        ' The second argument is used only when the value is null, and a non-numeric second
        ' argument still gives 0.
        Assert.Equal(12.5, MakeZeroIfNull(12.5))
        Assert.Equal(-3.0, MakeZeroIfNull("-3"))
        Assert.Equal(0.0, MakeZeroIfNull("abc"))
        Assert.Equal(7.0, MakeZeroIfNull(DBNull.Value, 7))
        Assert.Equal(0.0, MakeZeroIfNull(Nothing, "not a number"))
    End Sub

    <Fact>
    Public Sub DoubleQuoteMyPath_QuotesOnlyPathsWithSpaces()
        Assert.Equal("""/opt/Daily Sales/x.exe""", DoubleQuoteMyPath("/opt/Daily Sales/x.exe"))
        Assert.Equal("/opt/x.exe", DoubleQuoteMyPath("/opt/x.exe"))
    End Sub

End Class
