' Converts between fixed-width text and the HPStruct layout. FromString pads the text to the
' structure's unmanaged size, copies it into unmanaged memory as ANSI bytes and reads the
' structure back from that memory. ByteArrayToString makes one character per byte, and
' StringToByteArray encodes text as UTF-16. Each method shows an error in a message box and then
' rethrows it as an ApplicationException.
Imports LorroZo.DB
Imports LorroZo.HAL

Partial Public Class PERPAY

    Partial Public Structure TXSIT41

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' SizeOf gives the structure's unmanaged byte size. PadRight fills with spaces
                    ' up to that size, so a 3-character string for a 10-byte layout gains 7
                    ' spaces. Longer strings are not cut.
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a trailing zero. A
                    ' Nothing input is passed through without padding.
                    Dim InPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    Dim Result As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(InPtr, Me.GetType())
                    Dim retval As HPStruct = CType(Result, HPStruct)
                    ' The buffer is freed only after PtrToStructure has copied its bytes into the
                    ' managed value.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(InPtr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' This size is used only to build the result for a Nothing array.
                    Dim totalSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(LorroZo.Databases.PERPAY.TXSIT41.sHPInt)
                    If Not (byteArray Is Nothing) Then
                        Dim sb As New System.Text.StringBuilder()
                        Dim byt As Byte
                        For Each byt In byteArray
                            ' Chr maps each byte through the current code page, so byte 65 becomes
                            ' "A".
                            sb.Append(Chr(byt))
                        Next byt
                        Return sb.ToString()
                    Else
                        ' A Nothing array gives totalSize spaces, so the string still spans the
                        ' full record width.
                        Return New String(CType(Space(1), Char), totalSize)
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding here is little-endian UTF-16, so "AB" becomes the bytes
                    ' 65,0,66,0.
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

        End Structure

    End Structure

End Class
