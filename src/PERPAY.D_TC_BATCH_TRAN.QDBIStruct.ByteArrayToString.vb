' Converts between the raw byte image of a D_TC_BATCH_TRAN QDBIStruct record and a .NET string.
' ByteArrayToString turns each byte into one character, while StringToByteArray encodes as UTF-16,
' which gives two bytes per character.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	Partial Public Structure D_TC_BATCH_TRAN
		Implements IMasterfileRetriever

		Partial Private Structure QDBIStruct

			''' <summary>
			''' A Nothing array yields a string of spaces as long as the marshalled size of
			''' sQDBIInt. Any other array yields one character per byte, so 4 bytes give 4
			''' characters.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim locByteArrayLen As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(CChar(Space(1)), locByteArrayLen)
					End If
					Dim str As StringBuilder = New StringBuilder()
					For Each itm As Byte In byteArray
						str.Append(Chr(itm))
					Next
					Return str.ToString()
				Catch ex As Exception
					' On failure a message box is shown first, and then an ApplicationException is
					' thrown. The original message and stack trace survive only as text inside
					' that exception's message.
					MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding is UTF-16, so "AB" becomes four bytes, not two.
					Return New UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_TC_BATCH_TRAN" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

		End Structure

	End Structure

End Class
