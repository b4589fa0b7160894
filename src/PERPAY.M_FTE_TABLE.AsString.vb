' Turns one M_FTE_TABLE record into a fixed-layout string in one of two layouts, picked by the
' format name the caller passes. The single AsString method copies every field of the structure
' into one of two record buffers held as fields, sQDBIInt or sHPInt. Each value is converted
' through a QSSHPNET helper, and the method then returns that buffer's own AsString text. The
' buffers live on the structure, so each call overwrites what an earlier call left in the buffer
' it fills. Any conversion failure is shown in a message box and then rethrown.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


	Partial Public Structure M_FTE_TABLE
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


		''' <summary>
		''' Implements IMasterfileRetriever.AsString. The format name is matched after Trim and
		''' UCase, so " qdbi" and "QDBI" both pick the QDBI layout. Every other value, including an
		''' unknown name, goes to the Else branch, which builds the COMP3 layout. The result is
		''' whatever the filled buffer's AsString returns.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' This is the only name that selects the QDBI layout. It is compared with an
			' upper-cased, trimmed copy of the argument, so it must stay in upper case to ever
			' match.
			Const DF_QDBI As String = "QDBI"
			Dim TempDataFormatString As String

			TempDataFormatString = Trim(UCase(DataFormatString))
			Select Case TempDataFormatString
				Case DF_QDBI
					Try
						With sQDBIInt
							' FteDiNo is padded to 3 characters and passed to InflateString with
							' the fill "0". A Nothing value is replaced by three spaces, so the
							' field is always set. For example, "7" becomes "7  " before
							' inflation. The COMP3 branch uses a 2-character width here instead.
							If FteDiNo IsNot Nothing Then .FteDiNo = QSSHPNET.InflateString(FteDiNo.PadRight(3), 3, "0", False) Else .FteDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
							' FteCode has 2 characters in both layouts. Nothing becomes two
							' spaces, and "A" becomes "A " before conversion.
							If FteCode IsNot Nothing Then .FteCode = QSSHPNET.VBStrToHPStr(FteCode.PadRight(2), 2) Else .FteCode = QSSHPNET.VBStrToHPStr(Space(2), 2)

							' FteFromPer, FteToPer and FteAllowed are each read at positions 0
							' through 19 into buffer fields _1 to _20, so position n-1 lands in
							' field _n. If any of them is Nothing or has fewer than 20 entries,
							' the lookup raises and the Catch below handles it. The same 3, 4
							' arguments go to all 60 conversions here and in the COMP3 branch, so
							' a width change must be made in every one.
							.FteFromPer_1 = QSSHPNET.VarToQDBISignedNum(FteFromPer(0), 3, 4)
							.FteFromPer_2 = QSSHPNET.VarToQDBISignedNum(FteFromPer(1), 3, 4)
							.FteFromPer_3 = QSSHPNET.VarToQDBISignedNum(FteFromPer(2), 3, 4)
							.FteFromPer_4 = QSSHPNET.VarToQDBISignedNum(FteFromPer(3), 3, 4)
							.FteFromPer_5 = QSSHPNET.VarToQDBISignedNum(FteFromPer(4), 3, 4)
							.FteFromPer_6 = QSSHPNET.VarToQDBISignedNum(FteFromPer(5), 3, 4)
							.FteFromPer_7 = QSSHPNET.VarToQDBISignedNum(FteFromPer(6), 3, 4)
							.FteFromPer_8 = QSSHPNET.VarToQDBISignedNum(FteFromPer(7), 3, 4)
							.FteFromPer_9 = QSSHPNET.VarToQDBISignedNum(FteFromPer(8), 3, 4)
							.FteFromPer_10 = QSSHPNET.VarToQDBISignedNum(FteFromPer(9), 3, 4)
							.FteFromPer_11 = QSSHPNET.VarToQDBISignedNum(FteFromPer(10), 3, 4)
							.FteFromPer_12 = QSSHPNET.VarToQDBISignedNum(FteFromPer(11), 3, 4)
							.FteFromPer_13 = QSSHPNET.VarToQDBISignedNum(FteFromPer(12), 3, 4)
							.FteFromPer_14 = QSSHPNET.VarToQDBISignedNum(FteFromPer(13), 3, 4)
							.FteFromPer_15 = QSSHPNET.VarToQDBISignedNum(FteFromPer(14), 3, 4)
							.FteFromPer_16 = QSSHPNET.VarToQDBISignedNum(FteFromPer(15), 3, 4)
							.FteFromPer_17 = QSSHPNET.VarToQDBISignedNum(FteFromPer(16), 3, 4)
							.FteFromPer_18 = QSSHPNET.VarToQDBISignedNum(FteFromPer(17), 3, 4)
							.FteFromPer_19 = QSSHPNET.VarToQDBISignedNum(FteFromPer(18), 3, 4)
							.FteFromPer_20 = QSSHPNET.VarToQDBISignedNum(FteFromPer(19), 3, 4)
							' Same shift by one as above: FteToPer(19) fills FteToPer_20.
							.FteToPer_1 = QSSHPNET.VarToQDBISignedNum(FteToPer(0), 3, 4)
							.FteToPer_2 = QSSHPNET.VarToQDBISignedNum(FteToPer(1), 3, 4)
							.FteToPer_3 = QSSHPNET.VarToQDBISignedNum(FteToPer(2), 3, 4)
							.FteToPer_4 = QSSHPNET.VarToQDBISignedNum(FteToPer(3), 3, 4)
							.FteToPer_5 = QSSHPNET.VarToQDBISignedNum(FteToPer(4), 3, 4)
							.FteToPer_6 = QSSHPNET.VarToQDBISignedNum(FteToPer(5), 3, 4)
							.FteToPer_7 = QSSHPNET.VarToQDBISignedNum(FteToPer(6), 3, 4)
							.FteToPer_8 = QSSHPNET.VarToQDBISignedNum(FteToPer(7), 3, 4)
							.FteToPer_9 = QSSHPNET.VarToQDBISignedNum(FteToPer(8), 3, 4)
							.FteToPer_10 = QSSHPNET.VarToQDBISignedNum(FteToPer(9), 3, 4)
							.FteToPer_11 = QSSHPNET.VarToQDBISignedNum(FteToPer(10), 3, 4)
							.FteToPer_12 = QSSHPNET.VarToQDBISignedNum(FteToPer(11), 3, 4)
							.FteToPer_13 = QSSHPNET.VarToQDBISignedNum(FteToPer(12), 3, 4)
							.FteToPer_14 = QSSHPNET.VarToQDBISignedNum(FteToPer(13), 3, 4)
							.FteToPer_15 = QSSHPNET.VarToQDBISignedNum(FteToPer(14), 3, 4)
							.FteToPer_16 = QSSHPNET.VarToQDBISignedNum(FteToPer(15), 3, 4)
							.FteToPer_17 = QSSHPNET.VarToQDBISignedNum(FteToPer(16), 3, 4)
							.FteToPer_18 = QSSHPNET.VarToQDBISignedNum(FteToPer(17), 3, 4)
							.FteToPer_19 = QSSHPNET.VarToQDBISignedNum(FteToPer(18), 3, 4)
							.FteToPer_20 = QSSHPNET.VarToQDBISignedNum(FteToPer(19), 3, 4)
							.FteAllowed_1 = QSSHPNET.VarToQDBISignedNum(FteAllowed(0), 3, 4)
							.FteAllowed_2 = QSSHPNET.VarToQDBISignedNum(FteAllowed(1), 3, 4)
							.FteAllowed_3 = QSSHPNET.VarToQDBISignedNum(FteAllowed(2), 3, 4)
							.FteAllowed_4 = QSSHPNET.VarToQDBISignedNum(FteAllowed(3), 3, 4)
							.FteAllowed_5 = QSSHPNET.VarToQDBISignedNum(FteAllowed(4), 3, 4)
							.FteAllowed_6 = QSSHPNET.VarToQDBISignedNum(FteAllowed(5), 3, 4)
							.FteAllowed_7 = QSSHPNET.VarToQDBISignedNum(FteAllowed(6), 3, 4)
							.FteAllowed_8 = QSSHPNET.VarToQDBISignedNum(FteAllowed(7), 3, 4)
							.FteAllowed_9 = QSSHPNET.VarToQDBISignedNum(FteAllowed(8), 3, 4)
							.FteAllowed_10 = QSSHPNET.VarToQDBISignedNum(FteAllowed(9), 3, 4)
							.FteAllowed_11 = QSSHPNET.VarToQDBISignedNum(FteAllowed(10), 3, 4)
							.FteAllowed_12 = QSSHPNET.VarToQDBISignedNum(FteAllowed(11), 3, 4)
							.FteAllowed_13 = QSSHPNET.VarToQDBISignedNum(FteAllowed(12), 3, 4)
							.FteAllowed_14 = QSSHPNET.VarToQDBISignedNum(FteAllowed(13), 3, 4)
							.FteAllowed_15 = QSSHPNET.VarToQDBISignedNum(FteAllowed(14), 3, 4)
							.FteAllowed_16 = QSSHPNET.VarToQDBISignedNum(FteAllowed(15), 3, 4)
							.FteAllowed_17 = QSSHPNET.VarToQDBISignedNum(FteAllowed(16), 3, 4)
							.FteAllowed_18 = QSSHPNET.VarToQDBISignedNum(FteAllowed(17), 3, 4)
							.FteAllowed_19 = QSSHPNET.VarToQDBISignedNum(FteAllowed(18), 3, 4)
							.FteAllowed_20 = QSSHPNET.VarToQDBISignedNum(FteAllowed(19), 3, 4)
							' The QDBI layout takes 8 characters of FteAuditId, against 4 in the
							' COMP3 branch. PadRight only lengthens a value, so a longer id
							' reaches VBStrToHPStr unshortened.
							If FteAuditId IsNot Nothing Then .FteAuditId = QSSHPNET.VBStrToHPStr(FteAuditId.PadRight(8), 8) Else .FteAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
							' Date and time use the unsigned-number converters here. The COMP3
							' branch uses VBDateToCOMP and VarToCOMP, with the same 8, 0 arguments
							' for the time.
							.FteAuditDate = QSSHPNET.VBDateToHPUnsignedNum(FteAuditDate)
							.FteAuditTime = QSSHPNET.VarToHPUnsignedNum(FteAuditTime, 8, 0)

							' The text comes from the buffer, not from this structure. It is only
							' produced once every assignment above has succeeded.
							AsString = sQDBIInt.AsString
						End With
					Catch ex As Exception
						' The dialog shows the class, structure, message and stack trace. The call
						' waits here until the box is closed, and only then raises the exception.
						MsgBox("Error in public AsString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						' A new ApplicationException replaces the caught one without attaching it
						' as InnerException, so callers get the original message and stack trace
						' only as text.
						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try


				' Reached for any name other than QDBI, including an empty string, so a misspelled
				' QDBI also produces the COMP3 layout.
				Case Else		' QCOMP3
					Try
						' Only sHPInt is written in this branch. sQDBIInt keeps whatever an
						' earlier QDBI call stored.
						With sHPInt
							' FteDiNo here is 2 characters through VBStrToHPStr with no "0"
							' inflation. For example, "7" becomes "7 ".
							If FteDiNo IsNot Nothing Then .FteDiNo = QSSHPNET.VBStrToHPStr(FteDiNo.PadRight(2), 2) Else .FteDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If FteCode IsNot Nothing Then .FteCode = QSSHPNET.VBStrToHPStr(FteCode.PadRight(2), 2) Else .FteCode = QSSHPNET.VBStrToHPStr(Space(2), 2)

							' Same 0-to-19 into _1-to-_20 mapping as the QDBI branch, but each
							' value is packed with VarToCOMP3.
							.FteFromPer_1 = QSSHPNET.VarToCOMP3(FteFromPer(0), 3, 4)
							.FteFromPer_2 = QSSHPNET.VarToCOMP3(FteFromPer(1), 3, 4)
							.FteFromPer_3 = QSSHPNET.VarToCOMP3(FteFromPer(2), 3, 4)
							.FteFromPer_4 = QSSHPNET.VarToCOMP3(FteFromPer(3), 3, 4)
							.FteFromPer_5 = QSSHPNET.VarToCOMP3(FteFromPer(4), 3, 4)
							.FteFromPer_6 = QSSHPNET.VarToCOMP3(FteFromPer(5), 3, 4)
							.FteFromPer_7 = QSSHPNET.VarToCOMP3(FteFromPer(6), 3, 4)
							.FteFromPer_8 = QSSHPNET.VarToCOMP3(FteFromPer(7), 3, 4)
							.FteFromPer_9 = QSSHPNET.VarToCOMP3(FteFromPer(8), 3, 4)
							.FteFromPer_10 = QSSHPNET.VarToCOMP3(FteFromPer(9), 3, 4)
							.FteFromPer_11 = QSSHPNET.VarToCOMP3(FteFromPer(10), 3, 4)
							.FteFromPer_12 = QSSHPNET.VarToCOMP3(FteFromPer(11), 3, 4)
							.FteFromPer_13 = QSSHPNET.VarToCOMP3(FteFromPer(12), 3, 4)
							.FteFromPer_14 = QSSHPNET.VarToCOMP3(FteFromPer(13), 3, 4)
							.FteFromPer_15 = QSSHPNET.VarToCOMP3(FteFromPer(14), 3, 4)
							.FteFromPer_16 = QSSHPNET.VarToCOMP3(FteFromPer(15), 3, 4)
							.FteFromPer_17 = QSSHPNET.VarToCOMP3(FteFromPer(16), 3, 4)
							.FteFromPer_18 = QSSHPNET.VarToCOMP3(FteFromPer(17), 3, 4)
							.FteFromPer_19 = QSSHPNET.VarToCOMP3(FteFromPer(18), 3, 4)
							.FteFromPer_20 = QSSHPNET.VarToCOMP3(FteFromPer(19), 3, 4)
							.FteToPer_1 = QSSHPNET.VarToCOMP3(FteToPer(0), 3, 4)
							.FteToPer_2 = QSSHPNET.VarToCOMP3(FteToPer(1), 3, 4)
							.FteToPer_3 = QSSHPNET.VarToCOMP3(FteToPer(2), 3, 4)
							.FteToPer_4 = QSSHPNET.VarToCOMP3(FteToPer(3), 3, 4)
							.FteToPer_5 = QSSHPNET.VarToCOMP3(FteToPer(4), 3, 4)
							.FteToPer_6 = QSSHPNET.VarToCOMP3(FteToPer(5), 3, 4)
							.FteToPer_7 = QSSHPNET.VarToCOMP3(FteToPer(6), 3, 4)
							.FteToPer_8 = QSSHPNET.VarToCOMP3(FteToPer(7), 3, 4)
							.FteToPer_9 = QSSHPNET.VarToCOMP3(FteToPer(8), 3, 4)
							.FteToPer_10 = QSSHPNET.VarToCOMP3(FteToPer(9), 3, 4)
							.FteToPer_11 = QSSHPNET.VarToCOMP3(FteToPer(10), 3, 4)
							.FteToPer_12 = QSSHPNET.VarToCOMP3(FteToPer(11), 3, 4)
							.FteToPer_13 = QSSHPNET.VarToCOMP3(FteToPer(12), 3, 4)
							.FteToPer_14 = QSSHPNET.VarToCOMP3(FteToPer(13), 3, 4)
							.FteToPer_15 = QSSHPNET.VarToCOMP3(FteToPer(14), 3, 4)
							.FteToPer_16 = QSSHPNET.VarToCOMP3(FteToPer(15), 3, 4)
							.FteToPer_17 = QSSHPNET.VarToCOMP3(FteToPer(16), 3, 4)
							.FteToPer_18 = QSSHPNET.VarToCOMP3(FteToPer(17), 3, 4)
							.FteToPer_19 = QSSHPNET.VarToCOMP3(FteToPer(18), 3, 4)
							.FteToPer_20 = QSSHPNET.VarToCOMP3(FteToPer(19), 3, 4)
							.FteAllowed_1 = QSSHPNET.VarToCOMP3(FteAllowed(0), 3, 4)
							.FteAllowed_2 = QSSHPNET.VarToCOMP3(FteAllowed(1), 3, 4)
							.FteAllowed_3 = QSSHPNET.VarToCOMP3(FteAllowed(2), 3, 4)
							.FteAllowed_4 = QSSHPNET.VarToCOMP3(FteAllowed(3), 3, 4)
							.FteAllowed_5 = QSSHPNET.VarToCOMP3(FteAllowed(4), 3, 4)
							.FteAllowed_6 = QSSHPNET.VarToCOMP3(FteAllowed(5), 3, 4)
							.FteAllowed_7 = QSSHPNET.VarToCOMP3(FteAllowed(6), 3, 4)
							.FteAllowed_8 = QSSHPNET.VarToCOMP3(FteAllowed(7), 3, 4)
							.FteAllowed_9 = QSSHPNET.VarToCOMP3(FteAllowed(8), 3, 4)
							.FteAllowed_10 = QSSHPNET.VarToCOMP3(FteAllowed(9), 3, 4)
							.FteAllowed_11 = QSSHPNET.VarToCOMP3(FteAllowed(10), 3, 4)
							.FteAllowed_12 = QSSHPNET.VarToCOMP3(FteAllowed(11), 3, 4)
							.FteAllowed_13 = QSSHPNET.VarToCOMP3(FteAllowed(12), 3, 4)
							.FteAllowed_14 = QSSHPNET.VarToCOMP3(FteAllowed(13), 3, 4)
							.FteAllowed_15 = QSSHPNET.VarToCOMP3(FteAllowed(14), 3, 4)
							.FteAllowed_16 = QSSHPNET.VarToCOMP3(FteAllowed(15), 3, 4)
							.FteAllowed_17 = QSSHPNET.VarToCOMP3(FteAllowed(16), 3, 4)
							.FteAllowed_18 = QSSHPNET.VarToCOMP3(FteAllowed(17), 3, 4)
							.FteAllowed_19 = QSSHPNET.VarToCOMP3(FteAllowed(18), 3, 4)
							.FteAllowed_20 = QSSHPNET.VarToCOMP3(FteAllowed(19), 3, 4)
							' This layout keeps 4 characters of the audit id, half the QDBI width.
							' Nothing becomes four spaces.
							If FteAuditId IsNot Nothing Then .FteAuditId = QSSHPNET.VBStrToHPStr(FteAuditId.PadRight(4), 4) Else .FteAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
							.FteAuditDate = QSSHPNET.VBDateToCOMP(FteAuditDate)
							.FteAuditTime = QSSHPNET.VarToCOMP(FteAuditTime, 8, 0)

							' Returns the COMP3 buffer's text once all fields above are set.
							AsString = sHPInt.AsString
						End With
					Catch ex As Exception
						' The handling is the same as in the QDBI branch. The text does not say
						' which layout failed, so the stack trace is the only clue.
						MsgBox("Error in public AsString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try

			End Select
		End Function

	End Structure


End Class
