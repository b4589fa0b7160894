' Converts one fixed-width record between a marshaled byte layout and a .NET string, with one
' character per record byte. QDBIStruct declares the layout as a sequence of fixed-length ANSI
' character arrays. AsString marshals an instance to unmanaged memory, copies the bytes out and
' passes them to ByteArrayToString. FromString goes the other way: it writes a string into an ANSI
' buffer and reads the structure back from it. Each method shows a message box on any exception
' and then throws an ApplicationException whose message holds the original message and stack trace
' text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.Shared
Imports System.Runtime.InteropServices


Partial Public Class GLDSYS
    Partial Public Structure M_FLDREL_HEADER : Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Sequential layout with CharSet.Ansi marshals each Char as one byte in declaration order,
        ''' and every field is byte-sized, so no padding is added. The record is 196 bytes:
        ''' 12+30+4+1+1 = 48, plus six 4-byte fields (72), plus one hundred 1-byte fields (172),
        ''' plus three 8-byte fields (196). Changing any SizeConst or the field order shifts every
        ''' later offset and changes the string length that AsString returns and FromString expects.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
     Private Structure QDBIStruct
            ''' <summary>
            ''' This field occupies bytes 0 to 11. The 30-byte field that follows covers 12 to 41,
            ''' the 4-byte field covers 42 to 45, and the two 1-byte fields sit at 46 and 47.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> Friend FldrelHId() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend FldrelHName() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFy() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHRuleType() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHEnabledFlag() As Char
            ''' <summary>
            ''' Six 4-byte slots begin here, at offset 48 for _1 and ending at offset 71 for _6.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFieldId_1() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFieldId_2() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFieldId_3() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFieldId_4() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFieldId_5() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend FldrelHFieldId_6() As Char
            ''' <summary>
            ''' One hundred 1-byte slots begin here. _1 is at offset 72 and each later slot is one
            ''' byte further on, so _n sits at 71+n and _100 is at offset 171.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_1() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_2() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_3() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_4() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_5() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_6() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_7() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_8() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_9() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_10() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_11() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_12() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_13() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_14() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_15() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_16() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_17() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_18() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_19() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_20() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_21() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_22() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_23() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_24() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_25() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_26() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_27() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_28() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_29() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_30() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_31() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_32() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_33() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_34() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_35() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_36() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_37() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_38() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_39() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_40() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_41() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_42() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_43() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_44() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_45() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_46() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_47() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_48() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_49() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_50() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_51() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_52() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_53() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_54() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_55() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_56() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_57() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_58() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_59() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_60() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_61() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_62() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_63() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_64() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_65() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_66() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_67() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_68() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_69() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_70() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_71() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_72() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_73() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_74() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_75() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_76() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_77() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_78() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_79() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_80() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_81() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_82() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_83() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_84() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_85() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_86() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_87() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_88() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_89() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_90() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_91() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_92() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_93() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_94() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_95() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_96() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_97() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_98() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_99() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend FldrelHDist_100() As Char
            ''' <summary>
            ''' The last three 8-byte fields begin at offsets 172, 180 and 188, so the record ends
            ''' at byte 195.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend FldrelHAuditDate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend FldrelHAuditId() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend FldrelHAuditTime() As Char
            ''' <summary>
            ''' Returns the record as a 196-character string, one character per marshaled byte. The
            ''' string's positions match the byte offsets of the fields, so a caller can slice it by
            ''' offset.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf on the instance gives the unmanaged size (196), not the
                    ' managed size of the structure with its array references. The buffer and the
                    ' byte array are both sized from it.
                    Dim iLength As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLength)
                    Try
                    ' Writes each character array into the buffer as ANSI bytes at its declared
                    ' offset.
                    Marshal.StructureToPtr(Me, ptr, True)
                    ' Copies exactly iLength bytes, so arr holds the whole record and nothing
                    ' beyond it.
                    Marshal.Copy(ptr, arr, 0, iLength)
                    Finally
                    ' The buffer is freed after the copy, or if marshaling fails, since arr is the only copy kept.
                    Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The bytes become characters one at a time, so the result has the same length
                    ' as the record.
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' The message box is shown before the throw, so a failure always produces a
                    ' dialog as well as an ApplicationException. Callers see the
                    ' ApplicationException type, not the original exception type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new QDBIStruct from a string laid out like AsString's output. The current
            ''' instance is used only for its size and type and is not changed, so callers must use
            ''' the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' iLength is 196 here, the number of bytes PtrToStructure will read.
                    Dim iLength As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes str as one ANSI byte per character plus a
                    ' terminating null. PtrToStructure then reads a full record's worth of bytes
                    ' from that buffer, so a shorter str is first padded with spaces to as many
                    ' characters as the record has bytes.
                    Dim iPtr1 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLength)))
                    ' Reads the first iLength bytes of the buffer into a new structure, so each
                    ' field receives the characters at its offsets. For example, str(0) to str(11)
                    ' fill the 12-byte field and str(72) fills the first 1-byte slot. Characters
                    ' past position 195 are never read.
                    Dim temp As QDBIStruct = CType(Marshal.PtrToStructure(iPtr1, Me.GetType), QDBIStruct)
                    ' The ANSI buffer is released once the structure has been read, since temp no
                    ' longer depends on it.
                    Marshal.FreeHGlobal(iPtr1)
                    Return temp
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr. For example, bytes 65 and 66 give "AB",
            ''' and bytes below 128 keep their value as the character code. The output length equals
            ''' the array length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size used here comes from sQDBIInt. It only matters for a Nothing array,
                    ' where it sets the length of the all-space string.
                    Dim iLength As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array still yields a full-length record of spaces rather than
                        ' an empty string. A blank record therefore keeps every field offset valid
                        ' for later slicing or FromString.
                        ByteArrayToString = New String(CChar(Space(1)), iLength)
                    Else
                        Dim strBldr As New System.Text.StringBuilder()
                        Dim b As Byte
                        For Each b In byteArray
                            strBldr.Append(Chr(b))
                        Next b
                        ' Only this branch returns through Return. The Nothing branch returns
                        ' through the function-name assignment above.
                        Return strBldr.ToString
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives two little-endian bytes per character, so "AB" becomes the
            ''' four bytes 65, 0, 66, 0. That is twice the one-byte-per-character layout that
            ''' FromString and AsString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    ' Same pattern as the other methods: a dialog is shown, then an
                    ' ApplicationException carrying the original message and stack trace is
                    ' thrown.
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure
End Class
