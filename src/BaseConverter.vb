''' <summary>
''' Converts non-negative whole numbers to and from digit strings in any base from 2 to 64. An
''' instance keeps a base in pBase and passes it to the shared ToBaseString and ParseInBase, which
''' can also be called directly with an explicit base. Formatting takes remainders by the base, maps
''' each through GetDigit and prepends it. Parsing walks the reversed string, turns each character
''' into a value with DigitValue, and sums each value times the base raised to its position. A base
''' outside 2 to 64 raises error 600 with messages taken from ResourceStrings.
''' </summary>
Public NotInheritable Class BaseConverter

    ''' <summary>
    ''' Base used by FormatNumber and ParseNumber; both this initializer and the parameterless
    ''' constructor give 10.
    ''' </summary>
    Private pBase As Integer = 10

    ''' <summary>
    ''' The base is stored without a check, so a value outside 2 to 64 only fails later, when
    ''' FormatNumber or ParseNumber raises error 600.
    ''' </summary>
    Public Sub New(ByVal numberBase As Integer)
        pBase = numberBase
    End Sub

    Public Sub New()
        pBase = 10
    End Sub

    ''' <summary>
    ''' Maps a digit value to its symbol, taken from ResourceStrings. Each branch also requires the
    ''' base to exceed the value, so a value at or above the base, or a negative one, matches no
    ''' branch and the function returns Nothing, the default for String. Example: 10 with base 16
    ''' passes the base &gt;= 11 test; 10 with base 10 falls through.
    ''' </summary>
    Private Shared Function GetDigit(ByVal number As Integer, ByVal numberBase As Integer) As String
        ' Or evaluates both comparisons, and either being true raises error 600 with the same
        ' strings ToBaseString and ParseInBase use.
        If numberBase < 2 Or numberBase > 64 Then
            Err.Raise(600, ResourceStrings.GetString(-1015029056), ResourceStrings.GetString(-1015029046))
            Return String.Empty
        ElseIf numberBase >= 2 AndAlso number = 0 Then
            ' The ladder runs up to value 63, which only base 64 accepts; the lower bound of each
            ' base test is one more than the value.
            Return ResourceStrings.GetString(-1015029202)
        ElseIf numberBase >= 2 AndAlso number = 1 Then
            Return ResourceStrings.GetString(-1015029226)
        ElseIf numberBase >= 3 AndAlso number = 2 Then
            Return ResourceStrings.GetString(-1015029218)
        ElseIf numberBase >= 4 AndAlso number = 3 Then
            Return ResourceStrings.GetString(-1015029242)
        ElseIf numberBase >= 5 AndAlso number = 4 Then
            Return ResourceStrings.GetString(-1015029234)
        ElseIf numberBase >= 6 AndAlso number = 5 Then
            Return ResourceStrings.GetString(-1015029130)
        ElseIf numberBase >= 7 AndAlso number = 6 Then
            Return ResourceStrings.GetString(-1015029122)
        ElseIf numberBase >= 8 AndAlso number = 7 Then
            Return ResourceStrings.GetString(-1015029146)
        ElseIf numberBase >= 9 AndAlso number = 8 Then
            Return ResourceStrings.GetString(-1015029138)
        ElseIf numberBase >= 10 AndAlso number = 9 Then
            Return ResourceStrings.GetString(-1015029162)
        ElseIf numberBase >= 11 AndAlso number = 10 Then
            Return ResourceStrings.GetString(-1015029154)
        ElseIf numberBase >= 12 AndAlso number = 11 Then
            Return ResourceStrings.GetString(-1015029178)
        ElseIf numberBase >= 13 AndAlso number = 12 Then
            Return ResourceStrings.GetString(-1015029170)
        ElseIf numberBase >= 14 AndAlso number = 13 Then
            Return ResourceStrings.GetString(-1015028810)
        ElseIf numberBase >= 15 AndAlso number = 14 Then
            Return ResourceStrings.GetString(-1015028802)
        ElseIf numberBase >= 16 AndAlso number = 15 Then
            Return ResourceStrings.GetString(-1015028826)
        ElseIf numberBase >= 17 AndAlso number = 16 Then
            Return ResourceStrings.GetString(-1015028818)
        ElseIf numberBase >= 18 AndAlso number = 17 Then
            Return ResourceStrings.GetString(-1015028842)
        ElseIf numberBase >= 19 AndAlso number = 18 Then
            Return ResourceStrings.GetString(-1015028834)
        ElseIf numberBase >= 20 AndAlso number = 19 Then
            Return ResourceStrings.GetString(-1015028858)
        ElseIf numberBase >= 21 AndAlso number = 20 Then
            Return ResourceStrings.GetString(-1015028850)
        ElseIf numberBase >= 22 AndAlso number = 21 Then
            Return ResourceStrings.GetString(-1015028746)
        ElseIf numberBase >= 23 AndAlso number = 22 Then
            Return ResourceStrings.GetString(-1015028738)
        ElseIf numberBase >= 24 AndAlso number = 23 Then
            Return ResourceStrings.GetString(-1015028762)
        ElseIf numberBase >= 25 AndAlso number = 24 Then
            Return ResourceStrings.GetString(-1015028754)
        ElseIf numberBase >= 26 AndAlso number = 25 Then
            Return ResourceStrings.GetString(-1015028778)
        ElseIf numberBase >= 27 AndAlso number = 26 Then
            Return ResourceStrings.GetString(-1015028770)
        ElseIf numberBase >= 28 AndAlso number = 27 Then
            Return ResourceStrings.GetString(-1015028794)
        ElseIf numberBase >= 29 AndAlso number = 28 Then
            Return ResourceStrings.GetString(-1015028786)
        ElseIf numberBase >= 30 AndAlso number = 29 Then
            Return ResourceStrings.GetString(-1015028938)
        ElseIf numberBase >= 31 AndAlso number = 30 Then
            Return ResourceStrings.GetString(-1015028930)
        ElseIf numberBase >= 32 AndAlso number = 31 Then
            Return ResourceStrings.GetString(-1015028954)
        ElseIf numberBase >= 33 AndAlso number = 32 Then
            Return ResourceStrings.GetString(-1015028946)
        ElseIf numberBase >= 34 AndAlso number = 33 Then
            Return ResourceStrings.GetString(-1015028970)
        ElseIf numberBase >= 35 AndAlso number = 34 Then
            Return ResourceStrings.GetString(-1015028962)
        ElseIf numberBase >= 36 AndAlso number = 35 Then
            Return ResourceStrings.GetString(-1015028986)
        ElseIf numberBase >= 37 AndAlso number = 36 Then
            Return ResourceStrings.GetString(-1015028978)
        ElseIf numberBase >= 38 AndAlso number = 37 Then
            Return ResourceStrings.GetString(-1015029565)
        ElseIf numberBase >= 39 AndAlso number = 38 Then
            Return ResourceStrings.GetString(-1015028874)
        ElseIf numberBase >= 40 AndAlso number = 39 Then
            Return ResourceStrings.GetString(-1015028866)
        ElseIf numberBase >= 41 AndAlso number = 40 Then
            Return ResourceStrings.GetString(-1015028890)
        ElseIf numberBase >= 42 AndAlso number = 41 Then
            Return ResourceStrings.GetString(-1015028882)
        ElseIf numberBase >= 43 AndAlso number = 42 Then
            Return ResourceStrings.GetString(-1015028906)
        ElseIf numberBase >= 44 AndAlso number = 43 Then
            Return ResourceStrings.GetString(-1015028898)
        ElseIf numberBase >= 45 AndAlso number = 44 Then
            Return ResourceStrings.GetString(-1015028922)
        ElseIf numberBase >= 46 AndAlso number = 45 Then
            Return ResourceStrings.GetString(-1015028914)
        ElseIf numberBase >= 47 AndAlso number = 46 Then
            Return ResourceStrings.GetString(-1015028554)
        ElseIf numberBase >= 48 AndAlso number = 47 Then
            Return ResourceStrings.GetString(-1015028546)
        ElseIf numberBase >= 49 AndAlso number = 48 Then
            Return ResourceStrings.GetString(-1015028570)
        ElseIf numberBase >= 50 AndAlso number = 49 Then
            Return ResourceStrings.GetString(-1015028562)
        ElseIf numberBase >= 51 AndAlso number = 50 Then
            Return ResourceStrings.GetString(-1015028586)
        ElseIf numberBase >= 52 AndAlso number = 51 Then
            Return ResourceStrings.GetString(-1015028578)
        ElseIf numberBase >= 53 AndAlso number = 52 Then
            Return ResourceStrings.GetString(-1015028602)
        ElseIf numberBase >= 54 AndAlso number = 53 Then
            Return ResourceStrings.GetString(-1015028594)
        ElseIf numberBase >= 55 AndAlso number = 54 Then
            Return ResourceStrings.GetString(-1015028490)
        ElseIf numberBase >= 56 AndAlso number = 55 Then
            Return ResourceStrings.GetString(-1015028482)
        ElseIf numberBase >= 57 AndAlso number = 56 Then
            Return ResourceStrings.GetString(-1015028506)
        ElseIf numberBase >= 58 AndAlso number = 57 Then
            Return ResourceStrings.GetString(-1015028498)
        ElseIf numberBase >= 59 AndAlso number = 58 Then
            Return ResourceStrings.GetString(-1015028522)
        ElseIf numberBase >= 60 AndAlso number = 59 Then
            Return ResourceStrings.GetString(-1015028514)
        ElseIf numberBase >= 61 AndAlso number = 60 Then
            Return ResourceStrings.GetString(-1015028538)
        ElseIf numberBase >= 62 AndAlso number = 61 Then
            Return ResourceStrings.GetString(-1015028530)
        ElseIf numberBase >= 63 AndAlso number = 62 Then
            Return ResourceStrings.GetString(-1015028682)
        ElseIf numberBase >= 64 AndAlso number = 63 Then
            Return ResourceStrings.GetString(-1015028674)
        End If
    End Function

    ''' <summary>
    ''' Turns one character into its digit value. Characters CInt accepts, such as "7", give their
    ''' number; any other makes CInt throw, and the fallback subtracts 55 from the character code,
    ''' so "A" (code 65) gives 10 and "F" gives 15.
    ''' </summary>
    Private Shared Function DigitValue(ByVal ch As String) As Integer
        Try
            DigitValue = CInt(ch)
        Catch ex As Exception
            ' Lowercase letters land higher: "a" (code 97) gives 42.
            DigitValue = Asc(ch) - 55
        End Try
    End Function

    ''' <summary>
    ''' Formats with the instance base; the String result is returned typed as Object.
    ''' </summary>
    Public Function FormatNumber(ByVal number As Double) As Object
        Return ToBaseString(number, pBase)
    End Function

    ''' <summary>
    ''' Example with base 16 and 255: 255 Mod 16 = 15 gives the last digit, 255 \ 16 leaves 15, 15
    ''' Mod 16 = 15 gives the digit in front, and 15 \ 16 = 0 ends the loop, so the result is two
    ''' symbols for 15.
    ''' </summary>
    Public Shared Function ToBaseString(ByVal number As Double, ByVal numberBase As Integer) As String
        Dim num As Double = number
        Dim strResult As String = String.Empty

        If numberBase < 2 Or numberBase > 64 Then
            Err.Raise(600, ResourceStrings.GetString(-1015029056), ResourceStrings.GetString(-1015029046))
            Return String.Empty
        End If

        ' A number of zero or below skips the loop, so zero and negative numbers return an empty
        ' string.
        Do While num > 0
            ' The remainder is always the lowest remaining digit, so prepending leaves the most
            ' significant digit first.
            strResult = GetDigit(CInt(num Mod numberBase), numberBase) & strResult
            ' Integer division converts both operands to Long, dropping the lowest digit; the
            ' quotient is stored back into the Double.
            num = num \ numberBase
        Loop
        Return strResult
    End Function


    ''' <summary>
    ''' Parses with the base stored by the constructor.
    ''' </summary>
    Public Function ParseNumber(ByVal numberString As String) As Double
        Return ParseInBase(numberString, pBase)
    End Function

    ''' <summary>
    ''' Digit values are not compared with the base, and an empty string returns 0 because the loop
    ''' never runs.
    ''' </summary>
    Public Shared Function ParseInBase(ByVal numberString As String, ByVal numberBase As Integer) As Double
        Dim num As String
        Dim iDec As Integer
        Dim cPow As Integer
        Dim lDec As Long

        If numberBase < 2 Or numberBase > 64 Then
            Err.Raise(600, ResourceStrings.GetString(-1015029056), ResourceStrings.GetString(-1015029046))
            Return Nothing
        End If

        ' Reversing lets the loop index serve as the place: character 1 of the reversed text is
        ' the units digit, character 2 the first power of the base, and so on.
        num = StrReverse(numberString)
        For iDec = 1 To Len(num)
            cPow = DigitValue(Mid(num, iDec, 1))
            ' The power is a Double and the sum is converted back to Long on each pass. Example
            ' with base 16 and "1F": the reversed text "F1" adds 15 * 16^0 = 15, then 1 * 16^1 =
            ' 16, giving 31.
            lDec = lDec + numberBase ^ (iDec - 1) * cPow
        Next iDec

        Return lDec
    End Function

End Class
