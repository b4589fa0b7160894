' Turns one payroll batch transaction, held as plain public fields, into a fixed-width record
' string in either the QDBI layout or the HP layout, which is the default. AsString copies each
' field, padded and converted by QSSHPNET helpers, into a shared layout instance and then calls
' that instance's AsString. GetSize reports the marshalled byte size of the same layouts. The two
' layout instances are Shared, so every D_PAY_BATCH_TRAN value writes through the same pair of
' buffers. A small helper in the D_PAY_BATCH_SITE QDBI structure turns text into UTF-16 bytes.
' Every failure is shown in a message box and then rethrown as ApplicationException.
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

#Region "D_PAY_BATCH_SITE"

	''' <summary>
	''' Upload structure D_PAY_BATCH_SITE
	''' </summary>
	Partial Public Structure D_PAY_BATCH_SITE
		Implements IMasterfileRetriever

		''' <summary>
		''' QDBI structure for D_PAY_BATCH_SITE
		''' </summary>
		Partial Private Structure QDBIStruct

#Region "input part"

			''' <summary>
			''' UnicodeEncoding gives UTF-16 little-endian bytes with no byte-order mark, two bytes
			''' per character, so "AB" becomes 4 bytes. A Nothing argument makes GetBytes throw, and
			''' that lands in the Catch below.
			''' </summary>
			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					Return (New System.Text.UnicodeEncoding).GetBytes(str)
				Catch ex As Exception
					' The message box blocks until it is dismissed, and only then is the wrapped
					' exception thrown, so a caller sees the same text twice.
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

#End Region

		End Structure

	End Structure

#End Region

#Region "D_PAY_BATCH_TRAN"

	''' <summary>
	''' Upload structure D_PAY_BATCH_TRAN
	''' </summary>
	Partial Public Structure D_PAY_BATCH_TRAN
		Implements IMasterfileRetriever

