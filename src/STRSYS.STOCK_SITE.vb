' Converts a STOCK_SITE to and from a fixed-width record string in one of two layouts, chosen by a
' format name. AsString copies each field into a working record (sQDBIInt or sHPInt), padding or
' blanking strings and encoding numbers and dates, then returns that record's string form.
' FromString goes the other way: it parses the string into the working record and decodes each
' field into a new STOCK_SITE. ObjectToString and StringToObject pass the interface calls straight
' to these two. The working records belong to the structure, so each call overwrites whatever a
' previous call left in them.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System
Imports Microsoft.VisualBasic

Partial Public Class STRSYS

	Partial Public Structure STOCK_SITE
		Implements IMasterfileRetriever
		'==========================================
		' IMasterfileRetriever Support
		'==========================================
		'= Used for string conversions, do not refernce directly
		'= Used for string conversions, do not refernce directly
		''' <summary>
		''' Only "QDBI" selects the QDBI layout, ignoring case and surrounding spaces. Any other
		''' value, including an empty one, selects the HP layout.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

			Dim UCaseStr As String = Trim(UCase(DataFormatString))

			If UCaseStr = "QDBI" Then
				Try


					With sQDBIInt
						' DiNo is the one QDBI field widened on the way out: it is padded to 3 and
						' passed to InflateString with width 3 and fill "0", where the HP layout
						' keeps 2 characters. FromString undoes this with DeflateString to width
						' 2, so a round trip returns a 2-character district.
						If DiNo IsNot Nothing Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False) Else .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
						' Every string field follows one pattern: Nothing becomes spaces of the
						' field width, anything else is right-padded to that width. PadRight never
						' shortens, so a longer value reaches the converter at its full length.
						If WhNo IsNot Nothing Then .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2) Else .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' The QDBI year is 4 characters and goes through VBStrToQDBIYear with the
						' "XXXX" argument, while the HP layout stores YrNo as a plain 2-character
						' string.
						If YrNo IsNot Nothing Then .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						If SkNo IsNot Nothing Then .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6) Else .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
						If No IsNot Nothing Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 4) Else .No = QSSHPNET.VBStrToHPStr(Space(3), 4)
						' QDBI stores the four issue quantities as signed numbers 9 wide with 2
						' decimal places, and FromString reads them back with scale 2. The HP
						' layout uses COMP with scale 0, so fractions survive only in the QDBI
						' layout.
						.LowIssue = QSSHPNET.VarToQDBISignedNum(LowIssue, 9, 2)
						.HighIssue = QSSHPNET.VarToQDBISignedNum(HighIssue, 9, 2)
						.MaxIssue = QSSHPNET.VarToQDBISignedNum(MaxIssue, 9, 2)
						.MaxIbissue = QSSHPNET.VarToQDBISignedNum(MaxIbissue, 9, 2)
						If OverrideLi IsNot Nothing Then .OverrideLi = QSSHPNET.VBStrToHPStr(OverrideLi.PadRight(2), 2) Else .OverrideLi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If OverrideHi IsNot Nothing Then .OverrideHi = QSSHPNET.VBStrToHPStr(OverrideHi.PadRight(2), 2) Else .OverrideHi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If OverrideMi IsNot Nothing Then .OverrideMi = QSSHPNET.VBStrToHPStr(OverrideMi.PadRight(2), 2) Else .OverrideMi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If OverrideMibi IsNot Nothing Then .OverrideMibi = QSSHPNET.VBStrToHPStr(OverrideMibi.PadRight(2), 2) Else .OverrideMibi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Dates are written as unsigned numbers here and as COMP in the HP layout,
						' and each is read back by the matching decoder in FromString.
						.DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
						.DateChged = QSSHPNET.VBDateToHPUnsignedNum(DateChged)
						' Operator ids are 8 characters in the QDBI layout but 4 in the HP layout,
						' so an id longer than 4 characters depends on the HP converter for its
						' fit.
						If OprIdAdd IsNot Nothing Then .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8) Else .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If OprIdChg IsNot Nothing Then .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8) Else .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8)
						' The QDBI branch sets no Rfu field, and the string is returned straight
						' after TimeStamp.
						.TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
						' Leave spaces for rfu
						Return (sQDBIInt.AsString())
					End With
				Catch e As Exception
					' The message box blocks until the user dismisses it, and only then is the
					' exception rethrown. The new ApplicationException carries the original
					' message and stack trace as text, not as an InnerException.
					MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			Else
				Try


					' Unlike QDBI, the HP record has its own fields for SkDist, SkWhouse, SkYear,
					' SkStock, Dist, Whouse, Year and Rfu, so each is written on its own.
					With sHPInt
						If DiNo IsNot Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If WhNo IsNot Nothing Then .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2) Else .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If YrNo IsNot Nothing Then .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If SkNo IsNot Nothing Then .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6) Else .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
						If No IsNot Nothing Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(4), 4) Else .No = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If SkDist IsNot Nothing Then .SkDist = QSSHPNET.VBStrToHPStr(SkDist.PadRight(2), 2) Else .SkDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If SkWhouse IsNot Nothing Then .SkWhouse = QSSHPNET.VBStrToHPStr(SkWhouse.PadRight(2), 2) Else .SkWhouse = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If SkYear IsNot Nothing Then .SkYear = QSSHPNET.VBStrToHPStr(SkYear.PadRight(2), 2) Else .SkYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If SkStock IsNot Nothing Then .SkStock = QSSHPNET.VBStrToHPStr(SkStock.PadRight(6), 6) Else .SkStock = QSSHPNET.VBStrToHPStr(Space(6), 6)
						If Dist IsNot Nothing Then .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Whouse IsNot Nothing Then .Whouse = QSSHPNET.VBStrToHPStr(Whouse.PadRight(2), 2) Else .Whouse = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Year IsNot Nothing Then .Year = QSSHPNET.VBStrToHPStr(Year.PadRight(2), 2) Else .Year = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' VarToCOMP uses width 9 and scale 0 for the issue quantities, matching
						' the COMPToVar calls with scale 0 in FromString.
						.LowIssue = QSSHPNET.VarToCOMP(LowIssue, 9, 0)
						.HighIssue = QSSHPNET.VarToCOMP(HighIssue, 9, 0)
						.MaxIssue = QSSHPNET.VarToCOMP(MaxIssue, 9, 0)
						.MaxIbissue = QSSHPNET.VarToCOMP(MaxIbissue, 9, 0)
						If OverrideLi IsNot Nothing Then .OverrideLi = QSSHPNET.VBStrToHPStr(OverrideLi.PadRight(2), 2) Else .OverrideLi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If OverrideHi IsNot Nothing Then .OverrideHi = QSSHPNET.VBStrToHPStr(OverrideHi.PadRight(2), 2) Else .OverrideHi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If OverrideMi IsNot Nothing Then .OverrideMi = QSSHPNET.VBStrToHPStr(OverrideMi.PadRight(2), 2) Else .OverrideMi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If OverrideMibi IsNot Nothing Then .OverrideMibi = QSSHPNET.VBStrToHPStr(OverrideMibi.PadRight(2), 2) Else .OverrideMibi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
						.DateChged = QSSHPNET.VBDateToCOMP(DateChged)
						If OprIdAdd IsNot Nothing Then .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4) Else .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If OprIdChg IsNot Nothing Then .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4) Else .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4)
						.TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
						' Rfu fills 40 characters, and a Nothing value becomes 40 spaces, so the
						' HP record always has its full length.
						If Rfu IsNot Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)
						Return (sHPInt.AsString())
					End With
				Catch e As Exception
					MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				End Try
			End If
		End Function
		''' <summary>
		''' Builds a new STOCK_SITE from the parsed record instead of changing this instance's
		''' fields. The working record is still replaced as a side effect, and the same layout rule
		''' as AsString applies to DataFormatString.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STOCK_SITE

			Try


				Dim result As New STOCK_SITE

				Dim UCaseStr As String = Trim(UCase(DataFormatString))
				If UCaseStr = "QDBI" Then
					' The whole string is parsed into the working record first, and every field
					' below is decoded from that copy.
					sQDBIInt = sQDBIInt.FromString(str)
					' DeflateString to width 2 with "0" reverses the 3-character InflateString
					' done in AsString.
					result.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
					result.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
					result.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo))
					result.SkNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkNo))
					result.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
					' The QDBI record has no separate stock-key or location fields, so SkDist and
					' Dist repeat DiNo, SkWhouse and Whouse repeat WhNo, SkYear and Year repeat
					' YrNo, and SkStock repeats SkNo. For example, a record whose district decodes
					' to "05" yields DiNo, SkDist and Dist all equal to "05".
					result.SkDist = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
					result.SkWhouse = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
					result.SkYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo))
					result.SkStock = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkNo))
					result.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
					result.Whouse = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
					result.Year = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo))
					' The decoded quantity is converted with CDbl, and scale 2 matches the 2
					' decimal places written by VarToQDBISignedNum.
					result.LowIssue = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LowIssue), 2))
					result.HighIssue = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HighIssue), 2))
					result.MaxIssue = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MaxIssue), 2))
					result.MaxIbissue = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MaxIbissue), 2))
					result.OverrideLi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideLi))
					result.OverrideHi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideHi))
					result.OverrideMi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideMi))
					result.OverrideMibi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideMibi))
					result.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
					result.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
					result.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
					result.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
					' TimeStamp is narrowed with CInt, so a decoded value outside the Integer
					' range raises an exception, which the Catch below reports and rethrows.
					result.TimeStamp = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0))
					' rfu is not in the qdbi structure as of 8-17-04


				Else
					' In the HP layout every STOCK_SITE field has its own slot in the record and
					' is decoded from that slot.
					sHPInt = sHPInt.FromString(str)
					result.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
					result.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
					result.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
					result.SkNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkNo))
					result.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
					result.SkDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkDist))
					result.SkWhouse = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkWhouse))
					result.SkYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkYear))
					result.SkStock = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkStock))
					result.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
					result.Whouse = QSSHPNET.HPStrToVBStr(New String(sHPInt.Whouse))
					result.Year = QSSHPNET.HPStrToVBStr(New String(sHPInt.Year))
					' COMPToVar with scale 0 mirrors VarToCOMP in AsString, and CDbl gives the
					' Double the structure holds.
					result.LowIssue = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.LowIssue), 0))
					result.HighIssue = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.HighIssue), 0))
					result.MaxIssue = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.MaxIssue), 0))
					result.MaxIbissue = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.MaxIbissue), 0))
					result.OverrideLi = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideLi))
					result.OverrideHi = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideHi))
					result.OverrideMi = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideMi))
					result.OverrideMibi = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideMibi))
					result.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
					result.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
					result.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
					result.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
					result.TimeStamp = CInt(QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0))
					result.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
				End If
				' In the QDBI branch result.Rfu keeps its default of Nothing, which AsString later
				' writes as 40 spaces if the record is saved in the HP layout.
				FromString = result
			Catch e As Exception
				' Parse errors follow the same pattern as AsString: a blocking message box, then
				' an ApplicationException holding the original text and stack trace.
				MsgBox("Error in Public FromString.  Class>STRSYS and structure>STOCK_SITE.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
				Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STOCK_SITE.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString)
			End Try
		End Function
		''' <summary>
		''' Delegates to AsString, so the string comes from this instance's own fields and the obj
		''' argument is not read.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return (AsString(DataFormatString))
		End Function
		''' <summary>
		''' The STOCK_SITE that FromString returns is boxed to satisfy the interface return type, so
		''' callers must cast it back to reach its fields.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return (FromString(str, DataFormatString))
		End Function
		'==========================================
	End Structure

End Class
