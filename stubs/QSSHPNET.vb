' Stand-in for the conversion module of the maker's base library, which can't be had. Written
' from the library's own callers and the field widths they fill: the HP layout holds text,
' display digits, COBOL COMP (big-endian binary) and COMP-3 (packed decimal); the QDBI layout
' holds characters only. One char per byte, by Chr/Asc, as the records' ByteArrayToString does.
Namespace LorroZo.TELTANORNetBase
    Public Module QSSHPNET

        ''' <summary>Text left-justified in a field of the given width: padded with blanks or cut.</summary>
        Public Function VBStrToHPStr(ByVal InStr As String, ByVal Length As Integer) As String
            If InStr Is Nothing Then InStr = ""
            If InStr.Length > Length Then Return InStr.Substring(0, Length)
            Return InStr.PadRight(Length)
        End Function

        ''' <summary>A text field read back: trailing blanks and NULs dropped.</summary>
        Public Function HPStrToVBStr(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Return str.TrimEnd(" "c, Chr(0))
        End Function

        Public Function QDBIChStrToVBStr(ByVal str As String) As String
            Return HPStrToVBStr(str)
        End Function

        ''' <summary>The value scaled by 10^decimals and rounded, as a whole number.</summary>
        Private Function Scaled(ByVal value As Object, ByVal decimals As Integer) As Decimal
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            If TypeOf value Is String AndAlso Trim(CStr(value)) = "" Then Return 0
            Return Math.Round(CDec(value) * CDec(10 ^ decimals), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>The rightmost digits of a whole number, zero-filled to the width.</summary>
        Private Function Digits(ByVal number As Decimal, ByVal width As Integer) As String
            Dim s As String = Math.Abs(number).ToString("0")
            If s.Length > width Then Return s.Substring(s.Length - width)
            Return s.PadLeft(width, "0"c)
        End Function

        Private Function Unscaled(ByVal number As Decimal, ByVal decimals As Integer) As Decimal
            Return number / CDec(10 ^ decimals)
        End Function

        ''' <summary>PIC 9(n)V9(d) display: the unsigned digits of the value, n + d wide, decimals implied.</summary>
        Public Function VarToHPUnsignedNum(ByVal value As Object, ByVal integers As Integer, Optional ByVal decimals As Integer = 0) As String
            Return Digits(Scaled(value, decimals), integers + decimals)
        End Function

        Public Function HPUnsignedNumToVar(ByVal str As String, Optional ByVal Dig As Integer = 0) As Decimal
            Dim s As String = If(str, "").Replace(Chr(0), " ").Trim()
            If s = "" OrElse Not IsNumeric(s) Then Return 0
            Return Unscaled(CDec(s), Dig)
        End Function

        ' PIC S9(n)V9(d) display: the sign is carried over the last digit ("{" and A-I positive,
        ' "}" and J-R negative), so the field is n + d wide.
        Private Const PositiveOverpunch As String = "{ABCDEFGHI"
        Private Const NegativeOverpunch As String = "}JKLMNOPQR"

        Public Function VarToHPSignedNum(ByVal value As Object, ByVal integers As Integer, Optional ByVal decimals As Integer = 0) As String
            Dim number As Decimal = Scaled(value, decimals)
            Dim length As Integer = integers + decimals
            Dim s As String = Digits(number, length)
            Dim last As Integer = Asc(s(length - 1)) - Asc("0"c)
            Return s.Substring(0, length - 1) & If(number < 0, NegativeOverpunch, PositiveOverpunch)(last)
        End Function

        Public Function HPSignedNumToVar(ByVal str As String, Optional ByVal decimals As Integer = 0) As Decimal
            Dim s As String = If(str, "").Trim()
            If s = "" Then Return 0
            Dim sign As Integer = 1
            Dim last As Char = s(s.Length - 1)
            If PositiveOverpunch.IndexOf(last) >= 0 Then
                s = s.Substring(0, s.Length - 1) & PositiveOverpunch.IndexOf(last).ToString()
            ElseIf NegativeOverpunch.IndexOf(last) >= 0 Then
                s = s.Substring(0, s.Length - 1) & NegativeOverpunch.IndexOf(last).ToString()
                sign = -1
            End If
            If Not IsNumeric(s) Then Return 0
            Return sign * Unscaled(CDec(s), decimals)
        End Function

        ''' <summary>QDBI signed number: a sign ("-" or "+") then integer and decimal digits, decimals implied.</summary>
        Public Function VarToQDBISignedNum(ByVal value As Object, ByVal integers As Integer, Optional ByVal decimals As Integer = 0) As String
            Dim number As Decimal = Scaled(value, decimals)
            Return If(number < 0, "-", "+") & Digits(number, integers + decimals)
        End Function

        ''' <summary>A QDBI signed number read back: its sign is part of the digits' text.</summary>
        Public Function QDBISignedNumToVar(ByVal str As String, Optional ByVal decimals As Integer = 0) As Decimal
            Return HPUnsignedNumToVar(str, decimals)
        End Function

        ''' <summary>An unsigned QDBI number with implied decimals; a blank field is 0.</summary>
        Public Function QDBINumToVar(ByVal str As String, Optional ByVal decimals As Integer = 0) As Decimal
            Return HPUnsignedNumToVar(str, decimals)
        End Function

        ''' <summary>Bytes of a COMP field of so many digits: S9(1-4) is 2, S9(5-9) is 4, S9(10-18) is 8.</summary>
        Private Function CompLength(ByVal digitCount As Integer) As Integer
            If digitCount <= 4 Then Return 2
            If digitCount <= 9 Then Return 4
            Return 8
        End Function

        ''' <summary>COMP, PIC S9(n)V9(d): the scaled value as big-endian two's complement binary.</summary>
        Public Function VarToCOMP(ByVal value As Object, ByVal integers As Integer, Optional ByVal decimals As Integer = 0) As String
            Dim number As Long = CLng(Scaled(value, decimals))
            Dim length As Integer = CompLength(integers + decimals)
            Dim chars(length - 1) As Char
            For i As Integer = length - 1 To 0 Step -1
                chars(i) = Chr(CInt(number And &HFF))
                number >>= 8
            Next
            Return New String(chars)
        End Function

        ''' <summary>A COMP field read back; its width sets the size.</summary>
        Public Function COMPToVar(ByVal str As String, Optional ByVal Dig As Integer = 0) As Decimal
            If str Is Nothing OrElse str.Length = 0 Then Return 0
            Dim number As Long = If(Asc(str(0)) >= &H80, -1L, 0L)
            For Each c As Char In str
                number = (number << 8) Or (Asc(c) And &HFF)
            Next
            Return Unscaled(number, Dig)
        End Function

        ''' <summary>COMP-3: two digits a byte, the last nibble the sign (C plus, D minus).</summary>
        Public Function VarToCOMP3(ByVal value As Object, ByVal integers As Integer, Optional ByVal decimals As Integer = 0) As String
            Dim number As Decimal = Scaled(value, decimals)
            Dim length As Integer = (integers + decimals) \ 2 + 1
            Dim nibbles As String = Digits(number, length * 2 - 1)
            Dim chars(length - 1) As Char
            For i As Integer = 0 To length - 1
                Dim high As Integer = Asc(nibbles(2 * i)) - Asc("0"c)
                Dim low As Integer = If(i = length - 1, If(number < 0, &HD, &HC), Asc(nibbles(2 * i + 1)) - Asc("0"c))
                chars(i) = Chr(high * 16 + low)
            Next
            Return New String(chars)
        End Function

        Public Function COMP3ToVar(ByVal str As String, Optional ByVal range_digits As Integer = 0, Optional ByVal numDec As Integer = 0) As Decimal
            If str Is Nothing OrElse str.Length = 0 Then Return 0
            Dim number As Decimal = 0
            Dim sign As Integer = 1
            For i As Integer = 0 To str.Length - 1
                Dim b As Integer = Asc(str(i)) And &HFF
                Dim high As Integer = b >> 4, low As Integer = b And &HF
                If high <= 9 Then number = number * 10 + high
                If i = str.Length - 1 Then
                    If low = &HD OrElse low = &HB Then sign = -1
                ElseIf low <= 9 Then
                    number = number * 10 + low
                End If
            Next
            Return sign * Unscaled(number, numDec)
        End Function

        Public Function HPPackedToVar(ByVal str As String, ByVal integers As Integer, ByVal decimals As Integer) As Decimal
            Return COMP3ToVar(str, integers, decimals)
        End Function

        ''' <summary>A date as the number YYYYMMDD; the empty date is 0.</summary>
        Private Function DateNumber(ByVal value As Date) As Integer
            If value = Date.MinValue Then Return 0
            Return value.Year * 10000 + value.Month * 100 + value.Day
        End Function

        ''' <summary>A date from YYYYMMDD, or from YYMMDD with the century of the year window.</summary>
        Private Function NumberDate(ByVal number As Decimal) As Date
            Dim n As Integer = CInt(number)
            If n <= 0 Then Return Nothing
            Dim year As Integer = n \ 10000
            If year < 100 Then year = FullYear(year)
            Try
                Return New Date(year, (n \ 100) Mod 100, n Mod 100)
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            End Try
        End Function

        ''' <summary>A date as S9(8) COMP: YYYYMMDD in 4 bytes of binary.</summary>
        Public Function VBDateToCOMP(ByVal value As Date) As String
            Return VarToCOMP(DateNumber(value), 8, 0)
        End Function

        Public Function COMPToVBDate(ByVal str As String) As Date
            Return NumberDate(COMPToVar(str, 0))
        End Function

        ''' <summary>A date as 9(8) display: YYYYMMDD, "00000000" for the empty date.</summary>
        Public Function VBDateToHPUnsignedNum(ByVal value As Date) As String
            Return VarToHPUnsignedNum(DateNumber(value), 8, 0)
        End Function

        Public Function HPUnsignedNumToVBDate(ByVal str As String) As Date
            Return NumberDate(HPUnsignedNumToVar(str, 0))
        End Function

        Public Function QDBINumToVBDate(ByVal str As String) As Date
            Return HPUnsignedNumToVBDate(str)
        End Function

        ''' <summary>A date as X(n) text: YYYYMMDD, or its last n digits (YYMMDD in six); blank for the empty date.</summary>
        Public Function VBDateToHPStr(ByVal value As Date, ByVal length As Integer) As String
            If value = Date.MinValue Then Return Space(length)
            Return VBStrToHPStr(Digits(DateNumber(value), Math.Min(length, 8)), length)
        End Function

        Public Function HPStrToVBDate(ByVal str As String) As Date
            Return HPUnsignedNumToVBDate(str)
        End Function

        ''' <summary>
        ''' Widens a code such as a district number: blanks are cut, and the rest is filled with
        ''' InflatedChar to HPFieldLen, on the right when RightJust, else on the left ("05" gives
        ''' "005"). A blank code stays blank.
        ''' </summary>
        Public Function InflateString(ByVal InStr As String, ByVal HPFieldLen As Integer, Optional ByVal InflatedChar As String = "0", Optional ByVal RightJust As Boolean = False) As String
            Dim s As String = If(InStr, "").Trim()
            If s = "" Then Return Space(HPFieldLen)
            If s.Length >= HPFieldLen Then Return s.Substring(0, HPFieldLen)
            Return If(RightJust, s.PadRight(HPFieldLen, CChar(InflatedChar)), s.PadLeft(HPFieldLen, CChar(InflatedChar)))
        End Function

        ''' <summary>
        ''' The reverse of InflateString: InflatedChar fill is dropped from the left when RightJust,
        ''' else from the right, while the code is wider than HPFieldLen ("005" gives "05").
        ''' </summary>
        Public Function DeflateString(ByVal HPInStr As String, ByVal HPFieldLen As Integer, Optional ByVal InflatedChar As String = "0", Optional ByVal RightJust As Boolean = True) As String
            Dim s As String = If(HPInStr, "").Trim()
            Dim pad As Char = CChar(InflatedChar)
            While s.Length > HPFieldLen AndAlso If(RightJust, s(0), s(s.Length - 1)) = pad
                s = If(RightJust, s.Substring(1), s.Substring(0, s.Length - 1))
            End While
            Return s
        End Function

        ''' <summary>
        ''' A year in its four-digit QDBI form, from a VB year in the form of the pattern ("XX" or
        ''' "XXXX"). A two-digit year takes the century from a fixed window: 00-49 are 2000-2049,
        ''' 50-99 are 1950-1999. A blank year stays blank.
        ''' </summary>
        Public Function VBStrToQDBIYear(ByVal str As String, Optional ByVal pattern As String = "XXXX") As String
            Return YearOfWidth(str, 4)
        End Function

        ''' <summary>A stored year read back in the width of the pattern: "2024" with "XX" gives "24".</summary>
        Public Function QDBIYearToVBStr(ByVal str As String, Optional ByVal pattern As String = "XX") As String
            Return HPStrToVBStr(YearOfWidth(str, pattern.Length))
        End Function

        ''' <summary>The century window of two-digit years: 00-49 are 2000-2049, 50-99 are 1950-1999.</summary>
        Private Function FullYear(ByVal twoDigitYear As Integer) As Integer
            Return twoDigitYear + If(twoDigitYear < 50, 2000, 1900)
        End Function

        Private Function YearOfWidth(ByVal str As String, ByVal width As Integer) As String
            Dim s As String = If(str, "").Trim()
            If s = "" OrElse Not IsNumeric(s) Then Return VBStrToHPStr(s, width)
            Dim year As Integer = CInt(s)
            If s.Length <= 2 AndAlso width >= 4 Then year = FullYear(year)
            Return Digits(year, width)
        End Function

        ' The readers below are the same conversions under the names that D_MDL_CONTROL's
        ' FromString calls them by; the length and pattern arguments are the field's own.
        Public Function QSSNETStrToVBStr(ByVal str As String, ByVal length As Integer) As String
            Return HPStrToVBStr(str)
        End Function

        Public Function QSSNETStrToQDBIString(ByVal str As String, ByVal length As Integer, ByVal pattern As String) As String
            Return HPStrToVBStr(str)
        End Function

        Public Function QSSNETDecToQDBIString(ByVal str As String, ByVal length As Integer, ByVal width As Integer, ByVal pattern As String, ByVal FromLeft As Boolean) As String
            Return DeflateString(str, width, "0", FromLeft)
        End Function

        Public Function QSSNETYearToQDBIString(ByVal str As String, ByVal pattern As String) As String
            Return QDBIYearToVBStr(str, pattern)
        End Function

        Public Function QSSNETIntegerToQDBIString_Unsigned(ByVal str As String, ByVal length As Integer, ByVal pattern As String) As Decimal
            Return HPUnsignedNumToVar(str, 0)
        End Function

        Public Function QSSNETDateToQDBIString_Unsigned(ByVal str As String, ByVal length As Integer, ByVal pattern As String) As Date
            Return HPUnsignedNumToVBDate(str)
        End Function

        Public Function QSSNETFixedPointToQDBIString_Signed(ByVal str As String, ByVal integers As Integer, ByVal decimals As Integer, ByVal pattern As String) As Decimal
            Return QDBISignedNumToVar(str, decimals)
        End Function

        Public Function HPCompressedToVar(ByVal str As String, ByVal length As Integer) As Decimal
            Return COMPToVar(str, 0)
        End Function

        Public Function HPDateCompressedToVBDate(ByVal str As String, ByVal length As Integer) As Date
            Return COMPToVBDate(str)
        End Function

    End Module
End Namespace