#Region "vars"

		''' <summary>
		''' Tag and ExtraData are never read or written by AsString, so they travel with the record
		''' but never reach either layout.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		Public PbtDiSsn As String
		''' <summary>
		''' PbtSsn0, PbtDiSsn2, PbtSsn02, PbtSsn2, PbtRefDist2, PbtRefYear2, PbtNo2, PbtSite2 and
		''' PbtSubSsn0 are written only in the HP layout. The QDBI branch skips them, so their
		''' values make no difference to QDBI output.
		''' </summary>
		Public PbtSsn0 As Integer
		Public PbtSsn As Integer
		Public PbtDiSsn2 As String
		Public PbtSsn02 As Integer
		Public PbtSsn2 As Integer
		Public PbtRefYear As String
		Public PbtNo As String
		Public PbtSite As String
		Public PbtRefDist2 As String
		Public PbtRefYear2 As String
		Public PbtNo2 As String
		Public PbtSite2 As String
		Public PbtType As String
		Public PbtOveride As String
		''' <summary>
		''' The four Double amounts are converted with 5 digits and 2 decimals in both layouts.
		''' </summary>
		Public PbtRate As Double
		Public PbtUnits As Double
		Public PbtHoursPerDay As Double
		Public PbtPayment As Double
		Public PbtRateType As String
		Public PbtAcctclass As String
		Public PbtPayType As String
		Public PbtSubSsn0 As Integer
		Public PbtSubSsn As Integer
		Public PbtSubDateBeg As Date
		Public PbtSubDateEnd As Date
		Public PbtStaDedProfile As String
		Public PbtPosted As String
		Public PbtRfu As String
		Public PbtAuditDate As Date
		Public PbtAuditTime As Integer
		Public PbtAuditId As String

		''' <summary>
		''' These Shared instances are the only buffers the layouts are filled into. Each AsString
		''' call overwrites the fields it sets and reads the result back at once, so the result
		''' depends on nothing else touching these buffers in between.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct()
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

#End Region

		''' <summary>
		''' The argument is ignored. Its only effect is to allocate Tag and ExtraData. A value made
		''' with New D_PAY_BATCH_TRAN() and no argument leaves both as Nothing.
		''' </summary>
		Public Sub New(dummy As String)
			Tag = New Object()
			ExtraData = New Dictionary(Of String, Object)()
		End Sub

		''' <summary>
		''' Shared, so it can size a record before any instance exists. The number comes from
		''' Marshal.SizeOf on the shared layout instance, so it follows whatever marshalling layout
		''' HPStruct or QDBIStruct declares.
		''' </summary>
		Public Shared Function GetSize(DataFormatString As String) As Integer
			Dim iSize As Integer
			' The format is trimmed and upper-cased before it is compared, so "qdbi" also
			' selects QDBI. Any other value, including Nothing, gives the HP layout size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					iSize = Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else
				Try
					iSize = Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If
			Return iSize
		End Function

		Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim sResult As String
			' The format is trimmed and upper-cased once here. Only "QDBI" picks the first branch,
			' and anything else, Nothing included, falls through to the HP layout, as in GetSize.
			Dim sFormat As String = Trim(UCase(DataFormatString))
			If sFormat = "QDBI" Then
				Try
					With sQDBIInt
						' Each text field follows the same pattern. Nothing becomes spaces of the
						' field width, and other text is right-padded to that width. For example,
						' PbtNo "12" is sent as "12  ". PadRight does not shorten longer text, so
						' an overlong value reaches the helper at its full length.
						If PbtDiSsn IsNot Nothing Then
							' In QDBI this field is 3 wide and goes through InflateString with
							' "0". The HP branch treats the same field as plain 2-wide text.
							.PbtDiSsn = QSSHPNET.InflateString(PbtDiSsn.PadRight(3), 3, "0", False)
						Else
							.PbtDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
						End If
						.PbtSsn = QSSHPNET.VarToHPUnsignedNum(PbtSsn, 9, 0)
						If PbtRefYear IsNot Nothing Then
							' The QDBI year is 4 characters and goes through VBStrToQDBIYear with
							' "XXXX". The HP layout keeps only 2 characters of PbtRefYear.
							.PbtRefYear = QSSHPNET.VBStrToQDBIYear(PbtRefYear.PadRight(4), "XXXX")
						Else
							.PbtRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						End If
						If PbtNo IsNot Nothing Then
							.PbtNo = QSSHPNET.VBStrToHPStr(PbtNo.PadRight(4), 4)
						Else
							.PbtNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtSite IsNot Nothing Then
							.PbtSite = QSSHPNET.VBStrToHPStr(PbtSite.PadRight(4), 4)
						Else
							.PbtSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtType IsNot Nothing Then
							.PbtType = QSSHPNET.VBStrToHPStr(PbtType.PadRight(4), 4)
						Else
							.PbtType = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtOveride IsNot Nothing Then
							.PbtOveride = QSSHPNET.VBStrToHPStr(PbtOveride.PadRight(2), 2)
						Else
							.PbtOveride = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						' QDBI stores the amounts with VarToQDBISignedNum, while HP uses
						' VarToCOMP3, so the same Double comes out with different encodings in the
						' two layouts.
						.PbtRate = QSSHPNET.VarToQDBISignedNum(PbtRate, 5, 2)
						.PbtUnits = QSSHPNET.VarToQDBISignedNum(PbtUnits, 5, 2)
						.PbtHoursPerDay = QSSHPNET.VarToQDBISignedNum(PbtHoursPerDay, 5, 2)
						.PbtPayment = QSSHPNET.VarToQDBISignedNum(PbtPayment, 5, 2)
						If PbtRateType IsNot Nothing Then
							.PbtRateType = QSSHPNET.VBStrToHPStr(PbtRateType.PadRight(2), 2)
						Else
							.PbtRateType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If PbtAcctclass IsNot Nothing Then
							' The account class is 50 wide here but 40 in the HP layout.
							.PbtAcctclass = QSSHPNET.VBStrToHPStr(PbtAcctclass.PadRight(50), 50)
						Else
							.PbtAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
						End If
						If PbtPayType IsNot Nothing Then
							.PbtPayType = QSSHPNET.VBStrToHPStr(PbtPayType.PadRight(4), 4)
						Else
							.PbtPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						.PbtSubSsn = QSSHPNET.VarToHPUnsignedNum(PbtSubSsn, 9, 0)
						' Dates go through VBDateToHPUnsignedNum in QDBI and VBDateToCOMP in HP.
						' An unset Date field passes Date's default value to the helper rather
						' than being skipped.
						.PbtSubDateBeg = QSSHPNET.VBDateToHPUnsignedNum(PbtSubDateBeg)
						.PbtSubDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PbtSubDateEnd)
						If PbtStaDedProfile IsNot Nothing Then
							.PbtStaDedProfile = QSSHPNET.VBStrToHPStr(PbtStaDedProfile.PadRight(6), 6)
						Else
							.PbtStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
						End If
						If PbtPosted IsNot Nothing Then
							.PbtPosted = QSSHPNET.VBStrToHPStr(PbtPosted.PadRight(6), 6)
						Else
							.PbtPosted = QSSHPNET.VBStrToHPStr(Space(6), 6)
						End If
						If PbtRfu IsNot Nothing Then
							.PbtRfu = QSSHPNET.VBStrToHPStr(PbtRfu.PadRight(2), 2)
						Else
							.PbtRfu = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						.PbtAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PbtAuditDate)
						' The audit time is written as an 8-digit unsigned number with no
						' decimals.
						.PbtAuditTime = QSSHPNET.VarToHPUnsignedNum(PbtAuditTime, 8, 0)
						If PbtAuditId IsNot Nothing Then
							' The audit id is 8 wide in QDBI but 4 in the HP layout.
							.PbtAuditId = QSSHPNET.VBStrToHPStr(PbtAuditId.PadRight(8), 8)
						Else
							.PbtAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
					End With
					' The result is read from the shared buffer straight after the With block has
					' set its fields.
					sResult = sQDBIInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else
				' The HP branch writes every public data field, including the second reference
				' group that QDBI leaves out.
				Try
					With sHPInt
						If PbtDiSsn IsNot Nothing Then
							.PbtDiSsn = QSSHPNET.VBStrToHPStr(PbtDiSsn.PadRight(2), 2)
						Else
							.PbtDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						' The SSN is split into a 1-digit lead field and a 9-digit field, each
						' converted as an unsigned number with no decimals.
						.PbtSsn0 = QSSHPNET.VarToHPUnsignedNum(PbtSsn0, 1, 0)
						.PbtSsn = QSSHPNET.VarToHPUnsignedNum(PbtSsn, 9, 0)
						If PbtDiSsn2 IsNot Nothing Then
							.PbtDiSsn2 = QSSHPNET.VBStrToHPStr(PbtDiSsn2.PadRight(2), 2)
						Else
							.PbtDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						.PbtSsn02 = QSSHPNET.VarToHPUnsignedNum(PbtSsn02, 1, 0)
						.PbtSsn2 = QSSHPNET.VarToHPUnsignedNum(PbtSsn2, 9, 0)
						If PbtRefYear IsNot Nothing Then
							.PbtRefYear = QSSHPNET.VBStrToHPStr(PbtRefYear.PadRight(2), 2)
						Else
							.PbtRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If PbtNo IsNot Nothing Then
							.PbtNo = QSSHPNET.VBStrToHPStr(PbtNo.PadRight(4), 4)
						Else
							.PbtNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtSite IsNot Nothing Then
							.PbtSite = QSSHPNET.VBStrToHPStr(PbtSite.PadRight(4), 4)
						Else
							.PbtSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtRefDist2 IsNot Nothing Then
							.PbtRefDist2 = QSSHPNET.VBStrToHPStr(PbtRefDist2.PadRight(2), 2)
						Else
							.PbtRefDist2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If PbtRefYear2 IsNot Nothing Then
							.PbtRefYear2 = QSSHPNET.VBStrToHPStr(PbtRefYear2.PadRight(2), 2)
						Else
							.PbtRefYear2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If PbtNo2 IsNot Nothing Then
							.PbtNo2 = QSSHPNET.VBStrToHPStr(PbtNo2.PadRight(4), 4)
						Else
							.PbtNo2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtSite2 IsNot Nothing Then
							.PbtSite2 = QSSHPNET.VBStrToHPStr(PbtSite2.PadRight(4), 4)
						Else
							.PbtSite2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtType IsNot Nothing Then
							.PbtType = QSSHPNET.VBStrToHPStr(PbtType.PadRight(4), 4)
						Else
							.PbtType = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						If PbtOveride IsNot Nothing Then
							.PbtOveride = QSSHPNET.VBStrToHPStr(PbtOveride.PadRight(2), 2)
						Else
							.PbtOveride = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						' The HP layout stores the amounts with VarToCOMP3, using the same 5
						' digits and 2 decimals as QDBI.
						.PbtRate = QSSHPNET.VarToCOMP3(PbtRate, 5, 2)
						.PbtUnits = QSSHPNET.VarToCOMP3(PbtUnits, 5, 2)
						.PbtHoursPerDay = QSSHPNET.VarToCOMP3(PbtHoursPerDay, 5, 2)
						.PbtPayment = QSSHPNET.VarToCOMP3(PbtPayment, 5, 2)
						If PbtRateType IsNot Nothing Then
							.PbtRateType = QSSHPNET.VBStrToHPStr(PbtRateType.PadRight(2), 2)
						Else
							.PbtRateType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If PbtAcctclass IsNot Nothing Then
							.PbtAcctclass = QSSHPNET.VBStrToHPStr(PbtAcctclass.PadRight(40), 40)
						Else
							.PbtAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
						End If
						If PbtPayType IsNot Nothing Then
							.PbtPayType = QSSHPNET.VBStrToHPStr(PbtPayType.PadRight(4), 4)
						Else
							.PbtPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						' The sub-SSN uses the same 1-digit plus 9-digit split as PbtSsn0 and
						' PbtSsn.
						.PbtSubSsn0 = QSSHPNET.VarToHPUnsignedNum(PbtSubSsn0, 1, 0)
						.PbtSubSsn = QSSHPNET.VarToHPUnsignedNum(PbtSubSsn, 9, 0)
						.PbtSubDateBeg = QSSHPNET.VBDateToCOMP(PbtSubDateBeg)
						.PbtSubDateEnd = QSSHPNET.VBDateToCOMP(PbtSubDateEnd)
						If PbtStaDedProfile IsNot Nothing Then
							.PbtStaDedProfile = QSSHPNET.VBStrToHPStr(PbtStaDedProfile.PadRight(6), 6)
						Else
							.PbtStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
						End If
						If PbtPosted IsNot Nothing Then
							.PbtPosted = QSSHPNET.VBStrToHPStr(PbtPosted.PadRight(6), 6)
						Else
							.PbtPosted = QSSHPNET.VBStrToHPStr(Space(6), 6)
						End If
						If PbtRfu IsNot Nothing Then
							.PbtRfu = QSSHPNET.VBStrToHPStr(PbtRfu.PadRight(2), 2)
						Else
							.PbtRfu = QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						.PbtAuditDate = QSSHPNET.VBDateToCOMP(PbtAuditDate)
						' The audit time goes through VarToCOMP here, not VarToCOMP3 as the
						' amounts do, with 8 digits and no decimals.
						.PbtAuditTime = QSSHPNET.VarToCOMP(PbtAuditTime, 8, 0)
						If PbtAuditId IsNot Nothing Then
							.PbtAuditId = QSSHPNET.VBStrToHPStr(PbtAuditId.PadRight(4), 4)
						Else
							.PbtAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
					End With
					' As in the QDBI branch, the string is taken from the shared HP buffer
					' straight after it is filled.
					sResult = sHPInt.AsString()
				Catch ex As Exception
					MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If
			' Each branch either sets sResult or throws, so a value is always assigned before this
			' return.
			Return sResult
		End Function

	End Structure

#End Region

End Class
