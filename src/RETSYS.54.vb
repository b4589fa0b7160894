' Converts M_RCA_GLOBAL's fixed-width QDBIStruct record to and from a flat string by marshaling it
' through unmanaged memory. AsString copies the structure's marshaled bytes into a buffer and
' turns each byte into one character. FromString pads a string to the record length, copies it out
' as ANSI and reads a new structure back from that buffer. Field order and each SizeConst fix the
' byte offsets, so every field occupies its own fixed slice of the string. On failure, every
' helper shows a message box and then rethrows as ApplicationException.
Imports LorroZo.TELTANORNetShared
Imports System.Data.SqlClient
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Partial Public Class RETSYS

    Partial Public Structure M_RCA_GLOBAL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with no byte-order mark, two bytes per character, so
            ''' "AB" becomes four bytes; a Nothing argument makes GetBytes throw, which is reported
            ''' and rethrown below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fields are laid out in declaration order, each a fixed run of characters set by its
        ''' SizeConst, and the sizes sum to 177; reordering, resizing or inserting a field shifts
        ''' every later offset in the string form.
        ''' </summary>
        Private Structure QDBIStruct

#Region " Members"
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend MrgDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgStrsEmployerNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgPersEmployerNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgPersOfficeCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgRegPersCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgModPersCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgPersCcRfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgPersCcRfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsOvertimeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrgStripPers() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrgStripStrs() As Char
            ''' <summary>
            ''' The numbered fields are separate two-character members placed back to back rather
            ''' than one array, so _1 to _6 take twelve consecutive characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgWscMo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgWscDa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgWscHr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrgSubHoursDay() As Char
            ''' <summary>
            ''' MrgCommentType_1 to _10 and then MrgCommentFlag_1 to _10 each take two characters,
            ''' forty characters together.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MrgPersEmployerId() As Char
            ''' <summary>
            ''' MrgRfu takes 26 characters and the three audit fields take 8 each, so the record
            ''' ends at character 177.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=26)> Friend MrgRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrgAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrgAuditTime() As Char
#End Region

#Region " Internals"

            ''' <summary>
            ''' Marshals a copy of this record into an unmanaged buffer, copies the buffer into a
            ''' byte array and maps each byte to one character, so the result has one character per
            ''' marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) measures the unmanaged layout given by the MarshalAs
                    ' attributes, not the managed size of the array references.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is released in the Finally, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record parsed from str and leaves this instance unchanged. A shorter
            ''' str is first padded with spaces to the record length, because PtrToStructure reads
            ''' the full marshaled size from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' PadRight counts characters, and StringToHGlobalAnsi writes each one as an
                    ' ANSI byte plus a terminating zero, so a padded string fills at least the
                    ' whole record. For example "ABC" becomes ABC followed by 174 spaces, so
                    ' MrgDiNo gets A, B and C and every other field is all spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads only the marshaled size from ptr, so any characters
                    ' past the record length are ignored.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' ptr is freed only after PtrToStructure has copied the bytes into result,
                    ' whose arrays are newly allocated.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, which maps values above 127 through the
            ''' current ANSI code page. For a Nothing array it instead returns spaces, as many as
            ''' the marshaled length of the shared sQDBIInt instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s &= Chr(b).ToString
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct's StringToByteArray, two bytes per
            ''' character, so the result is twice as long as str.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

    End Structure    'Group Global

End Class    'RETSYS
