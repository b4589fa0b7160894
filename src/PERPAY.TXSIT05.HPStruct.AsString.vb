Option Compare Text

Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

#Region " TXSIT05 "
    Partial Public Structure TXSIT05
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Used only to name the class in the error texts below; the structure name TXSIT05 is
            ''' written out as a literal.
            ''' </summary>
            Private Const mstrModQsnType As String = "PERPAY"

            ''' <summary>
            ''' Gives the record as text with one Char per marshalled byte, so its length equals
            ''' Marshal.SizeOf of this structure, not the lengths of the managed fields.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myArr(0 To System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is sized from the MarshalAs layout, the same count used
                    ' for the byte array above.
                    Dim myPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myLen)
                    Try
                        ' Every ByValArray field must already hold its full SizeConst count, or
                        ' marshalling throws and the error path below runs.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myPtr, True)
                        ' The bytes are copied out before the Finally frees the block. The block
                        ' is also freed when marshalling fails.
                        System.Runtime.InteropServices.Marshal.Copy(myPtr, myArr, 0, myLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    End Try
                    Return ByteArrayToString(myArr)
                Catch e As Exception
                    ' The dialog appears first. The caller then receives an ApplicationException
                    ' whose text carries the original message and stack trace.
                    MsgBox("Error in Internal AsString.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str and leaves this one unchanged, so the caller
            ''' must assign the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to the full record length, because
                    ' PtrToStructure reads that many bytes from the buffer.
                    Dim myPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    Dim myObj = System.Runtime.InteropServices.Marshal.PtrToStructure(myPtr, Me.GetType)
                    Dim myReturn As HPStruct = CType(myObj, HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    Return myReturn
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ' Utility function to convert a byte array to a string  
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' When byteArray is Nothing, the result is a blank string as long as the
                    ' marshalled size of sHPInt, not of the instance that called AsString.
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), myLen)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each myByte In byteArray
                        ' Chr maps each byte to exactly one Char, keeping one character per record
                        ' byte.
                        sb.Append(Chr(myByte))
                    Next
                    Return sb.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ' Utility function to convert a string to a byte array  
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding writes UTF-16, two bytes per character, so a 50-character
                    ' string gives 100 bytes rather than one per record byte.
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & mstrModQsnType & " and structure>" & "TXSIT05" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
#End Region

End Class
