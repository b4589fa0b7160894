' Turns the TXSIT45 QDBIStruct into a text record and back through unmanaged memory. AsString
' marshals the structure into a block and copies out its bytes, and ByteArrayToString then maps
' each byte to one character. FromString copies ANSI text into a block and reads a structure out
' of it. Each method shows a message box on failure and then throws an ApplicationException with
' the original message and stack trace.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Structure TXSIT45
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The text has exactly Marshal.SizeOf characters, one per marshaled byte, in the order
            ''' the fields are laid out.
            ''' </summary>
            Friend Function AsString() As String
                Dim tmpString As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of SizeOf minus one gives
                    ' exactly SizeOf elements.
                    Dim tmpByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim tempPtr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        ' The Finally frees the block even when writing or copying throws.
                        ' tmpByteArray keeps its own copy of the bytes for the conversion below.
                        Marshal.StructureToPtr(Me, tempPtr, True)
                        Marshal.Copy(tempPtr, tmpByteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(tempPtr)
                    End Try
                    tmpString = ByteArrayToString(tmpByteArray)
                Catch ex As Exception
                    ' The thrown ApplicationException repeats the message text but does not carry
                    ' the original exception as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return tmpString
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged, so callers must assign the result.
            ''' str is copied to unmanaged memory as ANSI text and SizeOf bytes are read back from
            ''' it, so a shorter str is first padded with spaces to that many characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' Padding never truncates: a longer str is copied whole, but only the first
                    ' SizeOf bytes are read into the structure.
                    Dim tempPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure builds a new managed QDBIStruct, so the block is no longer
                    ' needed once it returns.
                    Dim strstruct As QDBIStruct = CType(Marshal.PtrToStructure(tempPtr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(tempPtr)
                    Return strstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Appends one character per byte through Chr, so a 10-byte array gives a 10-character
            ''' string. A Nothing array gives as many spaces as sQDBIInt marshals to.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim tmpString As String
                Try
                    Dim thissize As Integer = Marshal.SizeOf(sQDBIInt)
                    'handles 'uninstantiated' object (null) or class
                    If byteArray Is Nothing Then
                        tmpString = New String(Space(1), thissize)
                    Else
                        Dim sb As New StringBuilder
                        For Each byt As Byte In byteArray
                            sb.Append(Chr(byt))
                        Next
                        tmpString = sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return tmpString
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, so "AB" becomes four bytes, not the
            ''' one byte per character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
