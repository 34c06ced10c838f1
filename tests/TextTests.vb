Imports AlbeTo.StringModificationEngine

Public Class TextTests
    ''' <summary>
    ''' xUnit builds a new TextTests instance for each test, so every test gets its own fresh
    ''' engine.
    ''' </summary>
    Private ReadOnly engine As New StringModificationEngine

    <Fact>
    Public Sub ConversionsRoundTrip()
        Const text As String = "Hi, World 42!"
        ' Each pair is checked as a round trip: masking, encryption with the same key 3, and
        ' encoding must each be undone exactly by their counterpart.
        Assert.Equal(text, UnmaskText(UnmaskRawText(text)))
        Assert.Equal(text, DecryptText(EncryptText(text, 3), 3))
        Assert.Equal(text, engine.DecodeText(engine.EncodeText(text)))
        ' Text without the mask prefix unmasks to nothing and decrypts to itself.
        Assert.Equal("", UnmaskText(text))
        Assert.Equal(text, DecryptText(text, 3))
    End Sub

    <Fact>
    Public Sub SplitByDelimiterSplitsAtEachDelimiter()
        ' The array always ends in one spare, empty slot (DecryptText stops short of it).
        Assert.Equal({"a", "bc", "d", Nothing}, engine.SplitByDelimiter("a+bc+d", "+"))
        ' With no delimiter present, the whole input comes back as one piece, still followed by
        ' the spare slot.
        Assert.Equal({"abc", Nothing}, engine.SplitByDelimiter("abc", "+"))
    End Sub

    <Theory>
    <InlineData(1536, FileSizeMeasurement.B, FileSizeMeasurement.kB, True, "1.5 kB")>
    <InlineData(1000, FileSizeMeasurement.B, FileSizeMeasurement.kB, True, "0.97 kB")>
    <InlineData(3, FileSizeMeasurement.GB, FileSizeMeasurement.MB, False, "3072")>
    <InlineData(12345, FileSizeMeasurement.B, FileSizeMeasurement.B, True, "12345 B")>
    Public Sub FormatBytesConvertsAndCutsToFourCharacters(ByVal data As Double, ByVal source As FileSizeMeasurement, ByVal target As FileSizeMeasurement, ByVal unit As Boolean, ByVal expected As String)
        Assert.Equal(expected, engine.FormatBytes(data, source, target, unit))
    End Sub

    <Theory>
    <InlineData(3725, "01:02:05")>
    <InlineData(65, "01:05")>
    <InlineData(5, "05")>
    Public Sub FormatSecondsAsTimeDropsZeroHoursAndMinutes(ByVal seconds As Integer, ByVal expected As String)
        Assert.Equal(expected, engine.FormatSecondsAsTime(seconds, ":"))
    End Sub

    <Theory>
    <InlineData("a-b-c", "-", "+", "a+b-c")>
    <InlineData("Hello World", "WORLD", "There", "Hello There")>
    <InlineData("abc", "c", "X", "abX")>
    <InlineData("abc", "z", "X", "abc")>
    Public Sub ReplaceFirstOccurrenceReplacesOnlyTheFirst(ByVal all As String, ByVal old As String, ByVal [new] As String, ByVal expected As String)
        Assert.Equal(expected, engine.ReplaceFirstOccurrence(all, old, [new]))
    End Sub

    <Fact>
    Public Sub TimeAndDateFormats()
        ' With a space as the second separator, the seconds are left out of the result.
        Assert.Equal("09:05", engine.FormatTimeWithSeparators(#9:05:03 AM#, ":", " "))
        Assert.Equal("14h30m07", engine.FormatTimeWithSeparators(#2:30:07 PM#, "h", "m"))
        ' 7 January 2024 is a Sunday; day and month names come out as abbreviations.
        Assert.Equal("Dom 7 Ene 2024", engine.FormatDateLong(#1/7/2024#))
    End Sub

    <Fact>
    Public Sub TruncateToWidthEndsInDotsWithinTheWidth()
        Using font As New Font(FontFamily.GenericSansSerif, 10)
            Const text As String = "Hello wide world"
            ' This checks that measured width grows with the text before the truncation results
            ' are relied on.
            Assert.True(engine.MeasureTextWidth("WWWW", font) > engine.MeasureTextWidth("W", font))
            Assert.Equal(text, engine.TruncateToWidth(text, font, 1000))
            ' A width that exactly fits "Hello..." keeps the longest prefix that still fits with
            ' the dots.
            Assert.Equal("Hello...", engine.TruncateToWidth(text, font, engine.MeasureTextWidth("Hello...", font)))
            Assert.Equal("...", engine.TruncateToWidth(text, font, 0))
        End Using
    End Sub

    <Fact>
    Public Sub BaseConverterParsesDigitsAndWritesOneSymbolPerDigit()
        ' ParseInBase reads digits itself; ToBaseString writes GetDigit's symbols (ids here),
        ' so only their order is asserted: 5 is 101 in base 2, that is 10 followed by 1.
        Assert.Equal(31.0, BaseConverter.ParseInBase("1F", 16))
        ' ZZ in base 36 is 35 × 36 + 35 = 1295.
        Assert.Equal(1295.0, New BaseConverter(36).ParseNumber("ZZ"))
        Assert.Equal(BaseConverter.ToBaseString(2, 2) & BaseConverter.ToBaseString(1, 2), BaseConverter.ToBaseString(5, 2))
        ' Zero yields an empty string, not a "0" symbol.
        Assert.Equal("", BaseConverter.ToBaseString(0, 16))
        Assert.ThrowsAny(Of Exception)(Function() BaseConverter.ToBaseString(5, 65))
    End Sub

End Class
