Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
	
	Partial Public Structure XPI_D_PAYROLL_DEF
		Implements IMasterfileRetriever

		Partial Private Structure QDBIStruct
			''' <summary>
			''' AsString marshals the structure into unmanaged memory of its marshalled size, copies
			''' those bytes into a managed array and turns each byte into one character, so the
			''' result is exactly one record long.
			''' </summary>
			Friend Function AsString() As String
				Try
					'define variables
					Dim iSize As Integer
					Dim buffer() As Byte
					Dim oMemPtr As System.IntPtr

					'size the array
					iSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' The buffer holds exactly the marshalled length, so the Copy below fills it
					' completely and no trailing bytes are left over.
					ReDim buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

					'allocate memory
					oMemPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

					'copy structure to memory
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, oMemPtr, True)

						'copy memory to array
						System.Runtime.InteropServices.Marshal.Copy(oMemPtr, buffer, 0, iSize)

						'free memory
					Finally
						' Finally releases the unmanaged block even when StructureToPtr or Copy
						' throws.
						System.Runtime.InteropServices.Marshal.FreeHGlobal(oMemPtr)
					End Try

					'convert the array as a string
					Return ByteArrayToString(buffer)
				Catch ex As System.Exception
					' The message box blocks until dismissed; the error is then raised again as an
					' ApplicationException, so callers never see the original exception type, only
					' its message and stack trace in the text.
					MsgBox("Error in Internal AsString." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
					Throw New System.ApplicationException("Error in Internal AsString." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' FromString pads a shorter str with spaces to the marshalled length before the ANSI
			''' copy, so PtrToStructure has a full record to read; Me only supplies the type and is
			''' left unchanged.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					'define variables
					Dim iSize As Integer
					Dim oMemPtr As System.IntPtr
					Dim oStruct As QDBIStruct
					Dim oResult As Object

					'get the size
					iSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

					'allocate memory
					oMemPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

					'return structure from pointer
					oResult = System.Runtime.InteropServices.Marshal.PtrToStructure(oMemPtr, Me.GetType())

					' When PtrToStructure returns Nothing, a default QDBIStruct is returned in
					' place of a parsed record.
					If oResult Is Nothing Then
						oStruct = New QDBIStruct
					Else
						oStruct = CType(oResult, QDBIStruct)
					End If

					'free memory
					System.Runtime.InteropServices.Marshal.FreeHGlobal(oMemPtr)

					Return oStruct
				Catch ex As System.Exception
					MsgBox("Error in Internal FromString." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
					Throw New System.ApplicationException("Error in Internal FromString." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' ByteArrayToString maps each byte to one character through Chr, which uses the
			''' current ANSI code page for bytes above 127, matching the ANSI conversion in
			''' FromString.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					'define variables
					Dim sResult As String
					Dim oByte As Byte
					Dim iSize As Integer

					'get the size (just in case we need it)
					iSize = System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt)

					'see if the passed in array is empty
					If byteArray Is Nothing Then
						' With no array, the result is a blank record of spaces as long as the
						' marshalled size of the shared sQDBIInt template.
						Return New String(Space(1), iSize)
					End If

					'loop thru byte array
					sResult = ""
					For Each oByte In byteArray
						' One byte gives one character, so the string length equals the byte
						' count.
						sResult = sResult & Chr(oByte).ToString()
					Next

					'return the string
					Return sResult
				Catch ex As System.Exception
					MsgBox("Error in ByteArrayToString." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
					Throw New System.ApplicationException("Error in ByteArrayToString." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function

			''' <summary>
			''' Unicode encoding is UTF-16, two bytes per character, so a 10-character string
			''' becomes 20 bytes, unlike the one-byte-per-character layout that AsString produces.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					'convert string to a byte array
					Return System.Text.Encoding.Unicode.GetBytes(str)
				Catch ex As System.Exception
					MsgBox("Error in StringToByteArray." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
					Throw New System.ApplicationException("Error in StringToByteArray." & _
						"  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString() & _
						"<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
		End Structure
	End Structure
	End Class
