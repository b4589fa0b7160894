' Converts records between fixed-width text and two marshalled layouts, HPStruct and QDBIStruct,
' both nested in D_PROGRAM. Each layout is a sequential structure of Char arrays whose widths are
' fixed by MarshalAs. With one ANSI byte per character, the marshalled size is the record length:
' 72 for HP and 82 for QDBI. AsString marshals an instance to unmanaged memory, copies the bytes
' out and turns each byte into one character. FromString works the other way, padding the text and
' reading a new structure from an ANSI copy of it. Every method shows any failure in a message box
' and then throws an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Public Structure D_PROGRAM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' HP record layout of 72 bytes. In declaration order the field widths are 2, 2, 8, 30, 16,
        ''' 1, 1, 4, 4 and 4. Sequential layout keeps them at byte offsets 0, 2, 4, 12, 42, 58, 59,
        ''' 60, 64 and 68.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst sets the width a field takes in the record, whatever the array's managed
            ''' length. Changing one width shifts every later field and the total size.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend McpgSystemId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend McpgSysId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McpgProg() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend McpgDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend McpgJcwName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend McpgAutoSetFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend McpgFlagRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend McpgAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend McpgAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend McpgAuditTime() As Char
            ''' <summary>
            ''' Returns the record as text with one character per marshalled byte, so an HP instance
            ''' gives a 72-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size comes from the marshalled layout rather than from the managed
                    ' arrays, so it stays 72 whatever the arrays hold.
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        ' Marshalling writes each Char array as SizeConst ANSI bytes into the
                        ' unmanaged block, laid out at the offsets above.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myPtr, True)
                        ' The whole block is copied so that Buffer holds the record exactly as
                        ' laid out in memory.
                        System.Runtime.InteropServices.Marshal.Copy(myPtr, Buffer, 0, mySize)
                    Finally
                        ' Freeing the block in Finally releases it even when marshalling or the
                        ' copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    End Try
                    ' Buffer is never Nothing here, so ByteArrayToString always takes its per-byte
                    ' branch.
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    ' The error is shown to the user before it is rethrown. Callers receive an
                    ' ApplicationException, so the original exception type is lost, but its
                    ' message and stack trace travel in the new message.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Me only supplies the type; it is not changed, and the parsed record is returned. str
            ''' is converted to ANSI and, if shorter than the record length, first padded with
            ''' spaces to it, because PtrToStructure reads the full structure size from that buffer.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A str longer than the record is not cut. PtrToStructure reads only the first
                    ' mySize bytes, so any characters past position 72 are ignored.
                    Dim myPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' Me.GetType() is HPStruct, so a new structure is filled from the buffer's
                    ' bytes at the layout's offsets. For example, characters 5 to 12 of str become
                    ' McpgProg.
                    Dim oSkill As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myPtr, Me.GetType()), HPStruct)
                    ' The unmanaged copy is no longer needed once the structure has been read from
                    ' it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    FromString = oSkill
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns marshalled bytes back into text, one character per byte, so the result length
            ''' equals the array length. It is Shared, so it reads no instance fields.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' For a Nothing array it returns a string of spaces as long as the marshalled
                    ' size of sHPInt.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), iSize)
                    Else
                        Dim sTmp As String = ""
                        For Each myByte As Byte In byteArray
                            ' Chr keeps bytes 0 to 127 as the same ASCII characters and maps
                            ' higher bytes through the system ANSI code page, matching the ANSI
                            ' bytes that marshalling produced. With 72 bytes the loop builds 72
                            ' characters.
                            sTmp += Chr(myByte).ToString
                        Next myByte
                        ByteArrayToString = sTmp
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian bytes, two per character, with no
            ''' byte-order mark from GetBytes. For example, "AB" gives 41 00 42 00. This differs
            ''' from the one-byte ANSI form that FromString marshals.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'HP
        ''' <summary>
        ''' QDBI record layout of 82 bytes. It has no McpgSysId field and widens the three audit
        ''' fields from 4 to 8 characters. Its offsets are 0, 2, 10, 40, 56, 57, 58, 66 and 74.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend McpgSystemId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McpgProg() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend McpgDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend McpgJcwName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend McpgAutoSetFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend McpgFlagRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McpgAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McpgAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McpgAuditTime() As Char
            ''' <summary>
            ''' Follows the same steps as HPStruct.AsString but produces an 82-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myPtr, Buffer, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    End Try
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A shorter str is first padded with spaces to 82 characters, since the whole QDBI
            ''' structure is read from the ANSI buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Nothing is passed through unpadded; a non-empty str shorter than 82
                    ' characters gains trailing spaces first.
                    Dim myPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' The result is a new QDBIStruct read from the first 82 bytes of the buffer.
                    Dim oSkill As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myPtr, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    FromString = oSkill
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Matches the HP helper except that a Nothing array is sized from sQDBIInt instead of
            ''' sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), iSize)
                    Else
                        Dim sTmp As String = ""
                        For Each myByte As Byte In byteArray
                            sTmp += Chr(myByte).ToString
                        Next myByte
                        ByteArrayToString = sTmp
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character, like the HP version.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'QDBI
    End Structure 'D_PROGRAM
End Class
