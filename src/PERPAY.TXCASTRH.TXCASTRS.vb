' Turns a TXCASTRS record into one fixed-width string in one of two layouts, chosen by a format
' name: "QDBI", or any other value for the HP layout. The public AsString copies each field
' through a QSSHPNET conversion into a shared nested structure for that layout, then asks that
' structure for its string. For the QDBI layout, QDBIStruct.AsString marshals the structure to
' unmanaged memory and maps each byte to one character; FromString reverses this from a padded
' ANSI string. The two shared structure instances are reused by every call and every TXCASTRS
' value, so each AsString call overwrites the previous record's converted values. Where errors are
' caught, a message box is shown and an ApplicationException carrying the message and stack text
' is thrown.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


	'********************************************************************************************
	'Create structures for TXCASTRH
	'********************************************************************************************

	Partial Public Structure TXCASTRH
		Implements IMasterfileRetriever

		Partial Private Structure QDBIStruct

			''' <summary>
			''' The result has exactly Marshal.SizeOf(Me) characters, one per marshalled byte.
			''' </summary>
			Friend Function AsString() As String

				Try

					Dim objSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' The array bounds are 0 to size minus 1, so a size of 120 gives 120 bytes and
					' the Copy below fills the array exactly.
					Dim bArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim iPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(objSize)

					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, iPointer, True)
						System.Runtime.InteropServices.Marshal.Copy(iPointer, bArray, 0, objSize)
						' The unmanaged block is freed after its bytes are in bArray, and
						' also when an exception is thrown before this line.
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(iPointer)
					End Try

					AsString = ByteArrayToString(bArray)

				Catch ex As Exception

					' The caller only ever sees an ApplicationException, and the original
					' exception is not attached as its inner exception, so its type is lost apart
					' from the message text.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End Function

			''' <summary>
			''' Returns a new structure read from the string and leaves Me unchanged. Padding only
			''' lengthens the string: with a size of 5, "AB" becomes "AB   ". A longer string is not
			''' cut, and PtrToStructure reads only the first size bytes of the ANSI copy.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct

				Try

					Dim objSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					Dim iPointer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
					Dim ret As QDBIStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(iPointer, Me.GetType), QDBIStruct)
					' Freeing here is done after PtrToStructure, because the returned structure is
					' a managed copy that no longer needs the unmanaged block.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(iPointer)

					FromString = ret

				Catch ex As Exception

					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End Function

			''' <summary>
			''' The length used for the Nothing case comes from the shared QDBI instance on
			''' TXCASTRH, whatever size the passed array would have had.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

				Try

					Dim ilength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(TXCASTRH.sQDBIInt)
					If byteArray Is Nothing Then
						' Under Option Strict Off, Space(1) converts to the character ' ', so this
						' returns ilength spaces.
						Return New String(Space(1), ilength)
					End If

					Dim sTemp As String = ""
					Dim oneByte As Byte
					For Each oneByte In byteArray
						' Chr takes one byte and gives one character, so the output length always
						' equals the byte count; each pass builds a new string.
						sTemp = sTemp & Chr(oneByte).ToString
					Next

					Return sTemp

				Catch ex As Exception

					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End Function

			''' <summary>
			''' UnicodeEncoding is UTF-16, which gives two bytes per character ("AB" gives 4 bytes),
			''' unlike the one character per byte used by ByteArrayToString.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()

				Try

					Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
					Return enc.GetBytes(str)

				Catch ex As Exception

					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCASTRH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End Function

		End Structure

	End Structure


	'********************************************************************************************
	'Create structures for TXCASTRS
	'********************************************************************************************

	Partial Public Structure TXCASTRS
		Implements IMasterfileRetriever

		Public Tag As Object

		''' <summary>
		''' Stays Nothing unless the record is built with New(dummy).
		''' </summary>
		Public ExtraData As Dictionary(Of String, Object)

		Public IsDirty As Boolean

		Public TxcastrsEffDate As Date
		Public TxcastrsAuditDate As Date
		Public TxcastrsAuditId As String
		Public TxcastrsComment As String
		''' <summary>
		''' The rate fields are untyped; both layouts convert them with the arguments 0 and 6.
		''' </summary>
		Public TxcastrsEeRate As Object 'Variant
		Public TxcastrsErRate As Object 'Variant
		Public TxcastrsRwRate As Object 'Variant
		Public TxcastrsVersionFlag As String

		Public TxcastrsEoRate As Object 'Variant
		Public TxcastrsNewEeRate As Object 'Variant
		Public TxcastrsNewErRate As Object 'Variant
		Public TxcastrsNewRwRate As Object 'Variant
		Public TxcastrsNewEoRate As Object 'Variant
		''' <summary>
		''' The two maxima are Doubles and are converted with the arguments 9 and 2, and with
		''' different routines from the rates.
		''' </summary>
		Public TxcastrsNewEeMax As Double
		Public TxcastrsNewErMax As Double
		Public TxcastrsDbsEeRate As Object 'Variant
		Public TxcastrsDbsErRate As Object 'Variant
		Public TxcastrsNewDbsEeRate As Object 'Variant
		Public TxcastrsNewDbsErRate As Object 'Variant

		''' <summary>
		''' These shared instances are also the work buffers that AsString fills and GetSize
		''' measures, so they hold the values of the last record converted.
		''' </summary>
		Private Shared sHPInt As HPStruct = Nothing 'Here solely to provide the default constructor
		Private Shared sQDBIInt As QDBIStruct = Nothing 'Here solely to provide the default constructor

		''' <summary>
		''' The argument is ignored; Me.New() sets every field to its default first, and only this
		''' constructor creates Tag and ExtraData.
		''' </summary>
		Public Sub New(ByVal dummy As String)

			Me.New()

			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)

		End Sub

		''' <summary>
		''' The name is trimmed and upper-cased first, so lowercase "qdbi" also selects the QDBI
		''' size. Any other value returns the HP size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

			If Trim(UCase(DataFormatString)) = "QDBI" Then

				Try

					' SizeOf is taken from an instance, so it reflects the marshalled layout of
					' QDBIStruct and not its managed size.
					Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

				Catch ex As Exception

					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End If

			Try

				Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

			Catch ex As Exception

				MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

			End Try

		End Function

		''' <summary>
		''' The format name is trimmed and upper-cased, and Nothing becomes an empty string, so
		''' Nothing selects the HP layout.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

			Dim sTempDataFormatString As String
			sTempDataFormatString = Trim(UCase(DataFormatString))

			If sTempDataFormatString = "QDBI" Then

				Try

					' With on a shared field works on the field itself, so these assignments stay
					' in sQDBIInt after the call returns.
					With sQDBIInt
						.TxcastrsEffDate = QSSHPNET.VBDateToHPUnsignedNum(TxcastrsEffDate)
						.TxcastrsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TxcastrsAuditDate)
						If TxcastrsAuditId IsNot Nothing Then
							' The audit id is 8 wide in the QDBI layout and 4 in the HP layout.
							' PadRight never shortens: "AB" becomes "AB" plus 6 spaces, and
							' Nothing becomes 8 spaces.
							.TxcastrsAuditId = QSSHPNET.VBStrToHPStr(TxcastrsAuditId.PadRight(8), 8)
						Else
							.TxcastrsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
						If TxcastrsComment IsNot Nothing Then
							.TxcastrsComment = QSSHPNET.VBStrToHPStr(TxcastrsComment.PadRight(30), 30)
						Else
							.TxcastrsComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
						End If
						.TxcastrsEeRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsEeRate, 0, 6)
						.TxcastrsErRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsErRate, 0, 6)
						.TxcastrsRwRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsRwRate, 0, 6)
						If TxcastrsVersionFlag IsNot Nothing Then
							.TxcastrsVersionFlag = QSSHPNET.VBStrToHPStr(TxcastrsVersionFlag.PadRight(4), 4)
						Else
							.TxcastrsVersionFlag = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If

						.TxcastrsEoRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsEoRate, 0, 6)
						.TxcastrsNewEeRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsNewEeRate, 0, 6)
						.TxcastrsNewErRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsNewErRate, 0, 6)
						.TxcastrsNewRwRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsNewRwRate, 0, 6)
						.TxcastrsNewEoRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsNewEoRate, 0, 6)
						' The maxima go through VarToQDBISignedNum, while every rate in this
						' layout goes through VarToHPUnsignedNum.
						.TxcastrsNewEeMax = QSSHPNET.VarToQDBISignedNum(TxcastrsNewEeMax, 9, 2)
						.TxcastrsNewErMax = QSSHPNET.VarToQDBISignedNum(TxcastrsNewErMax, 9, 2)
						.TxcastrsDbsEeRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsDbsEeRate, 0, 6)
						.TxcastrsDbsErRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsDbsErRate, 0, 6)
						.TxcastrsNewDbsEeRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsNewDbsEeRate, 0, 6)
						.TxcastrsNewDbsErRate = QSSHPNET.VarToHPUnsignedNum(TxcastrsNewDbsErRate, 0, 6)
					End With

					' The text comes from the internal AsString above, one character per
					' marshalled byte.
					Return sQDBIInt.AsString()

				Catch ex As Exception

					MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End If

			' Reached for every format name other than "QDBI", including empty and unknown names.
			Try

				With sHPInt
					' Dates use VBDateToCOMP here in place of the QDBI date routine; the comment
					' and version flag keep the same 30 and 4 widths as the QDBI layout.
					.TxcastrsEffDate = QSSHPNET.VBDateToCOMP(TxcastrsEffDate)
					.TxcastrsAuditDate = QSSHPNET.VBDateToCOMP(TxcastrsAuditDate)
					If TxcastrsAuditId IsNot Nothing Then
						.TxcastrsAuditId = QSSHPNET.VBStrToHPStr(TxcastrsAuditId.PadRight(4), 4)
					Else
						.TxcastrsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If
					If TxcastrsComment IsNot Nothing Then
						.TxcastrsComment = QSSHPNET.VBStrToHPStr(TxcastrsComment.PadRight(30), 30)
					Else
						.TxcastrsComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
					End If
					.TxcastrsEeRate = QSSHPNET.VarToCOMP(TxcastrsEeRate, 0, 6)
					.TxcastrsErRate = QSSHPNET.VarToCOMP(TxcastrsErRate, 0, 6)
					.TxcastrsRwRate = QSSHPNET.VarToCOMP(TxcastrsRwRate, 0, 6)
					If TxcastrsVersionFlag IsNot Nothing Then
						.TxcastrsVersionFlag = QSSHPNET.VBStrToHPStr(TxcastrsVersionFlag.PadRight(4), 4)
					Else
						.TxcastrsVersionFlag = QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If

					.TxcastrsEoRate = QSSHPNET.VarToCOMP(TxcastrsEoRate, 0, 6)
					.TxcastrsNewEeRate = QSSHPNET.VarToCOMP(TxcastrsNewEeRate, 0, 6)
					.TxcastrsNewErRate = QSSHPNET.VarToCOMP(TxcastrsNewErRate, 0, 6)
					.TxcastrsNewRwRate = QSSHPNET.VarToCOMP(TxcastrsNewRwRate, 0, 6)
					.TxcastrsNewEoRate = QSSHPNET.VarToCOMP(TxcastrsNewEoRate, 0, 6)
					' The maxima use VarToCOMP3 with 9 and 2, while the rates use VarToCOMP with 0
					' and 6.
					.TxcastrsNewEeMax = QSSHPNET.VarToCOMP3(TxcastrsNewEeMax, 9, 2)
					.TxcastrsNewErMax = QSSHPNET.VarToCOMP3(TxcastrsNewErMax, 9, 2)
					.TxcastrsDbsEeRate = QSSHPNET.VarToCOMP(TxcastrsDbsEeRate, 0, 6)
					.TxcastrsDbsErRate = QSSHPNET.VarToCOMP(TxcastrsDbsErRate, 0, 6)
					.TxcastrsNewDbsEeRate = QSSHPNET.VarToCOMP(TxcastrsNewDbsEeRate, 0, 6)
					.TxcastrsNewDbsErRate = QSSHPNET.VarToCOMP(TxcastrsNewDbsErRate, 0, 6)
				End With

				' The string comes from the shared HP instance just filled, so its length follows
				' that structure's layout.
				Return sHPInt.AsString()

			Catch ex As Exception

				MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

			End Try

		End Function

	End Structure

End Class
