Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure D_GL_HEADER
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Reads a QDBI record string into a QDBIStruct by padding it to the record size,
            ''' copying it to unmanaged memory as ANSI bytes and marshaling those bytes back into
            ''' the fixed-width Char fields. D_GL_HEADER.FromString calls it for the QDBI layout and
            ''' then decodes each field. ByteArrayToString is the reverse step used by
            ''' QDBIStruct.AsString, turning each marshaled byte into one character. Every method
            ''' shows a message box on failure and then rethrows the error wrapped in an
            ''' ApplicationException.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer
                    ' SizeOf gives the 101-byte record width, so a 90-character input gets 11
                    ' trailing blanks, while a longer input keeps its extra characters, which the
                    ' marshaler never reads.
                    size = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim newObj As Object
                    newObj = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' A Nothing result from PtrToStructure becomes a default QDBIStruct whose
                    ' arrays are Nothing, instead of failing in the cast.
                    Dim q As QDBIStruct = If(newObj Is Nothing, New QDBIStruct, CType(newObj, QDBIStruct))
                    ' The fields are already copied into managed arrays, so the buffer can be
                    ' released before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return q

                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The width is needed only for a Nothing array, which yields 101 blanks
                    ' instead of an empty string.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Each byte maps to exactly one character through the ANSI code page, so
                        ' byte 65 becomes "A".
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & _
                                e.Message.ToString & _
                                "<stacktrace>" & _
                                e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & _
                                e.Message.ToString & _
                                "<stacktrace>" & _
                                e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Two bytes per character, so "AB" gives 4 bytes.
                    Dim enc As UnicodeEncoding = New UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & _
                                    e.Message.ToString & _
                                    "<stacktrace>" & _
                                    e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & _
                                    e.Message.ToString & _
                                    "<stacktrace>" & _
                                    e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
