Imports ProgressPlusCommon.TORSATRAObjects

''' <summary>
''' The T-SQL literals that every statement of the add-in is built from.
''' </summary>
Public Class DataChecksTests

    <Fact>
    Public Sub StringLiteralsDoubleQuotesAndTurnEmptyIntoNullOnlyWhereAccepted()
        ' Every single quote inside the value is doubled and the result is wrapped in single
        ' quotes, so the text cannot end the literal early. Here the second argument is True and
        ' the third False.
        Assert.Equal("'O''Brien''s'", TORSATRADataChecks.SQLStringInput("O'Brien's", True, False))
        ' With the second argument True, empty text gives the bare keyword NULL, unquoted.
        Assert.Equal("NULL", TORSATRADataChecks.SQLStringInput("", True, False))
        ' Nothing is treated like empty text.
        Assert.Equal("NULL", TORSATRADataChecks.SQLStringInput(Nothing, True, False))
        ' With the second argument False, empty text stays an empty quoted literal instead of
        ' NULL.
        Assert.Equal("''", TORSATRADataChecks.SQLStringInput("", False, False))
        ' The third argument False keeps the surrounding spaces.
        Assert.Equal("' x '", TORSATRADataChecks.SQLStringInput(" x ", False, False))
        ' The third argument True trims the spaces before the value is quoted.
        Assert.Equal("'x'", TORSATRADataChecks.SQLStringInput(" x ", False, True))
    End Sub

    <Fact>
    Public Sub BooleanDateAndNullValues()
        ' Booleans become the bit literals 1 and 0, never the words True or False.
        Assert.Equal("1", TORSATRADataChecks.SQLBooleanInput(True))
        Assert.Equal("0", TORSATRADataChecks.SQLBooleanInput(False))
        ' A missing date gives unquoted NULL.
        Assert.Equal("NULL", TORSATRADataChecks.SQLNullableDateInput(Nothing))
        ' A date is written quoted in year-month-day, 'T', hour-minute-second form, to whole
        ' seconds with no fraction.
        Assert.Equal("'2026-12-03T14:05:09'", TORSATRADataChecks.SQLNullableDateInput(New DateTime(2026, 12, 3, 14, 5, 9)))
        ' NullToValue gives the fallback for DBNull and for Nothing, and passes any other value
        ' through unchanged.
        Assert.Equal(False, TORSATRADataChecks.NullToValue(DBNull.Value, False))
        Assert.Equal(False, TORSATRADataChecks.NullToValue(Nothing, False))
        Assert.Equal(True, TORSATRADataChecks.NullToValue(True, False))
    End Sub

    <Fact>
    Public Sub USDatesGiveNullTodayOrTheTextAsStyle101()
        ' Empty text with the default second argument gives NULL.
        Assert.Equal("NULL", SQLDateInputUS(""))
        ' With False as the second argument, empty text is replaced by today's date in MM/dd/yyyy
        ' form in the invariant culture. The expected text is built from the same clock.
        Assert.Equal("convert(datetime, '" & Date.Now.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "', 101)", SQLDateInputUS("", False))
        ' Non-empty text is not checked or reformatted. It goes as it is into a convert call with
        ' SQL Server's style 101, month/day/year.
        Assert.Equal("convert(datetime, '12/03/2026', 101)", SQLDateInputUS("12/03/2026"))
        ' Nothing is not treated as empty text: it throws, so a caller must pass a string.
        Assert.Throws(Of NullReferenceException)(Function() SQLDateInputUS(Nothing))
    End Sub

End Class
