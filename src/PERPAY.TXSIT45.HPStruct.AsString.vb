Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared


Partial Public Class PERPAY

    Partial Public Structure TXSIT45
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Return the string representation of this structure.
            ''' </summary>
            ''' <returns>String</returns>
            ''' <remarks>Code is created by a tool.</remarks>
            Friend Function AsString() As String
                Dim rtnValue As String
                Try
                    ' This is the size of the unmanaged layout, which can differ from the
                    ' managed size.
                    Dim s As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(s)

                    ' copy the structure to the ptr
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)

                        ' copy the ptr to the buffer
                        Marshal.Copy(ptr, arr, 0, s)

                        ' free the previously allocated memory
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so a layout of 40 bytes gives a
                    ' 40-character string.
                    rtnValue = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                    ' Only the message and stack trace text are carried over. The original
                    ' exception is not attached as the inner exception.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' This is reached only on success, because the Catch block always throws.
                Return rtnValue
            End Function     ' Close AsString.

            ''' <summary>
            ''' Load a string into a structure of this type.
            ''' </summary>
            ''' <param name="str">String</param>
            ''' <returns>Structure</returns>
            ''' <remarks>Code is created by a tool.</remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim rtnValue As HPStruct
                Try
                    ' Get the sizes and allocate temporary memory space.
                    Dim size = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI
                    ' code page plus a terminating zero, so the string is read back as the raw
                    ' layout. A shorter string is first padded with spaces to one character
                    ' per layout byte, the length AsString produces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Me only supplies the type. The current instance is left unchanged and a
                    ' new copy is built from the unmanaged block.
                    Dim rslt As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim q As HPStruct
                    ' A Nothing result yields the default structure with every field zeroed.
                    q = If(rslt Is Nothing, Nothing, CType(rslt, HPStruct))
                    ' The result already holds its own copy of the data, so the unmanaged
                    ' block can be released here.
                    Marshal.FreeHGlobal(ptr)

                    rtnValue = q
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return rtnValue
            End Function     ' Close FromString.

            ''' <summary>
            ''' Convert a byte array to a string.
            ''' </summary>
            ''' <param name="byteArray">Byte array.</param>
            ''' <returns>String.</returns>
            ''' <remarks>Code is created by a tool.</remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim rtnValue As String
                Try
                    ' The size is only used when the input is Nothing.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing input gives a string of size spaces rather than an empty
                        ' string.
                        rtnValue = New String(CType(Space(1), Char), size)
                    Else
                        ' NOTE:  This destroys any wide characters that might be set!
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps 0 to 127 as ASCII, while 128 to 255 depend on the
                            ' current ANSI code page.
                            sb.Append(Chr(b))
                        Next
                        rtnValue = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return rtnValue
            End Function     ' Close ByteArrayToString.

            ''' <summary>
            ''' Convert a string to a byte array.
            ''' </summary>
            ''' <param name="str">String.</param>
            ''' <returns>Byte array.</returns>
            ''' <remarks>Code is created by a tool.</remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 little-endian gives two bytes per character, so "AB" gives 4
                    ' bytes.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT45.  " &
                           "message>" & ex.Message.ToString & "<" &
                           "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function     ' Close StringToByteArray.

        End Structure    ' Close HPStruct.

    End Structure    ' Close TXSIT45.

End Class    ' Close PERPAY.
