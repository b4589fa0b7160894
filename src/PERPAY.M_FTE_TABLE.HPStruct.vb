Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    ''' <summary>
    ''' The M_FTE_TABLE structure is used to represent a record from the Full Time Equivalency table data file.
    ''' </summary>
    Partial Public Structure M_FTE_TABLE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fields are laid out in declaration order with one byte per Char, so this record is 2 + 2
        ''' + 60 × 4 + 3 × 4 = 256 bytes. Reordering or resizing any field moves every field after
        ''' it.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Full Time Equivalency Table code
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FteDiNo() As Char


            ''' <summary>
            ''' Amendment code
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FteCode() As Char


            ''' <summary>
            '''level information
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_1() As Char
            ''' <summary>
            ''' FteFromPer_2 starts at byte 8. Slot n of the from-periods starts at 4 + (n − 1) × 4,
            ''' and M_FTE_TABLE.AsString fills slot n from FteFromPer(n − 1) with VarToCOMP3 and the
            ''' arguments 3, 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_10() As Char
            ''' <summary>
            ''' FteFromPer_11 starts at byte 44 (4 + 10 × 4) and receives FteFromPer(10), so a
            ''' slot's name is always one more than its array index.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_19() As Char
            ''' <summary>
            ''' FteFromPer_20 covers bytes 80 to 83 and receives FteFromPer(19), the highest index
            ''' the constructor's ReDim creates.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteFromPer_20() As Char
            ''' <summary>
            ''' The twenty to-period fields start at byte 84 (4 + 20 × 4).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_1() As Char
            ''' <summary>
            ''' FteToPer_2 starts at byte 88. Slot n of the to-periods starts at 84 + (n − 1) × 4,
            ''' so FteToPer_20 sits at bytes 160 to 163.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_19() As Char
            ''' <summary>
            ''' FteToPer_20 takes FteToPer(19). The to-period slots must keep the same order as the
            ''' from-period slots, or a from-period and its to-period no longer share a slot number.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteToPer_20() As Char
            ''' <summary>
            ''' The allowed amounts start at byte 164 (84 + 20 × 4).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_1() As Char
            ''' <summary>
            ''' FteAllowed_2 starts at byte 168. Slot n starts at 164 + (n − 1) × 4, so
            ''' FteAllowed_20 covers bytes 240 to 243, just before the audit id.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_19() As Char
            ''' <summary>
            ''' FteAllowed_20 is the last of the sixty 4-byte numeric slots (3 × 20), which together
            ''' take 240 of the 256 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAllowed_20() As Char
            ''' <summary>
            ''' The audit fields sit at bytes 244, 248 and 252, each 4 bytes, and end the record at
            ''' 256.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAuditId() As Char


            ''' <summary>
            ''' FteAuditDate occupies bytes 248 to 251, and the COMP3 path of M_FTE_TABLE.AsString
            ''' fills it with VBDateToCOMP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAuditDate() As Char

            ''' <summary>
            ''' FteAuditTime covers bytes 252 to 255. M_FTE_TABLE.AsString writes these fields
            ''' through the Shared sHPInt, so each conversion overwrites the values left by the one
            ''' before it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteAuditTime() As Char
            ''' <summary>
            ''' convert the structure to a string
            ''' </summary>
            Friend Function AsString() As String
                ' One Try covers sizing, marshaling and conversion, so a failure in any of these
                ' steps reaches the same Catch.
                Try
                    Dim iStructSize As Integer

                    ' Marshal.SizeOf measures the marshaled layout, not the managed object. From
                    ' the SizeConst values above it gives 256.
                    iStructSize = Marshal.SizeOf(Me)
                    ' An upper bound of SizeOf − 1 gives exactly SizeOf elements: a bound of 255
                    ' gives 256 bytes, the same count that is copied below.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal takes a block outside the managed heap that is sized to the
                    ' whole record. It is not released automatically, which is why the Finally
                    ' below frees it.
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        ' StructureToPtr writes each Char array as SizeConst bytes in declaration
                        ' order, converting the characters through the ANSI code page.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        ' The bytes must be copied out before FreeHGlobal releases the unmanaged
                        ' block.
                        Marshal.Copy(Ptr, byteArray, 0, iStructSize)
                    Finally
                        ' Because this is in Finally, the block is freed whether or not the copy
                        ' succeeded, before control reaches the outer Catch.
                        Marshal.FreeHGlobal(Ptr)
                    End Try

                    ' ByteArrayToString reads only the managed copy, so it runs after the
                    ' unmanaged block has been released.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The message box blocks until the user dismisses it, and only then is the
                    ' exception raised.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only the text of the original message and stack
                    ' trace. The original exception is not attached, so callers cannot catch it by
                    ' its type.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' convert a string to an array of bytes then to this structure
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' The Catch below covers the measuring, the ANSI copy and the marshaling back into
                ' a structure.
                Try
                    Marshal.SizeOf(Me)
                    ' PtrToStructure reads the whole 256-byte record from this buffer, so a shorter
                    ' input is first padded with spaces to one full record.
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' The result is a new structure, and the instance this is called on is left
                    ' unchanged.
                    Dim retObj As Object = Marshal.PtrToStructure(Ptr, Me.GetType())
                    ' PtrToStructure returns a boxed Object, and CType unboxes it into an HPStruct
                    ' value.
                    Dim Rtn As HPStruct = CType(retObj, HPStruct)
                    ' PtrToStructure has already copied the data into managed fields, so the
                    ' buffer can be freed before returning.
                    Marshal.FreeHGlobal(Ptr)
                    ' For a 256-character input in a single-byte code page, each field of the
                    ' returned value holds the characters at its offsets. For example, FteCode
                    ' holds characters 2 and 3, and FteAuditId holds characters 244 to 247.
                    Return Rtn
                Catch ex As Exception
                    ' The text names FromString, so a failure here can be told apart from an
                    ' AsString failure of this layout.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' convert An Array Of Bytes To a string
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' The Catch covers both the size measurement and the loop.
                Try
                    ' The blank length comes from Marshal.SizeOf(sHPInt), not from the array
                    ' passed in.
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    ' Only Nothing takes this branch. An empty array goes to the loop and returns
                    ' an empty string, not a blank record.
                    If byteArray Is Nothing Then
                        ' With no bytes, a record of spaces is returned, so callers still receive
                        ' a full-width string.
                        Return New String(CChar(Space(1)), iSize)
                    Else
                        ' The StringBuilder grows as characters are appended, and no capacity is
                        ' set in advance.
                        Dim sbMessage As New System.Text.StringBuilder
                        ' The loop keeps the byte order, so character k is byte k. For example,
                        ' characters 4 to 7 are the bytes of FteFromPer_1.
                        For Each singleByte As Byte In byteArray
                            ' Each byte becomes exactly one character, so the string is as long as
                            ' the byte array, which is 256 characters for this record.
                            sbMessage.Append(Chr(singleByte))
                        Next
                        ' A byte of 65 becomes "A". Bytes above 127 map through the current ANSI
                        ' code page, so the resulting text depends on the machine's settings.
                        Return sbMessage.ToString
                    End If
                Catch ex As Exception
                    ' The text names ByteArrayToString, the same wording that QDBIStruct's version
                    ' of this function uses apart from the structure name.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' convert A string To a byte array
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' The encoder is a local, created on each call, so nothing is kept between calls.
                Dim enc As System.Text.UnicodeEncoding

                Try
                    ' UnicodeEncoding with no arguments is little-endian, and GetBytes adds no
                    ' byte order mark. For example, "AB" gives the bytes 65, 0, 66, 0.
                    enc = New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes two bytes per character, so a 256-character record
                    ' gives 512 bytes. This is not the inverse of ByteArrayToString.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' Reaching this Catch requires GetBytes to throw, for example when str is
                    ' Nothing.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This layout uses wider fields: 3 + 2 + 60 × 8 + 3 × 8 = 509 bytes. The to-periods
            ''' start at byte 165, the allowed amounts at 325, and the audit fields at 485, 493 and
            ''' 501.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FteDiNo() As Char
            ''' <summary>
            ''' FteCode occupies bytes 3 and 4, the same 2-byte width as in HPStruct, but one byte
            ''' later because FteDiNo is 3 wide here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FteCode() As Char
            ''' <summary>
            ''' FteFromPer_1 covers bytes 5 to 12. Slot n starts at 5 + (n − 1) × 8, twice the
            ''' HPStruct width, and M_FTE_TABLE.AsString fills it with VarToQDBISignedNum.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_19() As Char
            ''' <summary>
            ''' FteFromPer_20 starts at 5 + 19 × 8 = 157 and ends at byte 164, just before the first
            ''' to-period.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteFromPer_20() As Char
            ''' <summary>
            ''' Slot n of the to-periods starts at 165 + (n − 1) × 8, and each slot receives
            ''' FteToPer(n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_19() As Char
            ''' <summary>
            ''' FteToPer_20 starts at 165 + 19 × 8 = 317 and ends at 324.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteToPer_20() As Char
            ''' <summary>
            ''' Slot n of the allowed amounts starts at 325 + (n − 1) × 8, and each slot receives
            ''' FteAllowed(n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_19() As Char
            ''' <summary>
            ''' FteAllowed_20 starts at 325 + 19 × 8 = 477 and ends at 484.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAllowed_20() As Char
            ''' <summary>
            ''' FteAuditId is 8 wide, and M_FTE_TABLE.AsString pads the id to 8 characters before
            ''' VBStrToHPStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAuditId() As Char
            ''' <summary>
            ''' FteAuditDate is filled by VBDateToHPUnsignedNum and takes 8 bytes here, against 4 in
            ''' HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAuditDate() As Char
            ''' <summary>
            ''' FteAuditTime covers bytes 501 to 508, so the record's last index is 508 and its
            ''' length is 509.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteAuditTime() As Char

            ''' <summary>
            ''' convert the structure to a string
            ''' </summary>
            Friend Function AsString() As String
                ' This function repeats HPStruct.AsString step for step, and only the measured
                ' size differs.
                Try
                    Dim iStructSize As Integer

                    ' SizeOf gives 509 here, from the SizeConst values of this structure.
                    iStructSize = Marshal.SizeOf(Me)
                    ' The bound 508 gives 509 elements, one per marshaled byte.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is sized to the QDBI record, which is larger than the 256 bytes of
                    ' HPStruct.
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        ' Fields are written in declaration order, so the three-byte FteDiNo comes
                        ' first.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        ' The copy must finish before the Finally releases the block.
                        Marshal.Copy(Ptr, byteArray, 0, iStructSize)
                    Finally
                        ' The ByteArrayToString called next is QDBIStruct's own. For Nothing it
                        ' returns Marshal.SizeOf(sQDBIInt) spaces, which is 509.
                        Marshal.FreeHGlobal(Ptr)
                    End Try

                    ' One character per byte gives a 509-character string for this layout.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The text names M_FTE_TABLE here as well, so the message alone does not tell
                    ' the two layouts apart.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the other functions of this code, the new exception keeps only the
                    ' text of the original message and stack trace.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_FTE_TABLE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
