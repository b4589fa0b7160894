' Converts an HPStruct record to and from a fixed-width string with one character per byte of its
' marshaled layout. AsString copies the structure into unmanaged memory, reads those bytes back
' into an array and maps each byte to a character. FromString goes the other way: it writes the
' string as ANSI bytes to unmanaged memory and reads a structure from them. Both directions take
' their length from Marshal.SizeOf, so changing the field layout changes both together.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure D_CALENDAR
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' The result is as long as the marshaled size, so a 40-byte record gives a
            ''' 40-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim int32StructSize As Integer = Marshal.SizeOf(Me)
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte

                    ' The Finally frees the unmanaged block even when marshaling throws.
                    Dim pHP As IntPtr = Marshal.AllocHGlobal(int32StructSize)
                    Try
                        Marshal.StructureToPtr(Me, pHP, True)
                        Marshal.Copy(pHP, buffer, 0, int32StructSize)
                    Finally
                        Marshal.FreeHGlobal(pHP)
                    End Try

                    Return ByteArrayToString(buffer)

                Catch ex As Exception
                    ' The error is shown in a message box and then rethrown as an
                    ' ApplicationException with the original message and stack trace, so callers
                    ' still see the failure.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim int32StructSize As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr
                    ' The string is written as ANSI bytes and the record is read back from them,
                    ' so a shorter one is first padded with spaces to the structure's size, as
                    ' AsString produces.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(int32StructSize)))
                    ' The layout comes from Me.GetType(), so only the instance's type matters, not
                    ' its current values.
                    Dim oHP = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' A Nothing result becomes the default HPStruct instead of raising an
                    ' exception.
                    Dim retVal As HPStruct = If(oHP Is Nothing, Nothing, CType(oHP, HPStruct))

                    Marshal.FreeHGlobal(ptr)

                    Return retVal

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The fallback width comes from D_CALENDAR.sHPInt, not from the array.
                    Dim size As Integer = Marshal.SizeOf(D_CALENDAR.sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces of that width, which matches
                        ' the padding FromString applies.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, which pairs with
                        ' the ANSI conversion in FromString.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two bytes per character, so the result is twice the
                    ' string's length and does not mirror ByteArrayToString's one byte per
                    ' character.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
