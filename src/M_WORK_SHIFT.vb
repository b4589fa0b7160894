' Converts between text and the fixed QDBI record layout nested in M_WORK_SHIFT. FromString copies
' a string into unmanaged ANSI memory and reads it back as a QDBIStruct. ByteArrayToString maps
' bytes to characters, or gives a blank record for Nothing. StringToByteArray encodes text as
' UTF-16. On failure, each method shows a message box and then throws an ApplicationException
' carrying the original message and stack trace.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure M_WORK_SHIFT
        Implements TELTANORNetBase.IMasterfileRetriever
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Builds a new QDBIStruct from text. The instance it is called on only supplies the
            ''' layout's type and size, and its own fields stay unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim ret As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)

                    ' Padding to the layout's unmanaged size makes the ANSI buffer at least as
                    ' long as what PtrToStructure reads. For a 40-byte layout, "AB" becomes 40
                    ' characters plus a terminator. Longer text is not cut; only its leading bytes
                    ' reach the fields.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                    Dim mpestruct As QDBIStruct = DirectCast(Marshal.PtrToStructure(i, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    ret = mpestruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
                Return ret
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim ret As String
                Try
                    Dim mpesize As Integer = Marshal.SizeOf(Of QDBIStruct)(M_WORK_SHIFT.sQDBIInt)
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''Return a string of spaces if the structure has not been initialized.              ''
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank record whose length is the unmanaged size
                        ' of the shared QDBI instance on M_WORK_SHIFT. CType of a one-space string
                        ' yields its first character, a space.
                        ret = New String(CType(Space(1), Char), mpesize)
                    Else
                        ''''''''''''''''''''''''''
                        ''Can do without padding''
                        ''''''''''''''''''''''''''
                        Dim nBuilder As New StringBuilder
                        ' Each byte becomes one character through Chr, so the result is as long as
                        ' the array; bytes 65 and 66 give "AB".
                        For Each byt As Byte In byteArray
                            nBuilder.Append(Chr(byt))
                        Next
                        ret = nBuilder.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
                Return ret
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim Uni As New UnicodeEncoding
                    ' UTF-16 uses two bytes per character, so "AB" becomes 65, 0, 66, 0. Feeding
                    ' that to ByteArrayToString gives four characters, not "AB".
                    StringToByteArray = Uni.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
End Class
