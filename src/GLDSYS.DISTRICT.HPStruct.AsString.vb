' Converts an HPStruct to and from a string that holds its marshaled bytes, one character per
' byte, so the structure's unmanaged layout can be carried as text. AsString copies the structure
' into unmanaged memory, reads the bytes back into an array and passes them to ByteArrayToString.
' FromString reverses this by writing the string as ANSI bytes to unmanaged memory and marshaling
' them into a new HPStruct. On any error, each method shows a message box and then throws an
' ApplicationException carrying the message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure DISTRICT
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            Friend Function AsString() As String
                Try

                    ' Marshal.SizeOf gives the unmanaged size, which can differ from the managed
                    ' one. The allocation, the array and the copy all use this same count.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, size)
                    Finally
                        ' The Finally block frees the unmanaged memory even when marshaling or
                        ' copying throws.
                        Marshal.FreeHGlobal(pointer)
                    End Try
                    ' The array has exactly size entries, so 40 marshaled bytes, for example, give
                    ' a 40-character string.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim myString As String = str
                    ' The ANSI buffer must hold at least Marshal.SizeOf(Me) bytes, because
                    ' PtrToStructure reads that many. So a shorter str is first padded with spaces
                    ' to that many characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(myString Is Nothing, myString, myString.PadRight(size)))
                    ' PtrToStructure builds a new managed HPStruct from the buffer. A string
                    ' longer than size contributes only its first size bytes.
                    Dim st2 As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)
                    ' The buffer can be freed here because st2 is already a separate managed
                    ' value.
                    Marshal.FreeHGlobal(ptr)
                    Return st2
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' This size is used only when byteArray is Nothing, and the result is then
                    ' that many spaces.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim str As New System.Text.StringBuilder()
                    For Each s As Byte In byteArray
                        ' Chr maps each byte to one character, so the string length equals the
                        ' byte count.
                        str.Append(Chr(s))
                    Next
                    Return str.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding produces UTF-16, two bytes per character, so a string of n
                    ' characters gives 2n bytes.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
