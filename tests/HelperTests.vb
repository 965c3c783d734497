Imports System.Globalization
Imports Xunit

''' <summary>
''' Tests the VBScript-style helpers that translated scripts call. The helpers format and
''' parse with the current culture, so each test pins the invariant culture. Most return a loose
''' Object, so those results are compared as Object.
''' </summary>
Public Class HelperTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own
    ''' translator.
    ''' </summary>
    Private ReadOnly objTranslator As New rdVbScriptTranslator.rdVbScriptTranslator

    <Fact>
    Public Sub ShowFunctionsFormatADateStringOrReportAnError()
        ' The culture is set before any parsing, so "03/05/2024" reads month first (March 5), and
        ' dates print in the invariant patterns.
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
        Const strDate As String = "03/05/2024 14:07:09"
        Assert.Equal("03/05/2024", objTranslator.ShowDate(strDate))
        Assert.Equal("03/05/2024", objTranslator.ShowShortDate(strDate))
        Assert.Equal("03/05/2024 14:07:09", objTranslator.ShowDateTime(strDate))
        Assert.Equal("03/05/2024 14:07:09", objTranslator.ShowShortDateLongTime(strDate))
        Assert.Equal("14:07:09", objTranslator.ShowTime(strDate))
        ' Unparseable input comes back as an "Error: invalid ... string" message ending in the
        ' input, not as an exception.
        Assert.Equal("Error: invalid date string soon", objTranslator.ShowDate("soon"))
        Assert.Equal("Error: invalid time string soon", objTranslator.ShowTime("soon"))
    End Sub

    <Fact>
    Public Sub DateAndTimeFunctions()
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
        Const strDate As String = "03/05/2024 14:07:09"
        Assert.Equal(Today.ToShortDateString, objTranslator.vbDate())
        ' vbNow and vbTime read the clock separately from the test, so they are checked within a
        ' two-second window rather than for equality.
        Assert.InRange(DateDiff(DateInterval.Second, CDate(objTranslator.vbNow()), Now), 0, 2)
        Assert.InRange(DateDiff(DateInterval.Second, CDate(objTranslator.vbTime()), CDate(Now.ToLongTimeString)), 0, 2)
        Assert.Equal("5", objTranslator.vbDay(strDate))
        Assert.Equal(Of Object)(3, objTranslator.vbMonth(strDate))
        Assert.Equal(Of Object)(2024, objTranslator.vbYear(strDate))
        Assert.Equal(Of Object)(14, objTranslator.vbHour(strDate))
        Assert.Equal(Of Object)(7, objTranslator.vbMinute(strDate))
        Assert.Equal(Of Object)(9, objTranslator.vbSecond(strDate))
        ' March 5, 2024 is a Tuesday: 3 with Sunday as day 1 by default, 2 when Monday is day 1;
        ' likewise day 3 names Wednesday with Monday first.
        Assert.Equal(Of Object)(3, objTranslator.vbWeekday(strDate))
        Assert.Equal(Of Object)(2, objTranslator.vbWeekday(strDate, 2))
        Assert.Equal(Of Object)("Tuesday", objTranslator.vbWeekdayName(3))
        Assert.Equal(Of Object)("Tue", objTranslator.vbWeekdayName("3", True))
        Assert.Equal(Of Object)("Wed", objTranslator.vbWeekdayName(3, True, 2))
        Assert.Equal(Of Object)("March", objTranslator.vbMonthName("3"))
        Assert.Equal(Of Object)("Mar", objTranslator.vbMonthName(3, True))
        Assert.Equal(Of Object)(strDate, objTranslator.vbFormatDateTime(strDate))
        Assert.Equal(Of Object)("14:07", objTranslator.vbFormatDateTime(strDate, "4"))
        Assert.Equal("14:07:09", objTranslator.vbTimeValue(strDate))
        Assert.Equal(Of Object)(#3/5/2024#, objTranslator.vbDateValue(strDate))
        ' Arguments may mix numbers and numeric strings, and the result is a formatted time
        ' string.
        Assert.Equal(Of Object)("13:05:00", objTranslator.vbTimeSerial(13, "5", 0))
        Assert.Equal(Of Object)("03/06/2024", objTranslator.vbDateAdd("d", 1, "03/05/2024"))
        ' The day count from March 1 to April 1, 2024 is 31, returned as a Long.
        Assert.Equal(Of Object)(31L, objTranslator.vbDateDiff("d", "03/01/2024", "04/01/2024"))
        ' Week difference counts start-of-week days crossed: Saturday March 2 to Monday March 4
        ' crosses one Monday (first day 2) but no Tuesday (first day 3).
        Assert.Equal(Of Object)(1L, objTranslator.vbDateDiff("ww", "03/02/2024", "03/04/2024", 2))
        Assert.Equal(Of Object)(0L, objTranslator.vbDateDiff("ww", "03/02/2024", "03/04/2024", 3, 1))
        ' Counting from January 1 with Sunday starts puts March 5 in week 10 (Mar 3–9); with 3,
        ' week 1 is the first full week, starting January 7, giving 9.
        Assert.Equal(Of Object)(10, objTranslator.vbDatePart("ww", strDate))
        Assert.Equal(Of Object)(2, objTranslator.vbDatePart("w", strDate, 2))
        Assert.Equal(Of Object)(9, objTranslator.vbDatePart("ww", strDate, 1, 3))
        ' Here an unparseable date surfaces as InvalidCastException, not as an error string.
        Assert.Throws(Of InvalidCastException)(Function() objTranslator.vbDateDiff("d", "soon", "03/01/2024"))
    End Sub

    <Fact>
    Public Sub ConversionFunctions()
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
        Assert.Equal(Of Object)(65, objTranslator.vbAsc("Ab"))
        Assert.Equal(Of Object)(True, objTranslator.vbCBool("1"))
        ' 3.5 converts to 4; 256 is outside the Byte range 0–255, so it throws.
        Assert.Equal(Of Object)(CByte(4), objTranslator.vbCByte("3.5"))
        Assert.Throws(Of OverflowException)(Function() objTranslator.vbCByte(256))
        Assert.Equal(Of Object)("A"c, objTranslator.vbChr("65"))
        Assert.Equal(Of Object)(1234.57D, objTranslator.vbCCur("1234.57"))
        Assert.Equal(Of Object)(#3/5/2024#, objTranslator.vbCDate("03/05/2024"))
        Assert.Equal(Of Object)(2.5, objTranslator.vbCDbl("2.5"))
        Assert.Equal(Of Object)(2.5F, objTranslator.vbCSng("2.5"))
    End Sub

    <Fact>
    Public Sub NumberFormattingAndRounding()
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
        ' The invariant currency symbol is ¤, with two decimals and grouping by default, so
        ' 1234.567 shows as ¤1,234.57.
        Assert.Equal(Of Object)("¤1,234.57", objTranslator.vbFormatCurrency("1234.567"))
        Assert.Equal(Of Object)("¤1,234.6", objTranslator.vbFormatCurrency(1234.567, 1))
        ' Third argument 0 drops the leading zero, fourth -1 puts negatives in parentheses, fifth
        ' 0 turns grouping off.
        Assert.Equal(Of Object)("¤.50", objTranslator.vbFormatCurrency(0.5, 2, 0))
        Assert.Equal(Of Object)("(¤0.50)", objTranslator.vbFormatCurrency(-0.5, 2, -1, -1))
        Assert.Equal(Of Object)("¤1234.00", objTranslator.vbFormatCurrency(1234, 2, -1, 0, 0))
        ' The value is multiplied by 100: 0.25 gives 25.00%, and "0.255" with one decimal gives
        ' 25.5%.
        Assert.Equal(Of Object)("25.00%", objTranslator.vbFormatPercent(0.25))
        Assert.Equal(Of Object)("25.5%", objTranslator.vbFormatPercent("0.255", 1))
        Assert.Equal(Of Object)("1,234.57", objTranslator.vbFormatNumber(1234.567))
        Assert.Equal(Of Object)("1,235", objTranslator.vbFormatNumber(1234.567, 0))
        Assert.Equal(Of Object)(".50", objTranslator.vbFormatNumber(0.5, 2, 0))
        Assert.Equal(Of Object)("(0.50)", objTranslator.vbFormatNumber(-0.5, 2, -1, -1))
        Assert.Equal(Of Object)("1234.00", objTranslator.vbFormatNumber(1234, 2, -1, 0, 0))
        ' The tie 2.5 comes out 2, not 3; non-numeric text gives 0; a negative digit count rounds
        ' left of the point, so 1234 becomes 1200.
        Assert.Equal(Of Object)(2.0, objTranslator.vbRound("2.5"))
        Assert.Equal(Of Object)(0.0, objTranslator.vbRound("none"))
        Assert.Equal(Of Object)(2.57, objTranslator.vbRound("2.567", 2))
        Assert.Equal(Of Object)(1200.0, objTranslator.vbRound(1234, -2))
    End Sub

    <Fact>
    Public Sub StringFunctions()
        ' Start 3 drops "ab" from the result, count -1 replaces every match, and compare 1 lets
        ' lowercase x match "X".
        Assert.Equal(Of Object)("XcXdX", objTranslator.vbReplace("abxcxdx", "X", "X", 3, -1, 1))
        Assert.Equal({"a", "b", "c"}, CType(objTranslator.vbSplit("a b c"), String()))
        ' With no compare argument "x" still matches "X"; limit 2 leaves "b c" unsplit.
        Assert.Equal({"a", "b c"}, CType(objTranslator.vbSplit("aXb c", "x", 2), String()))
        Assert.Equal({"aXb", "c"}, CType(objTranslator.vbSplit("aXb c", " ", -1, 0), String()))
        ' Only the first character of "ab" is repeated, and the count may be a numeric string.
        Assert.Equal(Of Object)("aa", objTranslator.vbString("2", "ab"))
    End Sub

End Class
