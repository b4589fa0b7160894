' Converts the M_EVAL_SCHEDULE and M_EXP_TYPE records of PERPAY between their in-memory fields and
' fixed-width strings with one character per byte. M_EXP_TYPE.AsString picks a layout from the
' format string, then pads and converts each public field into a shared layout instance. It then
' asks that instance for its string. GetSize returns the byte size of the same two layouts. Inside
' M_EVAL_SCHEDULE, QDBIStruct turns itself into a string through unmanaged memory and builds a new
' copy of itself from a string. The layout instances are Shared, so every call and every record
' value writes into the same scratch objects, and each catch block shows a message box before
' throwing ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY
#Region "   Nested Structure Defs  "
    Public Partial Structure M_EVAL_SCHEDULE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Pack 1 and Ansi make each Char one byte with no gaps, so the unmanaged size is the sum
        ''' of the SizeConst values. The four text fields give 3+6+30+8 = 47, the eight 2-character
        ''' fields add 16, the sixty 4-character fields add 240 and the three audit fields add 24,
        ''' for 327 bytes in all. Each array must hold exactly its SizeConst characters when
        ''' marshalled, or StructureToPtr throws.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, Charset:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Fields are laid out in declaration order, so reordering or resizing one shifts the
            ''' offset of every later field in the string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ProbRev1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ProbRev2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ProbRev3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ProbRev4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RegRev1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RegRev2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RegRev3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RegRev4() As Char
            ''' <summary>
            ''' The three groups of twenty 4-character fields lie one after another, not
            ''' interleaved. With 0-based offsets, BlockOutBeg_1 starts at 63, BlockOutEnd_1 at 143,
            ''' BlockOutSkipWeeks_1 at 223 and AuditId at 303.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutBeg_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutEnd_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BlockOutSkipWeeks_20() As Char
            ''' <summary>
            ''' The audit fields take offsets 303, 311 and 319, ending the record at byte 327.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' The result has one character per marshalled byte, so its length equals the structure
            ''' size: 327 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Count As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' The array is sized from the same SizeOf as Count, so the Copy below fills it
                    ' exactly.
                    Dim byteArray(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim ptrStruct As IntPtr = Marshal.AllocHGlobal(Count)
                    ' The structure is copied into unmanaged memory and then into the managed byte
                    ' array. That memory is released in the Finally, also when marshalling throws.
                    Try
                        Marshal.StructureToPtr(Of QDBIStruct)(Me, ptrStruct, True)
                        Marshal.Copy(ptrStruct, byteArray, 0, Count)
                    Finally
                        Marshal.FreeHGlobal(ptrStruct)
                    End Try
                    ' The bytes are the single-byte ANSI form the marshaller produced from the
                    ' Char arrays, not UTF-16.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The MsgBox waits until it is dismissed. The new exception carries the
                    ' original message and stack trace only as text and not as InnerException, so
                    ' callers cannot catch the original exception type.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str and leaves Me unchanged, so callers must use
            ''' the return value; Me supplies only the size and the type. A longer str is not cut,
            ''' but only the first 327 bytes of its ANSI copy are read.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim Count As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    Dim ptrStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads the full structure size from the ANSI copy, so a
                    ' shorter str is first padded with spaces to that many characters.
                    ' Characters not in the ANSI code page may arrive replaced.
                    Dim Data As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptrStruct, Me.[GetType]()), QDBIStruct)
                    ' PtrToStructure has already built new managed arrays from the buffer, so the
                    ' ANSI copy can be released here.
                    Marshal.FreeHGlobal(ptrStruct)
                    FromString = Data
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr. Values 0 to 127 keep their ASCII code,
            ''' and higher values go through the current ANSI code page; for example, bytes 65 and
            ''' 66 give "AB". A Nothing array still yields a string of the fixed width, made of
            ''' spaces as long as the marshalled size of M_EVAL_SCHEDULE.sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(Of QDBIStruct)(M_EVAL_SCHEDULE.sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), len)
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian, two bytes per character, and GetBytes
            ''' adds no byte-order mark, so "AB" gives 65, 0, 66, 0. That is a different byte form
            ''' from the one-character-per-byte strings AsString builds. A Nothing str makes
            ''' GetBytes throw, which goes through the catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_EVAL_SCHEDULE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure M_EXP_TYPE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' AsString does not write Tag, ExtraData or IsDirty; they exist only in memory with the
        ''' value.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The string fields may be Nothing, and AsString then writes spaces of the field's width
        ''' in their place.
        ''' </summary>
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are value types, so they are always serialized; unset, they hold
        ''' DateTime.MinValue and 0.
        ''' </summary>
        Public AuditDate As DateTime
        Public AuditTime As Integer

        ''' <summary>
        ''' Both layout instances are Shared. Every M_EXP_TYPE value and every AsString call fills
        ''' these same objects before serializing them, so calls on several threads at once would
        ''' write into one object.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''Constructor.
        Public Sub New(dummy As String)
            ' Structures here cannot declare a parameterless constructor, so the dummy argument is
            ' what lets callers get Tag and ExtraData created.
            Tag = New Object
            ' Built this way, Tag is a new Object and ExtraData an empty dictionary, while the
            ' other fields keep their defaults. A value made with New M_EXP_TYPE() instead has Tag
            ' and ExtraData set to Nothing.
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' This is Shared, so a buffer size can be known without a record. Any format other than
        ''' QDBI, including an empty one, gets the size of the sHPInt layout, which matches the
        ''' branch AsString takes for the same format.
        ''' </summary>
        Public Shared Overloads Function GetSize(DataFormatString As String) As Integer

            ' As in AsString, the format is trimmed and upper-cased before this test, so " qdbi"
            ' selects QDBI here as well as in AsString.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''Instance method (as opposed to above Shared method). Returns a copy of the current Structure as a binary string in the given format.
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' After trimming and upper-casing, "qdbi" and " QDBI " both select QDBI. Any other
            ' value, including an empty string or Nothing, takes the Else branch.
            Dim FormatLocal As String = Trim(UCase(DataFormatString))
            If FormatLocal = "QDBI" Then
                Try
                    With sQDBIInt
                        ' In this layout Dist goes through InflateString with width 3 and "0",
                        ' while the other layout passes it through VBStrToHPStr at width 2.
                        ' PadRight only lengthens, so "7" becomes "7  " before conversion and a
                        ' longer value is passed on at full length.
                        If Dist IsNot Nothing Then _
                            .Dist = CType(InflateString(Dist.PadRight(3), 3, "0", False), Char()) Else _
                            .Dist = CType(InflateString(Space(3), 3, "0", False), Char())
                        ' Code, Name and NameAbbr use widths 2, 30 and 8 in both layouts, and a
                        ' Nothing value becomes that many spaces.
                        If Code IsNot Nothing Then _
                            .Code = CType(VBStrToHPStr(Code.PadRight(2), 2), Char()) Else _
                            .Code = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Name IsNot Nothing Then _
                            .Name = CType(VBStrToHPStr(Name.PadRight(30), 30), Char()) Else _
                            .Name = CType(VBStrToHPStr(Space(30), 30), Char())
                        If NameAbbr IsNot Nothing Then _
                            .NameAbbr = CType(VBStrToHPStr(NameAbbr.PadRight(8), 8), Char()) Else _
                            .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        ' AuditId is 8 wide in this layout and 4 wide in the other.
                        If AuditId IsNot Nothing Then _
                            .AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char()) Else _
                            .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        ' Here the date and time go through VBDateToHPUnsignedNum and
                        ' VarToHPUnsignedNum, and in the other layout through VBDateToCOMP and
                        ' VarToCOMP. AuditTime is passed with the arguments 8 and 0 in both.
                        .AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        ' Strings are immutable, so later calls that refill the shared instance
                        ' cannot change the result already returned here.
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    With sHPInt
                        ' This branch fills sHPInt field by field in the same order and with the
                        ' same treatment of Nothing as the QDBI branch.
                        If Dist IsNot Nothing Then _
                            .Dist = CType(VBStrToHPStr(Dist.PadRight(2), 2), Char()) Else _
                            .Dist = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Code IsNot Nothing Then _
                            .Code = CType(VBStrToHPStr(Code.PadRight(2), 2), Char()) Else _
                            .Code = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Name IsNot Nothing Then _
                            .Name = CType(VBStrToHPStr(Name.PadRight(30), 30), Char()) Else _
                            .Name = CType(VBStrToHPStr(Space(30), 30), Char())
                        If NameAbbr IsNot Nothing Then _
                            .NameAbbr = CType(VBStrToHPStr(NameAbbr.PadRight(8), 8), Char()) Else _
                            .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        If AuditId IsNot Nothing Then _
                            .AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char()) Else _
                            .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        ' A DateTime.MinValue date is still passed to the converter, because
                        ' unlike the strings, AuditDate has no Nothing case.
                        .AuditDate = CType(VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())
                        ' The result comes from sHPInt's own AsString, so its length and byte form
                        ' follow that layout, and GetSize reports the size of the same instance.
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    ' Both branches report failures the same way, so a caller can tell them apart
                    ' only by the message text.
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_EXP_TYPE" & ".  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

#End Region


End Class
