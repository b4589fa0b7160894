Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    ' Filename: D_PI_EMP_MASTER.vb
    ' Purpose:  Maps to MPE database set D-PI-EMP-MASTER (D05 Master file on HP3000).

    ' Description: 
    ' Employee Master.

    Partial Public Structure D_PI_EMP_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ' Structure to contain current record data
        '  HPStruct is used for MPE fields.
        '  QDBIStruct is used for QDBI fields (can handle both MPE and QDBI fields, but more conversion is required for MPE fields).

        ' Employee Master.
        Partial Private Structure HPStruct

            ' Typed structure for MPE fields used here.
            Friend Function AsString() As String

                ' Marshals the struct into unmanaged memory and reads the bytes back. The
                ' result has one character per byte, so its length equals Marshal.SizeOf of
                ' the struct.
                Dim BuildBytes() As Byte
                Dim HPSize As Integer
                Dim HPPtr As IntPtr

                Try

                    ' Used for converting a HPStruct to a string.

                    ' Get size of the HPStruct structure.
                    HPSize = Marshal.SizeOf(Me)

                    ' Allocate a byte array to place struct in.
                    ReDim BuildBytes(Marshal.SizeOf(Me) - 1)

                    ' Allocate unmanaged memory for conversion.
                    HPPtr = Marshal.AllocHGlobal(HPSize)

                    ' Copy the struct to unmanaged memory.
                    Marshal.StructureToPtr(Me, HPPtr, True)
                    ' Copy the unmanaged block to a managed byte array.
                    Marshal.Copy(HPPtr, BuildBytes, 0, HPSize)
                    ' Release the unmanaged memory.
                    Marshal.FreeHGlobal(HPPtr)
                    HPPtr = IntPtr.Zero

                    ' Convert the byte array to a string.
                    Return ByteArrayToString(BuildBytes)

                Catch TheError As Exception
                    If HPPtr <> IntPtr.Zero Then Marshal.FreeHGlobal(HPPtr)
                    ' MsgBox blocks until the user dismisses it. The rethrown
                    ' ApplicationException carries the original message and stack trace only
                    ' as text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Inverse of AsString. StringToHGlobalAnsi goes through the system ANSI code page,
            ''' as Chr does in ByteArrayToString, so a round trip keeps the bytes only when both
            ''' run under the same code page.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Dim tempStruct As HPStruct, TempPtr As IntPtr

                ' PtrToStructure reads the full struct size from the block, so a shorter str is
                ' first padded with spaces to that many ANSI bytes.
                Try

                    Marshal.SizeOf(Me)
                    ' Allocate unmanaged memory for conversion.
                    TempPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' From that memory, build up a new struct.
                    tempStruct = CType(Marshal.PtrToStructure(TempPtr, Me.GetType), HPStruct)
                    ' Release the unmanaged memory.
                    Marshal.FreeHGlobal(TempPtr)
                    Return tempStruct

                Catch TheError As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

            ' Utility function.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim HPRecSize As Integer
                Dim Builder As System.Text.StringBuilder
                Dim b As Byte

                Try

                    ' This size is used only when byteArray is Nothing, to return a blank
                    ' record of the full record width.
                    HPRecSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then

                        ' Space(1) cast to Char is a single space, repeated HPRecSize times.
                        Return New String(CType(Space(1), Char), HPRecSize)
                    Else

                        Builder = New System.Text.StringBuilder

                        ' Chr yields exactly one character per byte. Values above 127 map
                        ' through the current ANSI code page, which is the same page
                        ' StringToHGlobalAnsi uses in FromString.
                        For Each b In byteArray
                            Builder.Append(Chr(b))
                        Next

                        Return Builder.ToString

                    End If

                Catch TheError As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

            ' Utility function.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding writes two bytes per character (UTF-16 little-endian),
                    ' so "AB" becomes 4 bytes. This is not the inverse of ByteArrayToString,
                    ' which reads one byte per character.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)

                Catch TheError As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ' Employee Master.
        Private Structure QDBIStruct

            ''' <summary>
            ''' Each SizeConst fixes a field's width in the record. Char fields marshal as
            ''' single ANSI bytes under the default structure character set, so the widths sum
            ''' to a 78-byte record. Changing one width shifts every later field: DpmSsn starts
            ''' at offset 3 and DpmAuditId at offset 54.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DpmDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DpmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DpmSalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DpmRangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DpmStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DpmRetAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DpmRetPc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DpmRetCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DpmPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DpmPaySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DpmStaDedProfile() As Char
            ''' <summary>
            ''' Rfu fills offsets 40 to 53 and must keep its 14-byte width for the audit fields
            ''' after it to stay aligned.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)>
            Friend Rfu() As Char
            ''' <summary>
            ''' The three audit fields take the last 24 bytes, offsets 54 to 77.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DpmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DpmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DpmAuditTime() As Char

            ' Typed structure for QDBI fields used here.
            Friend Function AsString() As String

                ' Same conversion as HPStruct.AsString. For this 78-byte layout the result is
                ' 78 characters.
                Dim BuildBytes() As Byte
                Dim HPSize As Integer
                Dim HPPtr As IntPtr

                Try

                    ' Used for converting a QDBIStruct to a string.

                    ' Get size of the QDBIStruct structure.
                    HPSize = Marshal.SizeOf(Me)

                    ' Allocate a byte array to place struct in.
                    ReDim BuildBytes(Marshal.SizeOf(Me) - 1)

                    ' Allocate unmanaged memory for conversion.
                    HPPtr = Marshal.AllocHGlobal(HPSize)

                    ' Copy the struct to unmanaged memory.
                    Marshal.StructureToPtr(Me, HPPtr, True)
                    ' Copy the unmanaged block to a managed byte array.
                    Marshal.Copy(HPPtr, BuildBytes, 0, HPSize)
                    ' Release the unmanaged memory.
                    Marshal.FreeHGlobal(HPPtr)
                    HPPtr = IntPtr.Zero

                    ' Convert the byte array to a string.
                    Return ByteArrayToString(BuildBytes)

                Catch TheError As Exception
                    If HPPtr <> IntPtr.Zero Then Marshal.FreeHGlobal(HPPtr)
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same as HPStruct.FromString. Here a shorter str is first padded with spaces to 78
            ''' ANSI bytes, because PtrToStructure reads 78 bytes from the block.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Dim tempStruct As QDBIStruct, TempPtr As IntPtr

                Try

                    Marshal.SizeOf(Me)
                    ' Allocate unmanaged memory for conversion.
                    TempPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' From that memory, build up a new struct.
                    tempStruct = CType(Marshal.PtrToStructure(TempPtr, Me.GetType), QDBIStruct)
                    ' Release the unmanaged memory.
                    Marshal.FreeHGlobal(TempPtr)
                    Return tempStruct

                Catch TheError As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

            ' Utility function.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim QDBIRecSize As Integer
                Dim Builder As System.Text.StringBuilder
                Dim b As Byte

                Try

                    ' Sized from sQDBIInt and used only for the Nothing case, where a string
                    ' of spaces this long is returned.
                    QDBIRecSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then

                        Return New String(CType(Space(1), Char), QDBIRecSize)
                    Else

                        Builder = New System.Text.StringBuilder

                        For Each b In byteArray
                            Builder.Append(Chr(b))
                        Next

                        Return Builder.ToString

                    End If

                Catch TheError As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

            ' Utility function.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' Two bytes per character, as in HPStruct.StringToByteArray, so this does
                    ' not reverse ByteArrayToString.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)

                Catch TheError As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure


End Class
