' Converts a fixed-width receipt group detail record between its marshaled layout and a string
' with one character per byte. The nested structure holds thirteen fixed-length character fields.
' AsString copies them into unmanaged memory and reads the bytes back as text, and FromString does
' the reverse through an Ansi copy of a string. Each helper shows a failure in a message box and
' then rethrows it as an ApplicationException that carries the original message and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class FASSET
    Partial Public Structure D_RCPT_GRP_DET
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Field order and the SizeConst values define the record image. Fields are laid out in
        ''' declaration order, and under default Ansi marshaling each character takes one byte, so
        ''' the thirteen fields total 75 bytes.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FargRefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FargIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FargReqYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FargReqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FargPoNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FargAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FargAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FargAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FargItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FargGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FargRfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FargQtyAsset() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FargAmount() As Char

            Friend Function AsString() As String
                Try
                    ' The size comes from the marshaled layout, not from the current array
                    ' contents, so the buffer holds the full fixed-width image.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim arr(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The copy must finish before the Finally block frees the buffer, and that
                        ' block releases it whether or not the copy succeeds.
                        Marshal.Copy(ptr, arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is exactly Size
                    ' characters long.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str and leaves this instance unchanged. A
            ''' shorter str is first padded with spaces to a full record image of Marshal.SizeOf
            ''' characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim SizeOf As Integer = Marshal.SizeOf(Me)
                    ' Padding ensures PtrToStructure reads a full image. For example, a
                    ' 10-character string becomes 75 characters with 65 trailing spaces, so the
                    ' later fields come back as spaces. A longer string is not trimmed, but only
                    ' its first SizeOf bytes are read.
                    If str IsNot Nothing AndAlso str.Length < SizeOf Then str = str.PadRight(SizeOf)
                    ' The string is converted to the system Ansi code page, which gives one byte
                    ' per character for single-byte code pages and matches the
                    ' one-character-per-byte layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    ' Me.GetType supplies only the layout, and the result is a separate value, so
                    ' this instance is not altered.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim SizeOf As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a blank record, a string of spaces as long as the
                    ' marshaled size of the shared instance.
                    If byteArray Is Nothing Then Return New String(Space(1), SizeOf)
                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps each byte value to a character, the reverse of the Ansi
                        ' conversion that FromString applies.
                        builder.Append(Chr(CInt(b)))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding produces UTF-16 little-endian bytes, two per character. Its
                    ' output is twice the string length and is not the one-byte-per-character
                    ' image that ByteArrayToString reads.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
