' Defines two marshalling layouts nested in D_MESSAGE_HDR, each converting between a structure and
' a flat string with one character per byte. QDBIStruct.AsString copies the structure into
' unmanaged memory with StructureToPtr, reads the bytes back and maps each to a character. Each
' FromString does the reverse: it writes an ANSI copy of the string to unmanaged memory and reads
' a new structure from it with PtrToStructure. HPStruct is declared Partial and here adds only
' these conversion helpers, while QDBIStruct spells out its fields as fixed-width ANSI character
' arrays totalling 214 bytes.
Option Strict On
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL
    Partial Public Structure D_MESSAGE_HDR

#Region " mpe "
        Partial Private Structure HPStruct
            ''' <summary>
            ''' A shorter str is first padded with spaces to Marshal.SizeOf(HPStruct) characters.
            ''' PtrToStructure reads that many bytes from the ANSI copy no matter how long str is.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' Me is used only for its type; SizeOf gives the fixed byte length of the
                    ' layout, which is the length the input is padded to.
                    Dim sSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the text to the system ANSI code page and adds
                    ' a terminating null.
                    Dim stPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sSize))) 'This is a Char*
                    ' PtrToStructure builds a new HPStruct from that memory; the instance this is
                    ' called on is left unchanged.
                    Dim stNew As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(stPtr, Me.GetType), HPStruct)
                    ' The unmanaged copy is freed only after its bytes are in stNew, so the
                    ' returned value does not depend on it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(stPtr)
                    Return stNew
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sSize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of the HP layout's size rather than an
                    ' empty string.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), sSize)
                    Dim sb As New Text.StringBuilder
                    Dim bData As Byte
                    ' Each byte becomes exactly one character through Chr, so the result has as
                    ' many characters as the array has bytes.
                    For Each bData In byteArray
                        sb.Append(Chr(bData))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with two bytes per character
                    ' and no byte-order mark, so "AB" becomes 4 bytes. This differs from the
                    ' one-byte-per-character form ByteArrayToString reads.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' Return the array.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#Region " qdbi "
        ''' <summary>
        ''' Sequential layout with CharSet.Ansi marshals each Char as one byte in declaration order,
        ''' so each trailing comment gives the field's width, type and byte offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each offset is the previous offset plus its width: MsgTo starts at 2, KeyRfu at 32,
            ''' and so on up to Subject at 164, ending at 164 + 50 = 214.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecType() As Char '2	X	0
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MsgTo() As Char '30	X	2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend KeyRfu() As Char '8	X	32
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Sender() As Char '30	X	40
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend MessageId() As Char '18	X	70
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char '8	X	88
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char '8	X	96
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char '8	X	104
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StartDate() As Char '8	X	112
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StartTime() As Char '8	X	120
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndDate() As Char '8	X	128
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndTime() As Char '8	X	136
            ''' <summary>
            ''' The four one-character flags fill bytes 144 through 147, directly before Flags16.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char '1	X	144
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ForceReadFlag() As Char '1	X	145
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UrgentFlag() As Char '1	X	146
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReadByUserFlag() As Char '1	X	147
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Flags16() As Char '16	X	148
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Subject() As Char '50	X	164
            '<length=214>
            Friend Function AsString() As String
                Try
                    ' For this layout both intSize and the array length come out as 214.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim arrRawData(0 To Marshal.SizeOf(Me) - 1) As Byte

                    ' allocate unmanaged memory for the struct data
                    Dim intPtr As IntPtr = Marshal.AllocHGlobal(intSize)

                    ' Copy the struct to unmanaged memory.
                    Try
                        ' Each ByValArray field is written inline at its offset, giving the flat
                        ' record image.
                        Marshal.StructureToPtr(Me, intPtr, True)
                        ' The whole record is copied into arrRawData before the Finally block
                        ' releases the unmanaged memory.
                        Marshal.Copy(intPtr, arrRawData, 0, intSize)

                        ' free the allocated memory
                    Finally
                        ' Runs whether or not marshalling fails, so the block from AllocHGlobal is
                        ' released on every path.
                        Marshal.FreeHGlobal(intPtr)
                    End Try

                    'return String
                    Return ByteArrayToString(arrRawData)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A shorter str is first padded with spaces to 214 characters, because PtrToStructure
            ''' reads the full record from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sSize As Integer = Marshal.SizeOf(Me)
                    Dim stPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sSize))) 'This is a Char*
                    ' Only the first 214 bytes are read, so characters beyond that in a longer
                    ' string are ignored.
                    Dim stNew As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(stPtr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(stPtr)
                    Return stNew
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array gives 214 spaces, a blank QDBI record.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), sSize)
                    Dim sb As New Text.StringBuilder
                    Dim bData As Byte
                    For Each bData In byteArray
                        sb.Append(Chr(bData))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' As in HPStruct, this gives two bytes per character, so a 214-character
                    ' record becomes 428 bytes, not the 214 that AsString produced it from.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' Return the array.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure
End Class
