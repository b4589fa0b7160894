' Lays out one D_DED_HISTORY record as a fixed 394-byte ANSI character record and converts it to
' and from a string of that length. AsString copies the structure into an unmanaged buffer, copies
' that buffer into a byte array, and hands it to ByteArrayToString, which turns each byte into one
' character. FromString goes the other way: it writes the string out as ANSI bytes and rebuilds a
' new structure from them with PtrToStructure. The field order and the SizeConst widths together
' fix every offset, so both directions depend on them staying the same. Each method shows any
' error in a message box and then throws an ApplicationException that carries the original message
' and stack trace as text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class PERPAY

    Partial Public Structure D_DED_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' With Sequential layout and CharSet.Ansi, each Char marshals as one byte and no padding
        ''' falls between the char arrays. Each field's offset is therefore the sum of the widths
        ''' before it: PdhSsn starts at 3, PdhWrNo at 12 and PdhSeq at 68, and the widths add up to
        ''' 394.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct '394 bytes
            ''' <summary>
            ''' Each ByValArray SizeConst is the field's fixed width in the record, so changing any
            ''' one of them shifts every later field and the total size.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PdhDiSsn() As Char '3 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdhSsn() As Char '9 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhWrNo() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhDatePaid() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhDatePerStart() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhDatePerEnd() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhDateChanged() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhAuditTime() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhOperId() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSeq() As Char '2 bytes
            ''' <summary>
            ''' The _1 to _6 suffixes repeat the same per-slot fields six times, and each group is
            ''' stored as a contiguous run. For example, the schedules take offsets 70 to 81 and the
            ''' codes take offsets 82 to 105.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhDedSched_1() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhDedSched_2() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhDedSched_3() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhDedSched_4() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhDedSched_5() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhDedSched_6() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdhDedCode_1() As Char '4 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdhDedCode_2() As Char '4 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdhDedCode_3() As Char '4 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdhDedCode_4() As Char '4 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdhDedCode_5() As Char '4 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdhDedCode_6() As Char '4 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpeAmt_1() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpeAmt_2() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpeAmt_3() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpeAmt_4() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpeAmt_5() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpeAmt_6() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprAmt_1() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprAmt_2() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprAmt_3() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprAmt_4() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprAmt_5() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprAmt_6() As Char '8 bytes
            ''' <summary>
            ''' From here the rule, decimal-balance and flag fields are interleaved per slot, using
            ''' 4 bytes per slot. Slot n therefore starts at 202 + 4*(n-1): PdhRule2 is at 206 and
            ''' PdhFlagRfu6 ends at 226.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhRule1() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhDecBal1() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhFlagRfu1() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhRule2() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhDecBal2() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhFlagRfu2() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhRule3() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhDecBal3() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhFlagRfu3() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhRule4() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhDecBal4() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhFlagRfu4() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhRule5() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhDecBal5() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhFlagRfu5() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhRule6() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhDecBal6() As Char '1 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdhFlagRfu6() As Char '1 bytes
            ''' <summary>
            ''' PdhSubj_1 starts at offset 226 and PdhType_1 at 238, with each slot 2 bytes wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSubj_1() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSubj_2() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSubj_3() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSubj_4() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSubj_5() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhSubj_6() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhType_1() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhType_2() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhType_3() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhType_4() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhType_5() As Char '2 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdhType_6() As Char '2 bytes
            ''' <summary>
            ''' The balance amounts occupy offsets 250 to 297, followed by the employee percentages
            ''' at 298 to 345 and the employer percentages at 346 to 393, which closes the 394-byte
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhBalAmt_1() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhBalAmt_2() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhBalAmt_3() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhBalAmt_4() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhBalAmt_5() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhBalAmt_6() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpePct_1() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpePct_2() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpePct_3() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpePct_4() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpePct_5() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmpePct_6() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprPct_1() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprPct_2() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprPct_3() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprPct_4() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprPct_5() As Char '8 bytes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdhEmprPct_6() As Char '8 bytes
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    Dim bytearray() As Byte
                    ' Marshal.SizeOf reports the unmanaged size, which is 394 here, not the
                    ' managed size of the array references.
                    size = Marshal.SizeOf(Me)
                    ' The upper bound size-1 gives exactly size elements, indexed 0 to 393.
                    ReDim bytearray(Marshal.SizeOf(Me) - 1)
                    ' The buffer is freed in the Finally block, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim i As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each char array is written as ANSI bytes at its fixed offset, which puts
                        ' the record into the buffer in declared field order.
                        Marshal.StructureToPtr(Me, i, True)
                        ' After this copy, the managed byte array holds the record, so the
                        ' unmanaged buffer can be freed before the string is built.
                        Marshal.Copy(i, bytearray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    ' ByteArrayToString yields one character per byte, so a full record produces a
                    ' 394-character string.
                    Return ByteArrayToString(bytearray)
                Catch ex As Exception
                    ' The message box runs before the rethrow, so the user sees the error even if
                    ' a caller catches the exception. The new exception keeps only the text of the
                    ' original, not the exception object itself.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure built from str and leaves Me unchanged; Me serves only for
            ''' its size and type. StringToHGlobalAnsi writes str in the system ANSI code page plus
            ''' a terminating null. PtrToStructure then reads Marshal.SizeOf bytes from that buffer,
            ''' so a shorter str is first padded with spaces to the full 394-character record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer
                    size = Marshal.SizeOf(Me)
                    ' The If expression keeps PadRight from being called on Nothing and passes
                    ' Nothing through unchanged. PadRight only lengthens, so a string longer than
                    ' 394 characters is not cut; PtrToStructure still reads just its first 394
                    ' bytes.
                    Dim i As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Each field gets a new Char array filled from its offset. For example, bytes
                    ' 3 to 11 of the buffer become PdhSsn, and bytes 12 to 19 become PdhWrNo.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), QDBIStruct)
                    Dim dataRtnClass As QDBIStruct = result
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' returned structure does not depend on the freed buffer.
                    Marshal.FreeHGlobal(i)
                    Return dataRtnClass
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds the string that AsString returns and keeps it the same length as the byte
            ''' array by appending one Chr result per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' recLen comes from the shared sQDBIInt instance and is used only for the
                    ' Nothing case below.
                    Dim recLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a full-length string of spaces, which is 394
                        ' characters when sQDBIInt is this layout, rather than an empty string.
                        Return New String(CChar(Space(1)), recLen)
                    End If
                    Dim stringBuilder As New StringBuilder()
                    ' An empty array skips the loop and returns an empty string.
                    For Each byteAsInt As Byte In byteArray
                        stringBuilder.Append(Chr(byteAsInt))
                    Next
                    Return stringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encoding.Unicode writes two bytes per character, little-endian. A 394-character
            ''' record string therefore becomes 788 bytes, twice the length that ByteArrayToString
            ''' turns back into one character per byte.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' The conversion is passed directly to GetBytes, so a Nothing str goes into
                    ' the Catch path and is reported like the other errors.
                    Return Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
