' Handles fixed-width record layouts for two retirement-system structures. Text is copied into
' unmanaged memory and read back as a marshaled structure, and byte arrays are turned into text
' one character per byte. Record sizes are measured from shared template instances with
' Marshal.SizeOf. The transaction structure holds one record's fields as public members, and
' GetSize chooses between the QDBI and HP layouts by format name. Every routine shows a message
' box and then throws an ApplicationException that carries the message and stack trace text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class RETSYS

#Region " Various DBI User Data Access Functions "

	Partial Public Structure D_STRS_RATES
		Implements TELTANORNetBase.IMasterfileRetriever

		Partial Private Structure QDBIStruct

			''' <summary>
			''' Returns a new QDBIStruct built from the bytes of str. Me is used only to supply the
			''' size and the type, and its own field values are not read.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim tRet As Object

					Dim sz As Integer = Marshal.SizeOf(Me)
					Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
					' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy, so str is first
					' padded with spaces to that many characters. Each character becomes one byte
					' plus a trailing null.
					tRet = Marshal.PtrToStructure(strPtr, Me.GetType())
					Dim recordData As QDBIStruct = CType(tRet, QDBIStruct)
					' The unmanaged copy is freed only after PtrToStructure has copied the fields
					' out of it into the managed structure.
					Marshal.FreeHGlobal(strPtr)
					Return recordData

				Catch ex As Exception
					' The user sees the error first. The ApplicationException then repeats the
					' same text, so the original exception survives only as message and stack
					' trace text, not as InnerException.
					MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
					Dim ResultString As String

					' A missing array yields a blank string of the QDBI record size, so callers
					' still get a string of full record width.
					If byteArray Is Nothing Then
						ResultString = New String(" "c, structSize)
						Return ResultString
					End If

					ResultString = ""
					' Each byte becomes one character through Chr, so three bytes give three
					' characters and an empty array gives an empty string. Byte values above 127
					' are mapped through the current ANSI code page.
					For Each ThisByte As Byte In byteArray
						ResultString &= CStr(Chr(ThisByte))
					Next
					Return ResultString

				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding is UTF-16 little-endian with two bytes per character, so
					' "AB" becomes 65, 0, 66, 0. That is twice the length of the
					' one-byte-per-character form that ByteArrayToString reads.
					Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
					Return enc.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
		End Structure
	End Structure

	Partial Public Structure D_STRS_TRANS
		Implements TELTANORNetBase.IMasterfileRetriever

		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean

		Public DstSsn0 As String
		Public DstSsn As String
		Public DstSsn02 As String
		Public DstSsn2 As String
		Public DstRepYear As String
		Public DstRepMonth As String
		Public DstWrNo As String
		Public DstDiNo As String
		Public DstSeqNo As Integer
		Public DstStatus As String
		Public DstMembCode As String
		Public DstRetAcctCode As String
		Public DstRetBaseSalary As Double
		Public DstRetPayCode As String
		Public DstRetGross As Double
		Public DstRetRate As Double
		Public DstUnits As Double
		Public DstRetContCode As String
		Public DstRetContAmt As Double
		Public DstServBeganDate As Date
		Public DstServEndedDate As Date
		Public DstBoContRate As Double
		Public DstBoContAmt As Double
		Public DstAuditId As String
		Public DstAuditDate As Date
		Public DstAuditTime As Integer
		Public DstCcClassCode As String
		Public DstCcBaseHours As Double
		Public DstExtValidFlag As String
		Public DstRetRateNew As Object
		Public DstBoContRateNew As Object
		Public DstRetSystem As String
		Public DstExpectPayPeriod As String
		Public DstServiceType As String
		Public DstEarningsType As String
		Public DstTimeBase As String
		Public DstHoursPerDay As Double

		''' <summary>
		''' A structure cannot declare a parameterless constructor here, so the unused dummy
		''' argument gives callers a way to get Tag and ExtraData allocated. A default-constructed
		''' value leaves both as Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' These shared instances exist only so that Marshal.SizeOf has a value of each layout to
		''' measure in GetSize.
		''' </summary>
		Private Shared sHPInt As New HPStruct()
		Private Shared sQDBIInt As New QDBIStruct()
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' The name is trimmed and upper-cased first, so "qdbi" also gets the QDBI size; any
			' other value, including Nothing, returns the HP size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
	End Structure
#End Region

End Class
