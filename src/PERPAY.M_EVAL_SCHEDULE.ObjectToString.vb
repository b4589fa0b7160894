Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY
    Partial Public Structure M_EVAL_SCHEDULE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' obj is never read. The string always comes from this instance, and DataFormatString is
        ''' passed through to AsString.
        ''' </summary>
        Public Overloads Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Only forwards str and DataFormatString to FromString, which returns the new record.
        ''' Nothing here checks str or its length.
        ''' </summary>
        Public Overloads Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width record layout. Fields marshal in declaration order, and with the default
        ''' ANSI character set each Char takes one byte, so the record is 194 characters: Dist 0-1,
        ''' Code 2-7, Name 8-37, NameAbbr 38-45, ProbRev1-4 46-53, RegRev1-4 54-61, BlockOutBeg
        ''' 62-101, BlockOutEnd 102-141, BlockOutSkipWeeks 142-181, then AuditId, AuditDate and
        ''' AuditTime at 182, 186 and 190. Reordering a field or changing any SizeConst moves every
        ''' later offset, and stored strings then read back into the wrong fields. The three key
        ''' fields come first and take the first 38 characters.
        ''' </summary>
        Private Structure HPStruct
            '''<summary><para>
            ''' PRIMARY (POD) 
            ''' This is how dist will be stored in the key.
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            '''<summary><para>
            ''' SECONDARY (elem) 
            ''' DOING THIS WAY IS PROBABLY BEST BECAUSE THEN WE CAN AVOID ANY PROBLEMS WITH KEY LENGTH AND UPDATING THE KEY LENGTH DEFINITION
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Code() As Char
            '''<summary><para>
            ''' TERTIARY (sort)
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            '''<summary><para>
            ''' RECORD DATA SEGMENT
            ''' NAME ABBREVIATION
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            '''<summary><para>
            ''' PROBATIONARY REVIEW PERCENTAGE   XXX.XX RBF
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ProbRev1() As Char
            '''<summary><para>
            ''' PROBATIONARY REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ProbRev2() As Char
            '''<summary><para>
            ''' PROBATIONARY REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ProbRev3() As Char
            '''<summary><para>
            ''' PROBATIONARY REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ProbRev4() As Char
            '''<summary><para>
            ''' REGULAR/PERMANENT REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RegRev1() As Char
            '''<summary><para>
            ''' REGULAR/PERMANENT REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RegRev2() As Char
            '''<summary><para>
            ''' REGULAR/PERMANENT REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RegRev3() As Char
            '''<summary><para>
            ''' REGULAR/PERMANENT REVIEW PERCENTAGE
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RegRev4() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 1
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_1() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 2
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_2() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 3
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_3() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 4
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_4() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 5
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_5() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 6
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_6() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 7
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_7() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 8
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_8() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 9
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_9() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 10
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_10() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 11
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_11() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 12
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_12() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 13
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_13() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 14
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_14() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 15
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_15() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 16
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_16() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 17
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_17() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 18
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_18() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 19
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_19() As Char
            '''<summary><para>
            ''' BLOCKOUT - BEGINNING WEEK 20
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutBeg_20() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 1
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_1() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 2
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_2() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 3
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_3() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 4
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_4() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 5
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_5() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 6
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_6() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 7
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_7() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 8
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_8() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 9
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_9() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 10
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_10() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 11
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_11() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 12
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_12() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 13
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_13() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 14
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_14() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 15
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_15() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 16
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_16() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 17
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_17() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 18
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_18() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 19
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_19() As Char
            '''<summary><para>
            ''' BLOCKOUT - ENDING WEEK 20
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutEnd_20() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #1
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_1() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #2
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_2() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #3
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_3() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #4
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_4() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #5
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_5() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #6
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_6() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #7
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_7() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #8
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_8() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #9
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_9() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #10
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_10() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #11
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_11() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #12
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_12() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #13
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_13() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #14
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_14() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #15
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_15() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #16
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_16() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #17
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_17() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #18
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_18() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #19
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_19() As Char
            '''<summary><para>
            ''' BLOCKOUT - # WEEKS TO SKIP - WEEK #20
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BlockOutSkipWeeks_20() As Char
            '''<summary><para>
            ''' AUDIT-ID
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            '''<summary><para>
            ''' DATE STAMP OF CHG
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            '''<summary><para>
            ''' TIME STAMP OF CHG
            '''</para></summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ''' ********************************************************************************
            ''' Return an instance of this structure as a string.  This can
            ''' be used to print or dump this structure.
            ''' ********************************************************************************
            Friend Function AsString() As String
                ' Dumps the record as a 194-character string, one character per marshaled byte.
                ' This is the format FromString parses.
                Try
                    ' SizeOf boxes Me and measures the marshaled size, 194 bytes, not the managed
                    ' size of the array references.
                    Dim NumBytes As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim returnedBytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(NumBytes)
                    ' Copies each field into the unmanaged block at its SizeConst width. This
                    ' one-byte-per-character image is the format FromString reads back.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        Runtime.InteropServices.Marshal.Copy(buffer, returnedBytes, 0, NumBytes)
                        ' The block is freed after its bytes are copied into returnedBytes, which is
                        ' managed memory and stays valid. The Finally also frees it if marshalling
                        ' throws.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    ' Each byte becomes one character, so the string is exactly the marshaled
                    ' size, 194 characters. Zero bytes come through as Chr(0) characters, not
                    ' spaces.
                    Return ByteArrayToString(returnedBytes)
                Catch ex As Exception
                    Dim msg As String = "Error in Internal AsString.  " &
                        "Class>PERPAY and structure>M_EVAL_SCHEDULE.  " &
                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString

                    ' MsgBox is modal. The calling thread waits here until someone closes the box,
                    ' and only then is the exception thrown.
                    MsgBox(msg)
                    ' The new exception carries the original message and stack trace only as text.
                    ' The caught exception is not set as InnerException, so callers cannot see its
                    ' type.
                    Throw New ApplicationException(msg)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from a 194-character record string. Characters outside the
            ''' current ANSI code page are replaced during conversion and do not come back
            ''' unchanged.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim NumBytes As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as one byte per character plus a terminating
                    ' zero, and PtrToStructure below reads the full structure size from this
                    ' buffer, so str is expected to carry the whole 194-character record. A
                    ' Nothing string gives IntPtr.Zero here.
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NumBytes)))
                    Dim itm = Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType())
                    ' PtrToStructure returns Nothing for IntPtr.Zero, and that becomes a default
                    ' HPStruct with every Char array left as Nothing. Otherwise the unboxed copy
                    ' is returned and Me is left unchanged.
                    Dim returnVal As HPStruct = If(itm Is Nothing, New HPStruct, CType(itm, HPStruct))
                    ' FreeHGlobal treats IntPtr.Zero as a no-op, so the Nothing-string path needs
                    ' no separate branch.
                    Runtime.InteropServices.Marshal.FreeHGlobal(buffer)

                    Return returnVal
                Catch ex As Exception
                    Dim msg As String = "Error in Internal FromString.  " &
                        "Class>PERPAY and structure>M_EVAL_SCHEDULE.  " &
                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString

                    MsgBox(msg)
                    Throw New ApplicationException(msg)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' myLen is used only when byteArray is Nothing.
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' Nothing input gives myLen spaces rather than an empty string, so callers
                        ' still get a value of fixed width.
                        Return New String(CChar(Space(1)), myLen)
                    End If

                    Dim strB As New System.Text.StringBuilder

                    Dim item As Byte
                    For Each item In byteArray
                        ' Chr maps 0-127 straight to ASCII and 128-255 through the current ANSI
                        ' code page. FromString applies the same ANSI conversion, so a record
                        ' reads back as written only when both sides run under the same code page.
                        strB.Append(Chr(item))
                    Next

                    Return strB.ToString()
                Catch ex As Exception
                    Dim msg As String = "Error in ByteArrayToString.  " &
                        "Class>PERPAY and structure>M_EVAL_SCHEDULE.  " &
                        "message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString

                    MsgBox(msg)
                    Throw New ApplicationException(msg)
                End Try
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian, two bytes per character, so a
                    ' 194-character record gives 388 bytes. This is not the inverse of
                    ' ByteArrayToString, which turns one byte into one character.
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which is reported
                    ' and rethrown below.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    Dim msg As String = "Error in StringToByteArray.  " &
                        "Class>PERPAY and structure>M_EVAL_SCHEDULE.  " &
                        "message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString

                    MsgBox(msg)
                    Throw New ApplicationException(msg)
                End Try
            End Function
        End Structure
    End Structure
End Class
