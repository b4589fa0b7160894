Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.Util
Imports LorroZo.Typ

Partial Public Class PERPAY

#Region "Masterfile - D_DEDUCT_HISTORY"
Partial Public Structure D_DEDUCT_HISTORY
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    'This structure is used to define the labels and selectors for this masterfile.
    Partial Private Structure QDBIStruct
        '********************************
        'CODE BELOW IS MODELED FROM QBI
        '********************************

        'Private functions used by the structure
        '''' <summary>
        '''' This function converts a byte array (directly from a file on disk) and converts it to ascii.
        '''' </summary>
        '''' <param name="byteArray">The byte array is accepted as input</param>
        '''' <returns>This function returns the converted string</returns>
        '''' <remarks></remarks>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                ' Width of one record in the QDBI layout, used here only to size the blank string
                ' returned for Nothing.
                Dim byteCount As Int32 = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                ' A missing array gives a record-width string of spaces instead of Nothing.
                If byteArray Is Nothing Then Return New String(CChar(Microsoft.VisualBasic.Space(1)), byteCount)
                Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                ' One character per byte, so the result is exactly as long as the array.
                For Each Item As Byte In byteArray
                    sb.Append(Chr(Item))
                Next
                Return sb.ToString
            Catch ex As Exception
                ' The message box waits for the user before the exception is rethrown.
                Dim Msg As MsgBoxResult = MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                ' UTF-16 little-endian gives two bytes per character with no byte order mark, so
                ' this does not reverse ByteArrayToString byte for byte.
                Return New System.Text.UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
                Dim Msg As MsgBoxResult = MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure
End Structure
#End Region

End Class
