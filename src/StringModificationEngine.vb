Imports System.Math

''' <summary>
''' Groups unrelated text helpers: pixel measurement and truncation, byte-size, duration and clock
''' formatting, first-match replacement, delimiter splitting, and several reversible character
''' transforms. Instance methods keep no state. The shared KeyHardEncode field is the only state,
''' and it links EncryptText and DecryptText.
''' </summary>
<Serializable()> Public NotInheritable Class StringModificationEngine
    ''' <summary>
    ''' Shared by every caller and never reset. EncryptText and DecryptText overwrite it unless they
    ''' are passed 99, so passing 99 reuses whatever key the previous call left here. Only -10 to 10
    ''' is accepted before use.
    ''' </summary>
    Public Shared KeyHardEncode As Int16

    ''' <summary>
    ''' Measures against a Graphics made from window handle 0, then converts the fractional width to
    ''' Integer on return, so the result is rounded.
    ''' </summary>
    Public Function MeasureTextWidth(ByVal Data As String, ByVal Font As Font) As Integer
        Using g As Graphics = Drawing.Graphics.FromHwnd(0) : Return g.MeasureString(Data, Font).Width : End Using
    End Function

    Public Function MeasureTextHeight(ByVal Data As String, ByVal Font As Font) As Integer
        Using g As Graphics = Drawing.Graphics.FromHwnd(0) : Return g.MeasureString(Data, Font).Height : End Using
    End Function

    ''' <summary>
    ''' Returns Data unchanged when it fits. Otherwise it tries ever shorter prefixes with "..."
    ''' appended, dropping characters from the end, and returns the first one that fits. If none
    ''' fits, it returns "..." alone.
    ''' </summary>
    Public Function TruncateToWidth(ByVal Data As String, ByVal Font As Font, ByVal Width As Integer) As String
        If MeasureTextWidth(Data, Font) <= Width Then Return Data
        Dim Result As String = Left(Data, Data.Length - 1)
        For i = 0 To Data.Length - 1
            If MeasureTextWidth(Result + "...", Font) <= Width Then Return Result + "..."
            Result = Left(Result, Data.Length - 1 - i)
        Next
        Return "..."
    End Function

    Public Function FormatBytes(ByVal Data As Double, ByVal SourceMeasurement As FileSizeMeasurement, ByVal NewMeasurement As FileSizeMeasurement, ByVal AddMeasurement As Boolean) As String
        ' Converts through the power-of-1024 exponents that the enum values hold; for example 1536
        ' with B to kB gives 1536 * 1024^0 / 1024^1 = 1.5.
        Dim Result As Double = Data * 1024 ^ SourceMeasurement / 1024 ^ NewMeasurement
        ' Long values are cut, not rounded, to max(4, number of integer digits) characters and
        ' parsed back into the Double: 1500 kB to MB is 1.46484375, giving "1.46"; 12345.67 keeps
        ' "12345".
        If Result.ToString.Length > 4 Then Result = Left(Result.ToString("F15"), Max(4, Fix(Result).ToString("F0").Length))
        If AddMeasurement Then
            Dim mAdd As String = String.Empty
            ' A measurement outside the enum leaves the suffix empty.
            Select Case NewMeasurement
                Case FileSizeMeasurement.B : mAdd = " B"
                Case FileSizeMeasurement.kB : mAdd = " kB"
                Case FileSizeMeasurement.MB : mAdd = " MB"
                Case FileSizeMeasurement.GB : mAdd = " GB"
                Case FileSizeMeasurement.TB : mAdd = " TB"
                Case FileSizeMeasurement.PB : mAdd = " PB"
                Case FileSizeMeasurement.EB : mAdd = " EB"
            End Select
            Return Result & mAdd
        Else
            Return Result
        End If
    End Function

    ''' <summary>
    ''' Each value is the exponent of 1024 that FormatBytes uses, so the order and numbering matter.
    ''' </summary>
    Public Enum FileSizeMeasurement As Integer
        B = 0
        kB = 1
        MB = 2
        GB = 3
        TB = 4
        PB = 5
        EB = 6
    End Enum

    ''' <summary>
    ''' Int floors each division; for example 3725 gives h=1, m=62-60=2, s=3725-120-3600=5, which
    ''' yields "01:02:05" with ":".
    ''' </summary>
    Public Function FormatSecondsAsTime(ByVal Data As Integer, ByVal Separator As String) As Object
        On Error GoTo Incorrect
        Dim h As Integer = Int(Data / 3600)
        Dim m As Integer = Int(Int(Data / 60) - Int(h * 60))
        Dim s As Integer = Int(Data - Int(m * 60) - Int(h * 3600))
        Dim sh As String
        Dim sm As String
        Dim ss As String
        ' Pads to two digits; hours of three or more digits stay whole.
        If h.ToString.Length = 1 Then
            sh = "0" & h
        Else
            sh = h.ToString
        End If
        If m.ToString.Length = 1 Then
            sm = "0" & m
        Else
            sm = m.ToString
        End If
        If s.ToString.Length = 1 Then
            ss = "0" & s
        Else
            ss = s.ToString
        End If
        ' Zero hours are dropped, and zero minutes are dropped only when hours were too: 65 gives
        ' "01:05", and 5 gives "05".
        If sh = "00" Then
            sh = String.Empty
        Else
            sh = sh & Separator
        End If
        If sm = "00" And sh = String.Empty Then
            sm = String.Empty
        Else
            sm = sm & Separator
        End If
        Return sh & sm & ss
' Reached only through an error, because the Return above exits first.
Incorrect:
        Return "[Time Error]"
    End Function

    ''' <summary>
    ''' Searches case-insensitively with 1-based positions and replaces only the first match; the
    ''' ByRef arguments are left unmodified.
    ''' </summary>
    Public Function ReplaceFirstOccurrence(ByRef All As String, ByRef Old As String, ByRef [New] As String) As String
        On Error GoTo Not_found
        Dim Length_All As Integer, Pos As Integer, Length_Old As Integer, Pos2 As Integer, First As String, EndPart As Integer
        Length_All = Len(All)
        ' An empty Old matches at position 1, so New is simply prepended to All.
        Pos = InStr(1, All, Old, CompareMethod.Text)
        If Pos <= 0 Then
            ReplaceFirstOccurrence = All
            Exit Function
        End If
        Length_Old = Len(Old)
        Pos2 = Pos + Length_Old
        ' Example: All "Hello World", Old "world": Pos=7, Pos2=12, EndPart=0, which is clamped to
        ' 1. Mid past the end yields "", so New is appended to "Hello ".
        EndPart = Length_All - Pos2 + 1
        First = Mid(All, 1, Pos - 1)
        If EndPart <= 0 Then
            EndPart = 1
        End If
        ReplaceFirstOccurrence = First & [New] & Mid(All, Pos2, EndPart)
        Exit Function
Not_found:
        ReplaceFirstOccurrence = All
    End Function

    ''' <summary>
    ''' Input must start with the fixed prefix. Otherwise the raised error is absorbed by Resume
    ''' Next and an empty string is returned.
    ''' </summary>
    Public Shared Function UnmaskText(ByVal a As String) As String
        On Error Resume Next
        Dim Result As String = String.Empty
        If Mid(a, 1, 8) <> "welreto@" Then
            Err.Raise(515, "[Welreto Encryption]", "This string is not encrypted by Welreto Encryption.")
            Return Result
        Else
            ' Replace strips every occurrence of the prefix, not just the leading one.
            a = Replace(a, "welreto@", String.Empty)
        End If
        For i As Int16 = 0 To Len(a) - 1
            ' Maps each code c to |c - 255|, so "A" (65) becomes code 190. Within 0 to 255 the map
            ' is its own inverse, which is how this undoes UnmaskRawText.
            Dim b As String = Chr(Abs((Asc(Mid(a, i + 1, 1)) - 255)))
            Result += b
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Produces the prefix followed by each character complemented against 255, the form that
    ''' UnmaskText and DecryptText expect.
    ''' </summary>
    Public Shared Function UnmaskRawText(ByVal a As String) As String
        On Error GoTo UnExpectedError
        Dim Result As String = "welreto@"
        ' The final pass reads past the end, where Asc of an empty string raises. The handler
        ' below then returns what has been built so far.
        For i As Int16 = 0 To Len(a)
            Dim b As String = Chr(Abs((Asc(Mid(a, i + 1, 1)) - 255)))
            Result += b
        Next
UnExpectedError:
        Return Result
    End Function

    ''' <summary>
    ''' Turns each UTF-16 code into a three-digit group through ToDigitCode, joins the groups, and
    ''' hex-encodes each group through DigitsToHex; DecodeText reverses these steps.
    ''' </summary>
    Public Function EncodeText(ByVal Str As Object) As Object
        On Error GoTo UnexpectedError
        Dim StrArr() As String
        For i As Double = 0 To Str.ToString.Length - 1
            ' Grows the array by one slot per character, keeping earlier entries.
            ReDim Preserve StrArr(i)
            StrArr(i) = Str.ToString.Chars(i)
        Next
        Dim Result2 As String = String.Empty
        For i As Double = 0 To Str.ToString.Length - 1
            StrArr(i) = ToDigitCode(AscW(StrArr(i)))
            Result2 += StrArr(i)
        Next

        ' An empty input skips both loops and encodes to an empty string.
        Return DigitsToHex(Result2)
UnexpectedError:
        Err.Raise(517, "[Welreto Encryption]", "This string can not be recoding.")
    End Function

    ''' <summary>
    ''' Reads the digit string three characters at a time. Every group from ToDigitCode that lies
    ''' between 256 and 4095 becomes exactly three hex digits, which HexToDigits relies on when it
    ''' regroups.
    ''' </summary>
    Private Function DigitsToHex(ByVal a As String) As String
        Dim Result As String = String.Empty
        For i As Double = 0 To a.Length - 1 Step 3
            Result += (Hex(CDbl(Mid(a, i + 1, 3))))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Forces a three-digit form. 7 gives "807", 65 gives "965", and 123 gives "523", where the
    ''' leading digit is raised by 4.
    ''' </summary>
    Private Function ToDigitCode(ByVal a As Integer) As String
        Select Case a.ToString.Length
            Case 2 : Return "9" & a.ToString
            Case 1 : Return "80" & a.ToString
        End Select
        Return (CInt(Left(a.ToString, 1)) + 4) & Mid(a.ToString, 2, 2)
    End Function

    ''' <summary>
    ''' Reverses EncodeText: "3C5" becomes 965, FromDigitCode turns that into 65, and Chr gives "A".
    ''' </summary>
    Public Function DecodeText(ByVal a As Object) As Object
        On Error GoTo UnexpectedError
        Dim k As Integer
        Dim B() As String
        Dim Temp As String = String.Empty
        Dim Result2 As String = String.Empty
        Temp = HexToDigits(a)
        Dim Len1 As Double = Temp.ToString.Length
        k = 0
        ' Cuts the decimal string into three-character groups, one per original character.
        For i As Double = 0 To Len1 - 1 Step 3
            ReDim Preserve B(k)
            B(k) = Mid(Temp, i + 1, 3)
            k = k + 1
        Next
        For i As Double = 0 To k - 1
            B(i) = FromDigitCode(B(i))
            B(i) = Chr(B(i))
            Result2 += B(i)
        Next

        Return Result2
UnexpectedError:
        Err.Raise(518, "[Welreto Encryption]", "This string can not be derecoding.")
    End Function

    ''' <summary>
    ''' Parses each three-character hex group as a VB "&amp;H" literal; "3C5" gives "965".
    ''' </summary>
    Private Function HexToDigits(ByVal a As String) As String
        Dim Result As String = String.Empty
        For i As Double = 0 To a.Length - 1 Step 3
            Dim x As String = Mid(a, i + 1, 3)
            Result += CStr(CDbl("&H" & x))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Undoes ToDigitCode by leading digit: "965" gives 65, "807" gives 7, and "523" gives 5-4
    ''' followed by "23", which is 123. Groups starting at "2" or lower are returned as they are.
    ''' </summary>
    Private Function FromDigitCode(ByVal a As String) As Integer
        Dim Pre As String = Left(a, 1)
        If Pre = "9" Then Return Mid(a, 2, 2)
        If Pre = "8" Then Return Mid(a, 3, 1)
        If Pre > "2" Then Return (CInt(Left(a.ToString, 1)) - 4) & Mid(a.ToString, 2, 2)
        Return a
    End Function

    ''' <summary>
    ''' For each character, flips one bit of its 16-bit pattern at index i Mod 8, counting from the
    ''' left, then rotates the pattern right by 3. Example: "A" at index 0 is 0000000001000001; the
    ''' flip gives 1000000001000001, and the rotation gives 0011000000001000.
    ''' </summary>
    Public Shared Function ScrambleText(ByVal a As String) As String
        Dim Result As String = String.Empty
        For i = 0 To a.Length - 1
            Dim Chara1 As Char = a.Chars(i)
            Dim Result1 As Integer = AscW(Chara1)
            Dim Result2 As String = BaseConverter.ToBaseString(Result1, 2)
            ' AscW codes fit in 16 bits, so the padding count is never negative.
            Result2 = StrDup(16 - Result2.Length, "0") & Result2
            Dim c() As Char
            c = Result2.ToCharArray
            ' |d - 1| turns '0' into '1' and back.
            c(i Mod 8) = Abs(CInt(c(i Mod 8).ToString) - 1).ToString
            Result2 = String.Empty
            For ix = 0 To c.Length - 1
                Result2 += c(ix)
            Next
            Result2 = RotateRight(Result2, 3, 16)
            Dim Result3 As Integer = CInt(BaseConverter.ParseInBase(Result2, 2))
            Result += ChrW(Result3)
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Undoes ScrambleText by applying its inverse steps in reverse order: rotate left by 3, then
    ''' flip the same index. The bit that gets flipped depends on the character's position, so
    ''' characters must stay in their original order.
    ''' </summary>
    Public Shared Function UnscrambleText(ByVal a As String) As String
        Dim Result As String = String.Empty
        For i = 0 To a.Length - 1
            Dim Chara1 As Char = a.Chars(i)
            Dim Result1 As Integer = AscW(Chara1)
            Dim Result2 As String = BaseConverter.ToBaseString(Result1, 2)
            Result2 = StrDup(16 - Result2.Length, "0") & Result2
            Result2 = RotateLeft(Result2, 3, 16)
            Dim c() As Char
            c = Result2.ToCharArray
            c(i Mod 8) = Abs(CInt(c(i Mod 8).ToString) - 1).ToString
            Result2 = String.Empty
            For ix = 0 To c.Length - 1
                Result2 = Result2 & c(ix)
            Next
            Dim Result3 As Integer = CInt(BaseConverter.ParseInBase(Result2, 2))
            Result += ChrW(Result3)
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Left-pads to Max, then moves the last character to the front len times; with Max 4, "0001"
    ''' rotated once becomes "1000".
    ''' </summary>
    Private Shared Function RotateRight(ByVal a As String, ByVal len As Integer, ByVal Max As Integer) As String
        Dim Result2 As String
        Result2 = a
        Dim Temp As String
        Result2 = StrDup(Max - Result2.Length, "0") & Result2
        For i = 1 To len
            Temp = Result2.Chars(Result2.Length - 1) & Result2.Substring(0, Result2.Length - 1)
            Result2 = Temp
        Next i
        Return Result2
    End Function

    ''' <summary>
    ''' Moves the first character to the end len times, so the same len and Max undo RotateRight.
    ''' </summary>
    Private Shared Function RotateLeft(ByVal a As String, ByVal len As Integer, ByVal Max As Integer) As String
        Dim Result2 As String
        Result2 = a
        Dim Temp As String
        Result2 = StrDup(Max - Result2.Length, "0") & Result2
        For i = 1 To len
            Temp = Result2.Substring(1, Result2.Length - 1) & Result2.Chars(0)
            Result2 = Temp
        Next i
        Return Result2
    End Function

    Public Shared Function EncryptText(ByVal Str As Object, ByVal ShkHardEncode As Int16) As Object
        ' The shared key changes even when the check below then rejects it.
        If ShkHardEncode <> 99 Then KeyHardEncode = ShkHardEncode
        On Error GoTo UnexpectedError
        ' Under the active handler this raise jumps to UnexpectedError, so the caller sees error
        ' 516 instead.
        If KeyHardEncode < -10 Or KeyHardEncode > 10 Then
            Err.Raise(514, "[Welreto Encryption]", "KeyHardEncode can not be less 10 or greater than 10.")
        End If
        KeyHardEncode = Int(KeyHardEncode)
        Dim A3 As Single
        Dim A4 As String = String.Empty
        ' Builds the "+"-joined decimal codes of the characters: "Hi" gives "72+105".
        For A3 = 1 To Len(Str)
            If A3 = 1 Then
                A4 = Asc(Mid(Str, A3))
            Else
                A4 = A4 & "+" & Asc(Mid(Str, A3))
            End If
        Next
        Dim A5 As String
        Dim Result As String
        ' Each digit d becomes the letter for d - key; with key 0, "72+105" gives "gb+aze". The
        ' letter table covers only -10 to 10.
        For A3 = 1 To Len(A4)
            If Not Mid(A4, A3, 1) = "+" Then
                A5 = CInt(Mid(A4, A3, 1))
                A5 = ConvertIntToString(A5 - KeyHardEncode)
            Else
                A5 = "+"
            End If
            Result += A5
        Next
        ' Prepends the prefix and complements every code against 255.
        Result = UnmaskRawText(Result)
        Return Result
UnexpectedError:
        Err.Raise(516, "[Welreto Encryption]", "This string can not be encode by Welreto Encryption.")
    End Function

    Public Shared Function DecryptText(ByVal Str As Object, ByVal ShkHardEncode As Int16) As Object
        If ShkHardEncode <> 99 Then KeyHardEncode = ShkHardEncode
        ' Input without the prefix at position 1, compared case-sensitively, is returned
        ' unchanged.
        If InStr(Str, "welreto@", CompareMethod.Binary) = 1 Then
            ' No handler is active here, so error 513 reaches the caller.
            If KeyHardEncode < -10 Or KeyHardEncode > 10 Then
                Err.Raise(513, "[Welreto Encryption]", "KeyHardEncode can not be less 10 or greater than 10.")
            End If
            KeyHardEncode = Int(KeyHardEncode)
            Dim B2 As String, B3, B6 As Integer
            Dim Cva As New StringModificationEngine
            Dim B5(), B4, B1, Codes As String
            B4 = UnmaskText(Str)
            Codes = String.Empty
            ' Maps each letter back to its number and adds the key, so with key 0 "gb+aze" returns
            ' to "72+105".
            For B3 = 1 To Len(B4)
                If Not Mid(B4, B3, 1) = "+" Then
                    B2 = Mid(B4, B3, 1)
                    B2 = ConvertStringToInt(B2) + KeyHardEncode
                    Codes += B2
                Else
                    B2 = "+"
                    Codes += B2
                End If
            Next
            ' SplitByDelimiter always leaves an empty slot after the last piece, so the loop stops
            ' at UBound - 1.
            B5 = Cva.SplitByDelimiter(Codes, "+")
            B3 = 0
            For B3 = 0 To UBound(B5) - 1
                ' From here on, a failing statement is skipped and the loop carries on.
                On Error Resume Next
                B6 = B5(B3)
                B1 += Chr(B6)
            Next
            Return B1
        End If
        Return Str
    End Function

    ''' <summary>
    ''' Maps -10 to 10 onto letters; any other value returns Nothing.
    ''' </summary>
    Private Shared Function ConvertIntToString(ByVal code As Object) As String
        Select Case code
            Case -10 : Return "p"
            Case -9 : Return "q"
            Case -8 : Return "r"
            Case -7 : Return "s"
            Case -6 : Return "t"
            Case -5 : Return "u"
            Case -4 : Return "v"
            Case -3 : Return "w"
            Case -2 : Return "x"
            Case -1 : Return "y"
            Case 0 : Return "z"
            Case 1 : Return "a"
            Case 2 : Return "b"
            Case 3 : Return "c"
            Case 4 : Return "d"
            Case 5 : Return "e"
            Case 6 : Return "f"
            Case 7 : Return "g"
            Case 8 : Return "h"
            Case 9 : Return "i"
            Case 10 : Return "j"
        End Select
    End Function

    ''' <summary>
    ''' Inverse of ConvertIntToString; an unknown letter falls through to 0.
    ''' </summary>
    Private Shared Function ConvertStringToInt(ByVal letter As Object) As Integer
        Select Case letter
            Case "p" : Return -10
            Case "q" : Return -9
            Case "r" : Return -8
            Case "s" : Return -7
            Case "t" : Return -6
            Case "u" : Return -5
            Case "v" : Return -4
            Case "w" : Return -3
            Case "x" : Return -2
            Case "y" : Return -1
            Case "z" : Return 0
            Case "a" : Return 1
            Case "b" : Return 2
            Case "c" : Return 3
            Case "d" : Return 4
            Case "e" : Return 5
            Case "f" : Return 6
            Case "g" : Return 7
            Case "h" : Return 8
            Case "i" : Return 9
            Case "j" : Return 10
        End Select
    End Function

    ''' <summary>
    ''' Formats the current clock time through FormatTimeWithSeparators.
    ''' </summary>
    Public Function FormatTimeOfDay(ByVal Str As String, ByVal SepLetter As String) As String
        Return FormatTimeWithSeparators(TimeOfDay, Str, SepLetter)
    End Function

    ''' <summary>
    ''' Inside this method the TimeOfDay parameter hides the VB TimeOfDay property.
    ''' </summary>
    Public Function FormatTimeWithSeparators(ByVal TimeOfDay As Date, ByVal Str As String, ByVal SepLetter As String) As String
        Dim Result2 As String
        Dim h As Object
        Dim m As Object
        If Hour(TimeOfDay) < 10 Then
            h = "0" & Hour(TimeOfDay)
        Else
            h = Hour(TimeOfDay)
        End If
        If Minute(TimeOfDay) < 10 Then
            m = "0" & Minute(TimeOfDay)
        Else
            m = Minute(TimeOfDay)
        End If
        ' Seconds appear only when SepLetter is not blank: 9:05:07 with ":" and ":" gives
        ' "09:05:07", but with " " as SepLetter it gives "09:05".
        If Trim(SepLetter) = String.Empty Then
            Result2 = h & Str & m
        Else
            Dim Result3 As Object
            If Second(TimeOfDay) < 10 Then
                Result3 = "0" & Second(TimeOfDay)
            Else
                Result3 = Second(TimeOfDay)
            End If
            Result2 = h & Str & m & SepLetter & Result3
        End If
        Return Result2
    End Function

    Public Function FormatToday() As String
        Return FormatDateLong(Date.Today)
    End Function

    ''' <summary>
    ''' Builds "weekday day month year" with Spanish abbreviations; the day number is not
    ''' zero-padded.
    ''' </summary>
    Public Function FormatDateLong(ByVal TimeOfDay As Date) As String
        Dim Result As String
        Dim NDay As String
        Dim NMonth As String
        ' With Sunday as first day, Weekday returns 1 to 7, so every date gets a weekday name.
        Select Case Weekday(TimeOfDay, FirstDayOfWeek.Sunday)
            Case 1 : NDay = "Dom"
            Case 2 : NDay = "Lun"
            Case 3 : NDay = "Mar"
            Case 4 : NDay = "Mie"
            Case 5 : NDay = "Jue"
            Case 6 : NDay = "Vie"
            Case 7 : NDay = "Sab"
        End Select
        Select Case Month(TimeOfDay)
            Case 1 : NMonth = "Ene"
            Case 2 : NMonth = "Feb"
            Case 3 : NMonth = "Mar"
            Case 4 : NMonth = "Abr"
            Case 5 : NMonth = "May"
            Case 6 : NMonth = "Jun"
            Case 7 : NMonth = "Jul"
            Case 8 : NMonth = "Ago"
            Case 9 : NMonth = "Sep"
            Case 10 : NMonth = "Oct"
            Case 11 : NMonth = "Nov"
            Case 12 : NMonth = "Dic"
        End Select
        Result = NDay & " " & TimeOfDay.Day & " " & NMonth & " " & Year(TimeOfDay)
        Return Result
    End Function

    ''' <summary>
    ''' Replaces the delimiter with LF, then scans for LFs; each LF closes a piece, and the last
    ''' piece is added at the end. "72+105" gives {"72", "105", Nothing}, with a trailing empty
    ''' slot.
    ''' </summary>
    Public Function SplitByDelimiter(ByRef Str1 As String, ByRef My_Char As String) As String()
        On Error Resume Next
        Dim Temp(0) As String, i, j As Int16, c, End_All As Integer, Temp2 As String, Temp3 As String
        ' Existing LFs in the input split the text as well.
        Temp2 = Replace(Str1, My_Char, vbLf)
        End_All = Len(Temp2)
        For i = 1 To End_All
            Temp3 = Mid(Temp2, i, 1)
            If Temp3 = vbLf Then
                ' c is 0 until the first LF, so the first piece is taken from position 1. A
                ' leading delimiter yields an empty first piece.
                If c = 0 Then
                    Temp(j) = Mid(Temp2, 1, i - 1)
                    j = j + 1
                    ReDim Preserve Temp(j)
                    c = i
                Else
                    Dim longueur As Integer = i - c
                    ' Takes the text between the previous LF and this one; consecutive delimiters
                    ' yield "".
                    Temp(j) = Mid(Temp2, c + 1, longueur - 1)
                    j = j + 1
                    ReDim Preserve Temp(j)
                    c = i
                End If
            End If
            ' A trailing delimiter adds no empty piece here. "a+" gives {"a", Nothing}.
            If i = End_All Then
                Temp3 = Mid(Temp2, i, 1)
                If Not Temp3 = vbLf Then
                    If c = 0 Then
                        Temp(j) = Temp2
                        j = j + 1
                        ReDim Preserve Temp(j)
                    Else
                        Dim longueur As Integer = i - c
                        Temp(j) = Mid(Temp2, c + 1, longueur)
                        j = j + 1
                        ReDim Preserve Temp(j)
                    End If
                End If
            End If
        Next i
        Return Temp
    End Function

End Class
