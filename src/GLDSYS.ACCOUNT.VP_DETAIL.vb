' Converts one account record, held in public fields, into a packed fixed-layout string, using one
' of two record layouts chosen by a format name. AsString copies each field into one of two shared
' layout structures and returns that structure's own AsString. Each text field is padded to its
' layout width, or replaced by blanks when Nothing. GetSize reports the marshaled size of the same
' layout that AsString would choose. A nested helper converts between byte arrays and strings.
' Every failure is shown in a message box and then rethrown as an ApplicationException that
' carries the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
	Partial Public Structure ACCOUNT
		Implements IMasterfileRetriever

		''' <summary>
		''' Tag, ExtraData and IsDirty are never written by AsString, so they do not appear in the
		''' packed output.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		''' <summary>
		''' The text fields from Dist on are padded right with spaces to their layout width in
		''' AsString, or replaced by that many spaces when Nothing.
		''' </summary>
		Public Dist As String
		Public Year As String
		Public Acctclass As String
		Public DiNo As String
		''' <summary>
		''' DiNo, YrNo, PiDiNo and PiFyNo are written only in the non-QDBI layout; the QDBI branch
		''' leaves them out.
		''' </summary>
		Public YrNo As String
		Public PiDiNo As String
		Public PiFyNo As String
		Public PseudoCode As String
		Public Status As String
		Public RollFlag As String
		Public CloseDate As Date
		''' <summary>
		''' The seven amounts, App through PreEnc, are encoded with the same arguments 13 and 2 in
		''' both layouts.
		''' </summary>
		Public App As Double
		Public Rev As Double
		Public Work As Double
		Public Exp As Double
		Public Pend As Double
		Public Enc As Double
		Public PreEnc As Double
		Public Desc As String
		Public StCode As String
		Public DateLastUsed As Date
		''' <summary>
		''' The time fields are integers encoded with arguments 8 and 0, while the Date fields go
		''' through the date converters.
		''' </summary>
		Public TimeLastUsed As Integer
		Public LastProcessName As String
		Public OprLastUsed As String
		Public DateChanged As Date
		Public OprChanged As String
		Public TimeChanged As Integer

		''' <summary>
		''' These buffers are shared by every ACCOUNT instance. Each AsString call overwrites the
		''' fields it sets before it packs the result.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

		''' <summary>
		''' Only this constructor allocates Tag and ExtraData; an ACCOUNT left at its default value
		''' has both as Nothing. The argument is not read.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub

		''' <summary>
		''' Returns the size of the packed structure for the given format
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' This trims and upper-cases, as AsString does, so "qdbi" or " QDBI" here
			' reports the QDBI layout size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' Marshal.SizeOf measures the shared instance's type, so the result follows
					' the layout declaration, not the values currently stored in it.
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					' The message box appears before the rethrow, so callers still receive the
					' failure as an ApplicationException.
					MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' Any other format name, including an empty one, reports the HP layout size,
					' which matches AsString's Case Else.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function

		''' <summary>
		''' Returns the current structure packed as String
		''' </summary>
		''' <param name="DataFormatString">Constant string that defines the return format. Any DB format eg QDBI, MPE, etc</param>
		''' <remarks>If we have different classes for reading different databases, then the module calling this routine does not need to know which class it is reading from.</remarks>
		Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
			' The format name is trimmed and upper-cased, so "qdbi " selects QDBI. Every other
			' value falls to Case Else.
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try
						With sQDBIInt
							' Example: Dist "7" becomes "7  " before it is converted with width 3
							' and the "0" argument, and Nothing becomes three spaces. PadRight
							' only lengthens, so a longer value reaches the converter unchanged.
							If (Dist IsNot Nothing) Then .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False) Else .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
							' Year uses the year converter with the "XXXX" argument, not the plain
							' string converter used for the other text fields.
							If (Year IsNot Nothing) Then .Year = QSSHPNET.VBStrToQDBIYear(Year.PadRight(4), "XXXX") Else .Year = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
							' QDBI widths differ from the other layout: Acctclass is 50 against
							' 40, PseudoCode 24 against 12, StCode 24 against 8, and OprLastUsed
							' and OprChanged 8 against 4.
							If (Acctclass IsNot Nothing) Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
							If (PseudoCode IsNot Nothing) Then .PseudoCode = QSSHPNET.VBStrToHPStr(PseudoCode.PadRight(24), 24) Else .PseudoCode = QSSHPNET.VBStrToHPStr(Space(24), 24)
							If (Status IsNot Nothing) Then .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1) Else .Status = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (RollFlag IsNot Nothing) Then .RollFlag = QSSHPNET.VBStrToHPStr(RollFlag.PadRight(1), 1) Else .RollFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Dates and the two times use the unsigned converters, while the
							' amounts below use the signed one.
							.CloseDate = QSSHPNET.VBDateToHPUnsignedNum(CloseDate)
							.App = QSSHPNET.VarToQDBISignedNum(App, 13, 2)
							.Rev = QSSHPNET.VarToQDBISignedNum(Rev, 13, 2)
							.Work = QSSHPNET.VarToQDBISignedNum(Work, 13, 2)
							.Exp = QSSHPNET.VarToQDBISignedNum(Exp, 13, 2)
							.Pend = QSSHPNET.VarToQDBISignedNum(Pend, 13, 2)
							.Enc = QSSHPNET.VarToQDBISignedNum(Enc, 13, 2)
							.PreEnc = QSSHPNET.VarToQDBISignedNum(PreEnc, 13, 2)
							If (Desc IsNot Nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
							If (StCode IsNot Nothing) Then .StCode = QSSHPNET.VBStrToHPStr(StCode.PadRight(24), 24) Else .StCode = QSSHPNET.VBStrToHPStr(Space(24), 24)
							.DateLastUsed = QSSHPNET.VBDateToHPUnsignedNum(DateLastUsed)
							.TimeLastUsed = QSSHPNET.VarToHPUnsignedNum(TimeLastUsed, 8, 0)
							If (LastProcessName IsNot Nothing) Then .LastProcessName = QSSHPNET.VBStrToHPStr(LastProcessName.PadRight(8), 8) Else .LastProcessName = QSSHPNET.VBStrToHPStr(Space(8), 8)
							If (OprLastUsed IsNot Nothing) Then .OprLastUsed = QSSHPNET.VBStrToHPStr(OprLastUsed.PadRight(8), 8) Else .OprLastUsed = QSSHPNET.VBStrToHPStr(Space(8), 8)
							.DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
							If (OprChanged IsNot Nothing) Then .OprChanged = QSSHPNET.VBStrToHPStr(OprChanged.PadRight(8), 8) Else .OprChanged = QSSHPNET.VBStrToHPStr(Space(8), 8)
							.TimeChanged = QSSHPNET.VarToHPUnsignedNum(TimeChanged, 8, 0)
							' The packed text comes from the layout structure's own AsString,
							' called after all of the assignments above.
							Return sQDBIInt.AsString
						End With
					Catch ex As Exception
						' Any conversion failure is shown, then wrapped with the structure name
						' and the original stack trace.
						MsgBox("Error in public AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				Case Else
					Try
						With sHPInt
							' In this layout Dist and Year are both two characters, and the four
							' fields that the QDBI branch skips are written.
							If (Dist IsNot Nothing) Then .Dist = VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = VBStrToHPStr(Space(2), 2)
							If (Year IsNot Nothing) Then .Year = VBStrToHPStr(Year.PadRight(2), 2) Else .Year = VBStrToHPStr(Space(2), 2)
							If (Acctclass IsNot Nothing) Then .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40) Else .Acctclass = VBStrToHPStr(Space(40), 40)
							If (DiNo IsNot Nothing) Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2)
							If (YrNo IsNot Nothing) Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = VBStrToHPStr(Space(2), 2)
							If (PiDiNo IsNot Nothing) Then .PiDiNo = VBStrToHPStr(PiDiNo.PadRight(2), 2) Else .PiDiNo = VBStrToHPStr(Space(2), 2)
							If (PiFyNo IsNot Nothing) Then .PiFyNo = VBStrToHPStr(PiFyNo.PadRight(2), 2) Else .PiFyNo = VBStrToHPStr(Space(2), 2)
							If (PseudoCode IsNot Nothing) Then .PseudoCode = VBStrToHPStr(PseudoCode.PadRight(12), 12) Else .PseudoCode = VBStrToHPStr(Space(12), 12)
							If (Status IsNot Nothing) Then .Status = VBStrToHPStr(Status.PadRight(1), 1) Else .Status = VBStrToHPStr(Space(1), 1)
							If (RollFlag IsNot Nothing) Then .RollFlag = VBStrToHPStr(RollFlag.PadRight(1), 1) Else .RollFlag = VBStrToHPStr(Space(1), 1)
							' Dates use VBDateToCOMP, and the amounts use VarToCOMP3 with the same
							' 13 and 2 arguments that the QDBI branch passes to its signed
							' converter.
							.CloseDate = VBDateToCOMP(CloseDate)
							.App = VarToCOMP3(App, 13, 2)
							.Rev = VarToCOMP3(Rev, 13, 2)
							.Work = VarToCOMP3(Work, 13, 2)
							.Exp = VarToCOMP3(Exp, 13, 2)
							.Pend = VarToCOMP3(Pend, 13, 2)
							.Enc = VarToCOMP3(Enc, 13, 2)
							.PreEnc = VarToCOMP3(PreEnc, 13, 2)
							If (Desc IsNot Nothing) Then .Desc = VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = VBStrToHPStr(Space(30), 30)
							If (StCode IsNot Nothing) Then .StCode = VBStrToHPStr(StCode.PadRight(8), 8) Else .StCode = VBStrToHPStr(Space(8), 8)
							.DateLastUsed = VBDateToCOMP(DateLastUsed)
							.TimeLastUsed = VarToCOMP(TimeLastUsed, 8, 0)
							If (LastProcessName IsNot Nothing) Then .LastProcessName = VBStrToHPStr(LastProcessName.PadRight(8), 8) Else .LastProcessName = VBStrToHPStr(Space(8), 8)
							If (OprLastUsed IsNot Nothing) Then .OprLastUsed = VBStrToHPStr(OprLastUsed.PadRight(4), 4) Else .OprLastUsed = VBStrToHPStr(Space(4), 4)
							.DateChanged = VBDateToCOMP(DateChanged)
							If (OprChanged IsNot Nothing) Then .OprChanged = VBStrToHPStr(OprChanged.PadRight(4), 4) Else .OprChanged = VBStrToHPStr(Space(4), 4)
							.TimeChanged = VarToCOMP(TimeChanged, 8, 0)
							' The result is the HP layout's own AsString, taken after every field
							' above has been assigned.
							Return sHPInt.AsString
						End With
					Catch ex As Exception
						MsgBox("Error in public AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select
		End Function

	End Structure

	Partial Public Structure VP_DETAIL

		Partial Private Structure QDBIStruct

#Region "Byte Array Support Functions"
			''' <summary>
			''' Builds a string with one character per byte through Chr, so the result has the same
			''' length as the array; for example, bytes 65 and 66 give "AB".
			''' </summary>
			Private Shared Function ByteArrayToString(byteArray As Byte()) As String

				Try

					'length of the Struct
					Dim sizeOfMyStruct As Integer = Marshal.SizeOf(sQDBIInt)

					'Test for Nothing
					If (byteArray Is Nothing) Then
						' A Nothing array yields spaces as long as the marshaled size of sQDBIInt,
						' so callers still get a string of record size.
						Return New String(Space(1), sizeOfMyStruct)
					End If
					'loop through each byte and add to a simple string. does not retain null terminator bytes or string length.
					Dim s As String = ""
					For Each b As Byte In byteArray
						s &= Chr(b).ToString
					Next
					'return the string
					Return s

				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try
			End Function

			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, two
					' bytes per character, so "AB" gives the four bytes 65, 0, 66, 0.
					Return (New System.Text.UnicodeEncoding).GetBytes(str)
				Catch ex As Exception
					' As elsewhere, the failure is shown in a message box and then rethrown as an
					' ApplicationException.
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
#End Region

		End Structure

	End Structure

End Class
