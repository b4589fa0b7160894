' Converts the nested QDBIStruct layout to and from a fixed-width string. AsString marshals the
' structure into unmanaged memory, copies the bytes out and turns each byte into one character.
' FromString goes the other way: it copies an ANSI string into unmanaged memory and reads the
' structure back from it. Every method shows a message box on failure and then rethrows as an
' ApplicationException that carries the original message and stack trace as text only.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure PHST_M_DI_FORMAT
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    Partial Private Structure QDBIStruct
        Friend Function AsString() As String
            Try
                ' SizeOf on the boxed instance gives the marshalled size of the layout, which is
                ' the length of both the byte array and the returned string.
                Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                Dim a(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)

                ' The unmanaged buffer is freed after Copy has taken the bytes out, so the free
                ' must stay after the copy. The Finally also frees it if marshalling throws.
                Try
                    System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                Finally
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                End Try

                AsString = ByteArrayToString(a)
            Catch ex As Exception
                ' The box is shown before the rethrow, so each failure waits on a dialog first;
                ' the caught exception is folded into the text and is not attached as
                ' InnerException.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' A shorter input is first padded with spaces to SizeOf characters, because PtrToStructure
        ''' reads that many bytes from the ANSI copy of str; the copy is freed only after the
        ''' structure has been built.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
                Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                ' Nothing is passed through without padding. A longer string is copied whole, but
                ' PtrToStructure takes only the first SizeOf bytes and ignores the rest.
                Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                Dim o As Object

                o = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                FromString = CType(o, QDBIStruct)
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                ' This size is read from the shared sQDBIInt value and is used only as the length
                ' of the all-space result returned for a Nothing array.
                Dim a As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    ' With Option Strict Off, Space(1) is converted to its single space character,
                    ' so the result is a run of spaces as long as the layout.
                    ByteArrayToString = New String(Space(1), a)
                    Exit Function
                End If
                Dim c As String = ""
                For Each b As Byte In byteArray
                    ' Chr maps each byte through the current ANSI code page, one character per
                    ' byte, so the string length equals the array length; byte 32 gives a space.
                    c = c & Chr(b).ToString
                Next
                ByteArrayToString = c
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()

            Try
                Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding

                ' UnicodeEncoding writes two bytes per character, so "AB" gives 4 bytes, unlike
                ' the one byte per character that ByteArrayToString reads.
                StringToByteArray = enc.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
    End Structure
End Class
