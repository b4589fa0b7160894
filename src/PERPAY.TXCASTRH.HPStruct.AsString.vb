' Converts a nested fixed-layout record to and from a flat text form for interop with string-based
' storage. AsString marshals the record into unmanaged memory, copies out its raw bytes and turns
' each byte into one character. FromString goes the other way: it writes the text as ANSI bytes
' into unmanaged memory and rebuilds the record from it. The string's length in characters matches
' the record's marshalled size in bytes. Every method reports failures in a message box and then
' throws an ApplicationException carrying the same text.
Imports System.Text
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
    Partial Public Structure TXCASTRH
        Implements TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure HPStruct
            ''' <summary>
            ''' Returns one character per marshalled byte, so a record that marshals to 40 bytes
            ''' yields a 40-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    size = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized from the same marshalled size as the unmanaged buffer, so
                    ' the Copy below fills it exactly.
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    ' The Finally releases the unmanaged buffer whether or not StructureToPtr or
                    ' Copy throws.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message includes the stack trace as text, and the new exception is built
                    ' from that text alone.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from the text and leaves the current instance unchanged; the
            ''' caller uses the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = 0
                    size = Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim o As Object
                    Dim p As IntPtr = IntPtr.Zero

                    ' The string is converted with the system ANSI code page, and PtrToStructure
                    ' then reads size bytes from it, so a shorter str is first padded with
                    ' spaces to size characters.
                    p = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads a full marshalled size of bytes from the ANSI copy,
                    ' taking the record's field values from the leading characters of str.
                    o = Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType())
                    Dim t As HPStruct = DirectCast(o, HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(p)

                    Return t
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into a character with Chr, which maps values above 127 through the
            ''' system ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(TXCASTRH.sHPInt)
                    ' A null array gives a string of spaces whose length is the marshalled size of
                    ' TXCASTRH.sHPInt.
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), size)

                    Dim ret As String = ""
                    ' Bytes 65, 66 and 32 give "AB ".
                    For Each b As Byte In byteArray
                        ret = ret & Chr(b).ToString()
                    Next

                    Return ret
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per UTF-16 character with no byte-order mark, so
            ''' "AB" yields 4 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXCASTRH" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'StringToByteArray
        End Structure 'HPStruct
    End Structure 'TXCASTRH
End Class 'PERPAY
