Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORCommonProcedures
Imports LorroZo.TELTANORGlobalValues
Imports LorroZo.TELTANORGlobalConstants
Imports LorroZo.TELTANORGlobalVariables
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.PEConstants

Partial Public Class PERPAY
	Partial Public Structure TXOHSERS
		Implements IMasterfileRetriever
		Partial Private Structure QDBIStruct

			''' <summary>
			''' Converts a string to a new instance of our structure.
			''' </summary>
			''' <param name="str">The string containing our data.</param>
			''' <returns>A new instance of the structure with data from the string.</returns>
			Friend Function FromString(str As String) As QDBIStruct
				Try
					Dim structSize As Integer = Marshal.SizeOf(Me)
					' The string is copied into newly allocated unmanaged memory as ANSI text, one
					' byte per character.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
					' PtrToStructure copies the bytes into a new managed value, so the unmanaged
					' buffer can be freed before the result is returned.
					Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, [GetType]()), QDBIStruct)
					Marshal.FreeHGlobal(ptr)
					Return result
				Catch e As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXOHSERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					' The original exception is carried only as message and stack text, not as an
					' InnerException.
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXOHSERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function 'FromString

			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim size As Integer = Marshal.SizeOf(sQDBIInt)

					' A null array yields a string of spaces as long as the QDBI layout, i.e. a
					' blank record.
					If byteArray Is Nothing Then Return New [String](Space(1), size)
					Dim buf As New StringBuilder
					For Each b As Byte In byteArray
						buf.Append(Chr(b))
					Next b
					Return buf.ToString
				Catch e As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXOHSERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXOHSERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function 'ByteArrayToString

			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					' UnicodeEncoding is UTF-16 little-endian with no byte order mark, two bytes
					' per character, so "AB" gives 4 bytes: 41 00 42 00.
					Dim enc As Encoding = New System.Text.UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch e As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXOHSERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXOHSERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End Function 'StringToByteArray

		End Structure


	End Structure



	Partial Public Structure TXOHSTRS
		Implements IMasterfileRetriever

		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean

		Public TxohstrsEffDate As Date
		Public TxohstrsAuditDate As Date
		Public TxohstrsAuditId As String
		Public TxohstrsComment As String
		Public TxohstrsErRate As Object 'this multiplies the gross wage before running the subject programs.  100% = 1.0
		<ArraySize(11)> Public TxohstrsAc As String()
		<ArraySize(11)> Public TxohstrsTs As String()
		<ArraySize(11)> Public TxohstrsIc As String()
		<ArraySize(11)> Public TxohstrsEmpeRate As Object() 'Decimal 3 7660.535 (O) Employee rate. (E)check, (F)class, (C)state, (M)PERS, (G)PERSI G
		<ArraySize(11)> Public TxohstrsEmprRate As Object() 'Decimal 3 6781.71 (O) Employer rate. (E)check, (F)class, (C)state, (M)PERS, (G)PERSI G
		<ArraySize(11)> Public TxohstrsBuyRate As Object() 'Decimal 3 5630 (O) Personnel Buy-up rate. (padding) B

		''' <summary>
		''' These shared instances give Marshal.SizeOf a value to measure each layout.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' A Visual Basic structure cannot declare a parameterless constructor, so the unused
		''' argument is what lets this initializer run.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
			' An upper bound of 11 gives indices 0 through 11, twelve elements per array.
			TxohstrsAc = New String(11) {}
			TxohstrsTs = New String(11) {}
			TxohstrsIc = New String(11) {}
			TxohstrsEmpeRate = New Object(11) {}
			TxohstrsEmprRate = New Object(11) {}
			TxohstrsBuyRate = New Object(11) {}
		End Sub 'New

		''' <summary>
		''' Returns the byte size of the QDBI and MPE formats.
		''' </summary>
		''' <param name="DataFormatString">QDBI and MPE are the only valid formats.</param>
		''' <returns>Byte size of the QDBI and MPE formats</returns>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' Any other string, including Nothing, gets the MPE size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' Marshal.SizeOf gives the unmanaged, marshaled size of the layout, not its
					' managed size.
					Return Marshal.SizeOf(sQDBIInt)
				Catch e As Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else
				Try
					Return Marshal.SizeOf(sHPInt)
				Catch e As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End If
		End Function 'GetSize

	End Structure


End Class
