' Converts the HPStruct record between its marshaled byte layout and a fixed-width string with one
' character per byte. AsString marshals the structure into unmanaged memory, copies those bytes
' out and passes them to ByteArrayToString. FromString goes the other way: it pads the string,
' copies it as ANSI text to unmanaged memory and reads a structure back. Every method shows a
' message box on error, then rethrows it as an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Math
Imports LorroZo.DBFilesAll
Imports LorroZo.DBFilesAll.NACHA
Imports System.Transactions

Partial Public Class PERPAY

    Partial Public Structure TXFIT00
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            Friend Function AsString() As String
                Try
                    ' The marshaled size, not the managed one, sets both the buffer length and the
                    ' number of bytes copied.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, iSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshaling or
                        ' copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Spaces pad the string to the marshaled size so the ANSI buffer is at least
                    ' as long as the structure. For a size of 10, "AB" becomes "AB" plus eight
                    ' spaces, giving ten bytes and a terminator. Longer strings are not cut, since
                    ' only the first iSize bytes are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' Me.GetType() is HPStruct, so the result depends only on the string, not on
                    ' the current field values of Me.
                    Dim myStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a string of spaces as wide as sHPInt's marshaled
                        ' size.
                        ByteArrayToString = New String(CChar(Space(1)), iSize)
                        Exit Function
                    End If
                    Dim strb As String = ""
                    For Each bytex As Byte In byteArray
                        ' Each byte becomes exactly one character, so the string length equals the
                        ' byte count.
                        strb &= Chr(bytex).ToString
                    Next
                    ByteArrayToString = strb
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes UTF-16, so each character becomes two bytes, unlike
                    ' the one-byte-per-character strings built above.
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
