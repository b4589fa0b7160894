' Turns a PAYROLL.QDBIStruct into text and back by marshalling it through unmanaged memory.
' AsString copies the structure's unmanaged bytes into an array and maps each byte to one
' character. FromString copies ANSI text into unmanaged memory and reads the layout back from it,
' so the text length equals Marshal.SizeOf of the structure.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

	Partial Public Structure PAYROLL
		Implements IMasterfileRetriever

		Partial Private Structure QDBIStruct
			Friend Function AsString() As String
				Try
					' The buffer and array are sized exactly to the unmanaged layout.
					Dim numbytes As Integer = Marshal.SizeOf(Me)
					Dim bytearray(Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = Marshal.AllocHGlobal(numbytes)
					Try
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, bytearray, 0, numbytes)
						' The unmanaged block is freed after its bytes have been copied into the
						' array, or when either call throws.
					Finally
						Marshal.FreeHGlobal(ptr)
					End Try
					' Each byte becomes one character, so a 100-byte layout yields a 100-character
					' string.
					AsString = ByteArrayToString(bytearray)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Friend Function FromString(str As String) As QDBIStruct
				Try
					Dim numbytes As Integer = Marshal.SizeOf(Me)
					' Short text is padded with blanks so the buffer covers the whole layout.
					If str IsNot Nothing AndAlso str.Length < numbytes Then str = str.PadRight(numbytes)
					' The text is copied as ANSI, one byte per character, mirroring
					' ByteArrayToString; PtrToStructure reads only as many bytes as the layout
					' needs.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str)
					Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
					Dim rtn As QDBIStruct = CType(obj, QDBIStruct)
					' The unmanaged copy is released only after PtrToStructure has copied the
					' values into a managed structure.
					Marshal.FreeHGlobal(ptr)
					FromString = rtn
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(byteArray() As Byte) As String
				Try
					' If the array is Nothing, a blank string as long as the shared QDBIStruct
					' layout is returned.
					Dim totalStrLen As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						Return New String(Space(1), totalStrLen)
					End If

					Dim sb As New Text.StringBuilder
					For Each b As Byte In byteArray
						' Chr maps each byte to a character using the current ANSI code page.
						sb.Append(Chr(b))
					Next b
					Return sb.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					' UnicodeEncoding writes two bytes per character, unlike the
					' one-byte-per-character mapping in ByteArrayToString.
					Dim encoding As New Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure

	End Structure

End Class
