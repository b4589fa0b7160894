' Converts fixed-width records between .NET structures and flat strings in two layouts, HPStruct
' and the 150-character QDBIStruct. In each layout AsString marshals the structure into unmanaged
' memory, copies those bytes into a managed array and turns each byte into one character.
' FromString goes the other way: it copies a padded ANSI string into unmanaged memory and marshals
' a new structure out of it. ByteArrayToString uses the shared sHPInt or sQDBIInt only to size an
' all-space result. Every failure shows a message box and is then rethrown as an
' ApplicationException that carries the text and stack trace but not the original exception.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PYH_D_WARRANT_CHG_PY : Implements IMasterfileRetriever
#Region "Private Structures"
        Private Partial Structure HPStruct

            ''' <summary>
            ''' Returns the record as one string with one character per marshaled byte, so a
            ''' successful call yields a string exactly Marshal.SizeOf(Me) long; the fields are only
            ''' read from Me.
            ''' </summary>
            Friend Function AsString() As String
                Dim oRetString As String
                Try
                    'create a buffer large enough to hold the struct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' The byte array and the unmanaged block have the same size, so Marshal.Copy
                    ' fills the whole array with nothing left over.
                    Dim buffer As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' allocate a byte array for reading the data from the struct
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
                    ' allocate unmanaged memory to hold the struct
                    ' copy the struct to unmanaged memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy the struct from unmanaged memory to the byte array
                        Marshal.Copy(ptr, buffer, 0, iLen)
                        ' free the unmanaged memory buffer
                    Finally
                        ' Runs even when StructureToPtr or Copy throws, so the unmanaged block is
                        ' released on every path before the outer Catch reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Convert byte array to string
                    oRetString = ByteArrayToString(buffer)
                Catch ex As Exception
                    ' The dialog is modal, so the exception below is raised only after the user
                    ' dismisses it; the new ApplicationException keeps the message and stack trace
                    ' as text only.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' Reached only on success, because every failure leaves through the Throw above.
                Return oRetString
            End Function

            ''' <summary>
            ''' Returns a new value and leaves Me unchanged. A shorter str is first padded with
            ''' spaces to Marshal.SizeOf(Me) characters, because PtrToStructure reads that many bytes
            ''' from the ANSI copy. Characters outside the system ANSI code page are altered by that
            ''' conversion.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim oRetVal As HPStruct
                Try
                    'create a buffer large enough to hold the struct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unpadded; any other str shorter than iLen gets trailing
                    ' spaces, and a longer one is copied whole, of which PtrToStructure reads only
                    ' the first iLen bytes.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim rStruct As HPStruct
                    ' Me is used only for its type, and through it the layout and byte count; its
                    ' field contents play no part in the result.
                    rStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' Freed once PtrToStructure has built rStruct from the block.
                    Marshal.FreeHGlobal(ptr)
                    oRetVal = rStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetVal
            End Function

            ''' <summary>
            ''' Chr maps each byte to a character, and values 128 to 255 go through the current ANSI
            ''' code page, so the output holds one character per input byte; a Nothing array instead
            ''' yields as many spaces as the shared sHPInt marshals to.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim oRetVal As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a single space, so this builds iLen spaces, the same length
                        ' AsString otherwise produces.
                        oRetVal = New String(CType(Space(1), Char), iLen)
                        Return oRetVal
                    End If

                    Dim characters As New StringBuilder
                    Dim b As Byte
                    ' Example: bytes 65, 66 and 32 give "AB ", three characters for three bytes.
                    For Each b In byteArray
                        Dim temp As Integer = CInt(b)
                        characters.Append(Chr(temp))
                    Next b
                    oRetVal = characters.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetVal
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so a 150-character string
            ''' becomes 300 bytes; Nothing makes GetBytes throw, which the Catch rethrows as an
            ''' ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' CharSet Ansi makes each Char in the ByValArray fields marshal as one byte, so the ten
        ''' widths 8, 2, 2, 2, 50, 12, 50, 8, 8 and 8 add up to a 150-byte record.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Fields are laid out in declaration order with byte-sized elements and no gaps, so
            ''' resizing or reordering one shifts every later offset; WcyAcctclass covers bytes 14
            ''' to 63 and WcyAuditTime the last 8, bytes 142 to 149.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WcyWrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WcySeqNo As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WcyPaylineNo As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WcyAcctSeqNo As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend WcyAcctclass As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend WcyAmount As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend WcyRfu As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WcyAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WcyAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WcyAuditTime As Char()

            ''' <summary>
            ''' Same marshaling steps as HPStruct.AsString; for this layout a successful call
            ''' returns 150 characters, one per byte.
            ''' </summary>
            Friend Function AsString() As String
                Dim oRetString As String
                Try
                    'create a buffer large enough to hold the struct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim buffer As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' allocate a byte array for reading the data from the struct
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
                    ' allocate unmanaged memory to hold the struct
                    ' copy the struct to unmanaged memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy the struct from unmanaged memory to the byte array
                        Marshal.Copy(ptr, buffer, 0, iLen)
                        ' free the unmanaged memory buffer
                    Finally
                        ' Releases the block whether or not the copy succeeded.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Convert byte array to string
                    oRetString = ByteArrayToString(buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetString
            End Function

            ''' <summary>
            ''' Shorter input is first padded with spaces to 150 characters, the size
            ''' PtrToStructure reads.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim oRetVal As QDBIStruct
                Try
                    'create a buffer large enough to hold the struct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' Example: a 100-character string is padded to 150, so bytes 100 to 149 are
                    ' spaces and the tail of WcyRfu plus WcyAuditId, WcyAuditDate and WcyAuditTime
                    ' all come back blank.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim rStruct As QDBIStruct
                    ' Builds a new QDBIStruct from the bytes; Me is not changed, so the caller
                    ' must use the returned value.
                    rStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    oRetVal = rStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetVal
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as HPStruct.ByteArrayToString; only the Nothing case
            ''' differs, sizing its space-filled result from the shared sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim oRetVal As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        oRetVal = New String(CType(Space(1), Char), iLen)
                        Return oRetVal
                    End If

                    Dim characters As New StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        Dim temp As Integer = CInt(b)
                        characters.Append(Chr(temp))
                    Next b
                    oRetVal = characters.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return oRetVal
            End Function

            ''' <summary>
            ''' Unlike ByteArrayToString, which maps one byte to one character, this emits two bytes
            ''' per character, so its output does not match the one-byte-per-character record
            ''' layout.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure

End Class
