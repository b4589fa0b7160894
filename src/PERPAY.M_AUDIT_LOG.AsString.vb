' Serializes one audit-log record into a single string in one of two fixed layouts, chosen by the
' format code passed to AsString. Each branch copies the structure's scalar fields and its three
' 30-slot arrays (dates, ids, times) into an interim record. The QDBI layout uses sQDBIInt and
' every other code uses sHPInt. Each value goes through a QSSHPNET conversion, and strings are
' padded to a fixed width. Only after every field is copied does it read that record's own
' AsString, which becomes the result. A failure in either branch shows a message box and then
' reaches the caller as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	#Region "MASTERFILE STRUCTURE"

	Partial Public Structure M_AUDIT_LOG
		Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Implements the interface's AsString for this structure. Control takes exactly one of two
		''' branches, and both write the fields in the same order: scalars, then dates, ids and
		''' times. Both then return the interim record's text. The QDBI layout gives MlogDiNo width
		''' 3 and each id width 8. The other layout uses widths 2 and 4 and also writes MlogSsn0.
		''' </summary>
		Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
			' Normalizing the code makes the check ignore case and surrounding spaces, so " qdbi "
			' picks the QDBI layout. Any other text, including a misspelled code, falls silently
			' to the second layout rather than raising an error.
			Dim dfs As String = Trim(UCase(DataFormatString))
			' Starts as vbNullString, but each branch either assigns it as its last step or
			' throws, so a normal return always carries an interim record's text.
			Dim asStringRet As String = vbNullString
			
			' The comparison is against the normalized code, so only "QDBI" after trimming and
			' upper-casing selects this first layout.
			If dfs = "QDBI" Then
				' The Try wraps every conversion, so an exception from any one field abandons the
				' whole record. Examples are an index past the end of one of the arrays, or a
				' conversion that rejects a value. Assignments already made to sQDBIInt before the
				' failure are not rolled back.
				Try
					' Every assignment inside this block targets sQDBIInt, the interim record
					' whose AsString produces the QDBI text.
					With sQDBIInt
						' A Nothing value is replaced by three spaces, so PadRight is never called
						' on Nothing. PadRight only lengthens: "7" becomes "7  " before
						' InflateString receives width 3 and fill "0". A value already longer than
						' 3 reaches InflateString unshortened, so what happens to the excess
						' depends on that call.
						If MlogDiNo IsNot Nothing Then .MlogDiNo = QSSHPNET.InflateString(MlogDiNo.PadRight(3), 3, "0", False) Else .MlogDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
						' MlogSsn goes through without a Nothing guard, with the same 9 and 0
						' arguments the second layout uses.
						.MlogSsn = QSSHPNET.VarToHPUnsignedNum(MlogSsn, 9, 0)
						' The key sequence is handled identically in both layouts: two characters,
						' with Nothing turned into two spaces, so "A" becomes "A ".
						If MlogAuditKeySeq IsNot Nothing Then .MlogAuditKeySeq = QSSHPNET.VBStrToHPStr(MlogAuditKeySeq.PadRight(2), 2) Else .MlogAuditKeySeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Field _n of the 30 date fields reads element n-1 of MlogAuditDate, so
						' the array needs indexes 0 through 29. A shorter array throws at the
						' first missing index, and a Nothing array throws on first access; both
						' end in the Catch below. Dates here use VBDateToHPUnsignedNum, while the
						' second layout uses VBDateToCOMP.
						.MlogAuditDate_1 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(0))
						.MlogAuditDate_2 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(1))
						.MlogAuditDate_3 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(2))
						.MlogAuditDate_4 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(3))
						.MlogAuditDate_5 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(4))
						.MlogAuditDate_6 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(5))
						.MlogAuditDate_7 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(6))
						.MlogAuditDate_8 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(7))
						.MlogAuditDate_9 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(8))
						.MlogAuditDate_10 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(9))
						.MlogAuditDate_11 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(10))
						.MlogAuditDate_12 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(11))
						.MlogAuditDate_13 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(12))
						.MlogAuditDate_14 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(13))
						.MlogAuditDate_15 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(14))
						.MlogAuditDate_16 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(15))
						.MlogAuditDate_17 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(16))
						.MlogAuditDate_18 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(17))
						.MlogAuditDate_19 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(18))
						.MlogAuditDate_20 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(19))
						.MlogAuditDate_21 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(20))
						.MlogAuditDate_22 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(21))
						.MlogAuditDate_23 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(22))
						.MlogAuditDate_24 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(23))
						.MlogAuditDate_25 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(24))
						.MlogAuditDate_26 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(25))
						.MlogAuditDate_27 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(26))
						.MlogAuditDate_28 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(27))
						.MlogAuditDate_29 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(28))
						.MlogAuditDate_30 = QSSHPNET.VBDateToHPUnsignedNum(MlogAuditDate(29))
						' Each of the 30 ids is guarded separately, so a Nothing element becomes
						' eight spaces instead of throwing. "AB" becomes "AB" plus six spaces. The
						' width here is 8, twice the 4 used for ids in the second layout, so the
						' same id occupies a different width in each layout.
						If MlogAuditId(0) IsNot Nothing Then .MlogAuditId_1 = QSSHPNET.VBStrToHPStr(MlogAuditId(0).PadRight(8), 8) Else .MlogAuditId_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(1) IsNot Nothing Then .MlogAuditId_2 = QSSHPNET.VBStrToHPStr(MlogAuditId(1).PadRight(8), 8) Else .MlogAuditId_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(2) IsNot Nothing Then .MlogAuditId_3 = QSSHPNET.VBStrToHPStr(MlogAuditId(2).PadRight(8), 8) Else .MlogAuditId_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(3) IsNot Nothing Then .MlogAuditId_4 = QSSHPNET.VBStrToHPStr(MlogAuditId(3).PadRight(8), 8) Else .MlogAuditId_4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(4) IsNot Nothing Then .MlogAuditId_5 = QSSHPNET.VBStrToHPStr(MlogAuditId(4).PadRight(8), 8) Else .MlogAuditId_5 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(5) IsNot Nothing Then .MlogAuditId_6 = QSSHPNET.VBStrToHPStr(MlogAuditId(5).PadRight(8), 8) Else .MlogAuditId_6 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(6) IsNot Nothing Then .MlogAuditId_7 = QSSHPNET.VBStrToHPStr(MlogAuditId(6).PadRight(8), 8) Else .MlogAuditId_7 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(7) IsNot Nothing Then .MlogAuditId_8 = QSSHPNET.VBStrToHPStr(MlogAuditId(7).PadRight(8), 8) Else .MlogAuditId_8 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(8) IsNot Nothing Then .MlogAuditId_9 = QSSHPNET.VBStrToHPStr(MlogAuditId(8).PadRight(8), 8) Else .MlogAuditId_9 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(9) IsNot Nothing Then .MlogAuditId_10 = QSSHPNET.VBStrToHPStr(MlogAuditId(9).PadRight(8), 8) Else .MlogAuditId_10 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(10) IsNot Nothing Then .MlogAuditId_11 = QSSHPNET.VBStrToHPStr(MlogAuditId(10).PadRight(8), 8) Else .MlogAuditId_11 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(11) IsNot Nothing Then .MlogAuditId_12 = QSSHPNET.VBStrToHPStr(MlogAuditId(11).PadRight(8), 8) Else .MlogAuditId_12 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(12) IsNot Nothing Then .MlogAuditId_13 = QSSHPNET.VBStrToHPStr(MlogAuditId(12).PadRight(8), 8) Else .MlogAuditId_13 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(13) IsNot Nothing Then .MlogAuditId_14 = QSSHPNET.VBStrToHPStr(MlogAuditId(13).PadRight(8), 8) Else .MlogAuditId_14 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(14) IsNot Nothing Then .MlogAuditId_15 = QSSHPNET.VBStrToHPStr(MlogAuditId(14).PadRight(8), 8) Else .MlogAuditId_15 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(15) IsNot Nothing Then .MlogAuditId_16 = QSSHPNET.VBStrToHPStr(MlogAuditId(15).PadRight(8), 8) Else .MlogAuditId_16 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(16) IsNot Nothing Then .MlogAuditId_17 = QSSHPNET.VBStrToHPStr(MlogAuditId(16).PadRight(8), 8) Else .MlogAuditId_17 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(17) IsNot Nothing Then .MlogAuditId_18 = QSSHPNET.VBStrToHPStr(MlogAuditId(17).PadRight(8), 8) Else .MlogAuditId_18 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(18) IsNot Nothing Then .MlogAuditId_19 = QSSHPNET.VBStrToHPStr(MlogAuditId(18).PadRight(8), 8) Else .MlogAuditId_19 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(19) IsNot Nothing Then .MlogAuditId_20 = QSSHPNET.VBStrToHPStr(MlogAuditId(19).PadRight(8), 8) Else .MlogAuditId_20 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(20) IsNot Nothing Then .MlogAuditId_21 = QSSHPNET.VBStrToHPStr(MlogAuditId(20).PadRight(8), 8) Else .MlogAuditId_21 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(21) IsNot Nothing Then .MlogAuditId_22 = QSSHPNET.VBStrToHPStr(MlogAuditId(21).PadRight(8), 8) Else .MlogAuditId_22 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(22) IsNot Nothing Then .MlogAuditId_23 = QSSHPNET.VBStrToHPStr(MlogAuditId(22).PadRight(8), 8) Else .MlogAuditId_23 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(23) IsNot Nothing Then .MlogAuditId_24 = QSSHPNET.VBStrToHPStr(MlogAuditId(23).PadRight(8), 8) Else .MlogAuditId_24 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(24) IsNot Nothing Then .MlogAuditId_25 = QSSHPNET.VBStrToHPStr(MlogAuditId(24).PadRight(8), 8) Else .MlogAuditId_25 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(25) IsNot Nothing Then .MlogAuditId_26 = QSSHPNET.VBStrToHPStr(MlogAuditId(25).PadRight(8), 8) Else .MlogAuditId_26 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(26) IsNot Nothing Then .MlogAuditId_27 = QSSHPNET.VBStrToHPStr(MlogAuditId(26).PadRight(8), 8) Else .MlogAuditId_27 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(27) IsNot Nothing Then .MlogAuditId_28 = QSSHPNET.VBStrToHPStr(MlogAuditId(27).PadRight(8), 8) Else .MlogAuditId_28 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(28) IsNot Nothing Then .MlogAuditId_29 = QSSHPNET.VBStrToHPStr(MlogAuditId(28).PadRight(8), 8) Else .MlogAuditId_29 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If MlogAuditId(29) IsNot Nothing Then .MlogAuditId_30 = QSSHPNET.VBStrToHPStr(MlogAuditId(29).PadRight(8), 8) Else .MlogAuditId_30 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						' Times fill fields _1 to _30 from indexes 0 to 29, with arguments 8 and
						' 0. Unlike ids they have no Nothing guard, so each element is passed to
						' the conversion as it stands.
						.MlogAuditTime_1 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(0), 8, 0)
						.MlogAuditTime_2 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(1), 8, 0)
						.MlogAuditTime_3 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(2), 8, 0)
						.MlogAuditTime_4 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(3), 8, 0)
						.MlogAuditTime_5 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(4), 8, 0)
						.MlogAuditTime_6 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(5), 8, 0)
						.MlogAuditTime_7 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(6), 8, 0)
						.MlogAuditTime_8 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(7), 8, 0)
						.MlogAuditTime_9 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(8), 8, 0)
						.MlogAuditTime_10 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(9), 8, 0)
						.MlogAuditTime_11 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(10), 8, 0)
						.MlogAuditTime_12 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(11), 8, 0)
						.MlogAuditTime_13 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(12), 8, 0)
						.MlogAuditTime_14 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(13), 8, 0)
						.MlogAuditTime_15 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(14), 8, 0)
						.MlogAuditTime_16 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(15), 8, 0)
						.MlogAuditTime_17 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(16), 8, 0)
						.MlogAuditTime_18 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(17), 8, 0)
						.MlogAuditTime_19 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(18), 8, 0)
						.MlogAuditTime_20 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(19), 8, 0)
						.MlogAuditTime_21 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(20), 8, 0)
						.MlogAuditTime_22 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(21), 8, 0)
						.MlogAuditTime_23 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(22), 8, 0)
						.MlogAuditTime_24 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(23), 8, 0)
						.MlogAuditTime_25 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(24), 8, 0)
						.MlogAuditTime_26 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(25), 8, 0)
						.MlogAuditTime_27 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(26), 8, 0)
						.MlogAuditTime_28 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(27), 8, 0)
						.MlogAuditTime_29 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(28), 8, 0)
						.MlogAuditTime_30 = QSSHPNET.VarToHPUnsignedNum(MlogAuditTime(29), 8, 0)
						' This is read only after every field above is set. Moving it earlier
						' would build the text from values the preceding lines had not yet
						' written.
						asStringRet = sQDBIInt.AsString
					End With
				Catch ex As Exception
					' MsgBox is modal, so the throw on the next line does not happen until the box
					' is dismissed.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' Callers receive an ApplicationException, not the original exception type.
					' The original message and stack trace survive only as text inside the new
					' message, so a Catch for a specific exception type around AsString will not
					' match.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try			
			Else
				' Second layout, taken for every code other than QDBI. It uses the same Try
				' structure and failure path as above, but writes to sHPInt.
				Try
					' Every assignment inside this block targets sHPInt, whose AsString supplies
					' the result for all non-QDBI codes.
					With sHPInt
						' MlogDiNo is two characters here and goes through VBStrToHPStr rather
						' than InflateString, so no "0" fill argument is passed. Nothing becomes
						' two spaces.
						If MlogDiNo IsNot Nothing Then .MlogDiNo = QSSHPNET.VBStrToHPStr(MlogDiNo.PadRight(2), 2) Else .MlogDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' MlogSsn0 is written only in this layout, and the QDBI branch never reads
						' it. It is passed with width argument 1 and, like MlogSsn on the next
						' line, has no Nothing guard.
						.MlogSsn0 = QSSHPNET.VarToHPUnsignedNum(MlogSsn0, 1, 0)
						.MlogSsn = QSSHPNET.VarToHPUnsignedNum(MlogSsn, 9, 0)
						If MlogAuditKeySeq IsNot Nothing Then .MlogAuditKeySeq = QSSHPNET.VBStrToHPStr(MlogAuditKeySeq.PadRight(2), 2) Else .MlogAuditKeySeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Dates use VBDateToCOMP here. The index rule is the same as in the first
						' layout: field _n reads MlogAuditDate(n-1), and all 30 indexes must
						' exist.
						.MlogAuditDate_1 = QSSHPNET.VBDateToCOMP(MlogAuditDate(0))
						.MlogAuditDate_2 = QSSHPNET.VBDateToCOMP(MlogAuditDate(1))
						.MlogAuditDate_3 = QSSHPNET.VBDateToCOMP(MlogAuditDate(2))
						.MlogAuditDate_4 = QSSHPNET.VBDateToCOMP(MlogAuditDate(3))
						.MlogAuditDate_5 = QSSHPNET.VBDateToCOMP(MlogAuditDate(4))
						.MlogAuditDate_6 = QSSHPNET.VBDateToCOMP(MlogAuditDate(5))
						.MlogAuditDate_7 = QSSHPNET.VBDateToCOMP(MlogAuditDate(6))
						.MlogAuditDate_8 = QSSHPNET.VBDateToCOMP(MlogAuditDate(7))
						.MlogAuditDate_9 = QSSHPNET.VBDateToCOMP(MlogAuditDate(8))
						.MlogAuditDate_10 = QSSHPNET.VBDateToCOMP(MlogAuditDate(9))
						.MlogAuditDate_11 = QSSHPNET.VBDateToCOMP(MlogAuditDate(10))
						.MlogAuditDate_12 = QSSHPNET.VBDateToCOMP(MlogAuditDate(11))
						.MlogAuditDate_13 = QSSHPNET.VBDateToCOMP(MlogAuditDate(12))
						.MlogAuditDate_14 = QSSHPNET.VBDateToCOMP(MlogAuditDate(13))
						.MlogAuditDate_15 = QSSHPNET.VBDateToCOMP(MlogAuditDate(14))
						.MlogAuditDate_16 = QSSHPNET.VBDateToCOMP(MlogAuditDate(15))
						.MlogAuditDate_17 = QSSHPNET.VBDateToCOMP(MlogAuditDate(16))
						.MlogAuditDate_18 = QSSHPNET.VBDateToCOMP(MlogAuditDate(17))
						.MlogAuditDate_19 = QSSHPNET.VBDateToCOMP(MlogAuditDate(18))
						.MlogAuditDate_20 = QSSHPNET.VBDateToCOMP(MlogAuditDate(19))
						.MlogAuditDate_21 = QSSHPNET.VBDateToCOMP(MlogAuditDate(20))
						.MlogAuditDate_22 = QSSHPNET.VBDateToCOMP(MlogAuditDate(21))
						.MlogAuditDate_23 = QSSHPNET.VBDateToCOMP(MlogAuditDate(22))
						.MlogAuditDate_24 = QSSHPNET.VBDateToCOMP(MlogAuditDate(23))
						.MlogAuditDate_25 = QSSHPNET.VBDateToCOMP(MlogAuditDate(24))
						.MlogAuditDate_26 = QSSHPNET.VBDateToCOMP(MlogAuditDate(25))
						.MlogAuditDate_27 = QSSHPNET.VBDateToCOMP(MlogAuditDate(26))
						.MlogAuditDate_28 = QSSHPNET.VBDateToCOMP(MlogAuditDate(27))
						.MlogAuditDate_29 = QSSHPNET.VBDateToCOMP(MlogAuditDate(28))
						.MlogAuditDate_30 = QSSHPNET.VBDateToCOMP(MlogAuditDate(29))
						' Ids are padded to 4 in this layout, so "A" becomes "A" plus three spaces
						' and Nothing becomes four spaces. An id longer than 4 is passed
						' unshortened to VBStrToHPStr with width 4.
						If MlogAuditId(0) IsNot Nothing Then .MlogAuditId_1 = QSSHPNET.VBStrToHPStr(MlogAuditId(0).PadRight(4), 4) Else .MlogAuditId_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(1) IsNot Nothing Then .MlogAuditId_2 = QSSHPNET.VBStrToHPStr(MlogAuditId(1).PadRight(4), 4) Else .MlogAuditId_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(2) IsNot Nothing Then .MlogAuditId_3 = QSSHPNET.VBStrToHPStr(MlogAuditId(2).PadRight(4), 4) Else .MlogAuditId_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(3) IsNot Nothing Then .MlogAuditId_4 = QSSHPNET.VBStrToHPStr(MlogAuditId(3).PadRight(4), 4) Else .MlogAuditId_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(4) IsNot Nothing Then .MlogAuditId_5 = QSSHPNET.VBStrToHPStr(MlogAuditId(4).PadRight(4), 4) Else .MlogAuditId_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(5) IsNot Nothing Then .MlogAuditId_6 = QSSHPNET.VBStrToHPStr(MlogAuditId(5).PadRight(4), 4) Else .MlogAuditId_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(6) IsNot Nothing Then .MlogAuditId_7 = QSSHPNET.VBStrToHPStr(MlogAuditId(6).PadRight(4), 4) Else .MlogAuditId_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(7) IsNot Nothing Then .MlogAuditId_8 = QSSHPNET.VBStrToHPStr(MlogAuditId(7).PadRight(4), 4) Else .MlogAuditId_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(8) IsNot Nothing Then .MlogAuditId_9 = QSSHPNET.VBStrToHPStr(MlogAuditId(8).PadRight(4), 4) Else .MlogAuditId_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(9) IsNot Nothing Then .MlogAuditId_10 = QSSHPNET.VBStrToHPStr(MlogAuditId(9).PadRight(4), 4) Else .MlogAuditId_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(10) IsNot Nothing Then .MlogAuditId_11 = QSSHPNET.VBStrToHPStr(MlogAuditId(10).PadRight(4), 4) Else .MlogAuditId_11 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(11) IsNot Nothing Then .MlogAuditId_12 = QSSHPNET.VBStrToHPStr(MlogAuditId(11).PadRight(4), 4) Else .MlogAuditId_12 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(12) IsNot Nothing Then .MlogAuditId_13 = QSSHPNET.VBStrToHPStr(MlogAuditId(12).PadRight(4), 4) Else .MlogAuditId_13 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(13) IsNot Nothing Then .MlogAuditId_14 = QSSHPNET.VBStrToHPStr(MlogAuditId(13).PadRight(4), 4) Else .MlogAuditId_14 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(14) IsNot Nothing Then .MlogAuditId_15 = QSSHPNET.VBStrToHPStr(MlogAuditId(14).PadRight(4), 4) Else .MlogAuditId_15 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(15) IsNot Nothing Then .MlogAuditId_16 = QSSHPNET.VBStrToHPStr(MlogAuditId(15).PadRight(4), 4) Else .MlogAuditId_16 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(16) IsNot Nothing Then .MlogAuditId_17 = QSSHPNET.VBStrToHPStr(MlogAuditId(16).PadRight(4), 4) Else .MlogAuditId_17 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(17) IsNot Nothing Then .MlogAuditId_18 = QSSHPNET.VBStrToHPStr(MlogAuditId(17).PadRight(4), 4) Else .MlogAuditId_18 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(18) IsNot Nothing Then .MlogAuditId_19 = QSSHPNET.VBStrToHPStr(MlogAuditId(18).PadRight(4), 4) Else .MlogAuditId_19 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(19) IsNot Nothing Then .MlogAuditId_20 = QSSHPNET.VBStrToHPStr(MlogAuditId(19).PadRight(4), 4) Else .MlogAuditId_20 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(20) IsNot Nothing Then .MlogAuditId_21 = QSSHPNET.VBStrToHPStr(MlogAuditId(20).PadRight(4), 4) Else .MlogAuditId_21 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(21) IsNot Nothing Then .MlogAuditId_22 = QSSHPNET.VBStrToHPStr(MlogAuditId(21).PadRight(4), 4) Else .MlogAuditId_22 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(22) IsNot Nothing Then .MlogAuditId_23 = QSSHPNET.VBStrToHPStr(MlogAuditId(22).PadRight(4), 4) Else .MlogAuditId_23 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(23) IsNot Nothing Then .MlogAuditId_24 = QSSHPNET.VBStrToHPStr(MlogAuditId(23).PadRight(4), 4) Else .MlogAuditId_24 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(24) IsNot Nothing Then .MlogAuditId_25 = QSSHPNET.VBStrToHPStr(MlogAuditId(24).PadRight(4), 4) Else .MlogAuditId_25 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(25) IsNot Nothing Then .MlogAuditId_26 = QSSHPNET.VBStrToHPStr(MlogAuditId(25).PadRight(4), 4) Else .MlogAuditId_26 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(26) IsNot Nothing Then .MlogAuditId_27 = QSSHPNET.VBStrToHPStr(MlogAuditId(26).PadRight(4), 4) Else .MlogAuditId_27 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(27) IsNot Nothing Then .MlogAuditId_28 = QSSHPNET.VBStrToHPStr(MlogAuditId(27).PadRight(4), 4) Else .MlogAuditId_28 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(28) IsNot Nothing Then .MlogAuditId_29 = QSSHPNET.VBStrToHPStr(MlogAuditId(28).PadRight(4), 4) Else .MlogAuditId_29 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If MlogAuditId(29) IsNot Nothing Then .MlogAuditId_30 = QSSHPNET.VBStrToHPStr(MlogAuditId(29).PadRight(4), 4) Else .MlogAuditId_30 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						' Times go through VarToCOMP with the same 8 and 0 arguments the first
						' layout gives VarToHPUnsignedNum. There is again no per-element Nothing
						' guard.
						.MlogAuditTime_1 = QSSHPNET.VarToCOMP(MlogAuditTime(0), 8, 0)
						.MlogAuditTime_2 = QSSHPNET.VarToCOMP(MlogAuditTime(1), 8, 0)
						.MlogAuditTime_3 = QSSHPNET.VarToCOMP(MlogAuditTime(2), 8, 0)
						.MlogAuditTime_4 = QSSHPNET.VarToCOMP(MlogAuditTime(3), 8, 0)
						.MlogAuditTime_5 = QSSHPNET.VarToCOMP(MlogAuditTime(4), 8, 0)
						.MlogAuditTime_6 = QSSHPNET.VarToCOMP(MlogAuditTime(5), 8, 0)
						.MlogAuditTime_7 = QSSHPNET.VarToCOMP(MlogAuditTime(6), 8, 0)
						.MlogAuditTime_8 = QSSHPNET.VarToCOMP(MlogAuditTime(7), 8, 0)
						.MlogAuditTime_9 = QSSHPNET.VarToCOMP(MlogAuditTime(8), 8, 0)
						.MlogAuditTime_10 = QSSHPNET.VarToCOMP(MlogAuditTime(9), 8, 0)
						.MlogAuditTime_11 = QSSHPNET.VarToCOMP(MlogAuditTime(10), 8, 0)
						.MlogAuditTime_12 = QSSHPNET.VarToCOMP(MlogAuditTime(11), 8, 0)
						.MlogAuditTime_13 = QSSHPNET.VarToCOMP(MlogAuditTime(12), 8, 0)
						.MlogAuditTime_14 = QSSHPNET.VarToCOMP(MlogAuditTime(13), 8, 0)
						.MlogAuditTime_15 = QSSHPNET.VarToCOMP(MlogAuditTime(14), 8, 0)
						.MlogAuditTime_16 = QSSHPNET.VarToCOMP(MlogAuditTime(15), 8, 0)
						.MlogAuditTime_17 = QSSHPNET.VarToCOMP(MlogAuditTime(16), 8, 0)
						.MlogAuditTime_18 = QSSHPNET.VarToCOMP(MlogAuditTime(17), 8, 0)
						.MlogAuditTime_19 = QSSHPNET.VarToCOMP(MlogAuditTime(18), 8, 0)
						.MlogAuditTime_20 = QSSHPNET.VarToCOMP(MlogAuditTime(19), 8, 0)
						.MlogAuditTime_21 = QSSHPNET.VarToCOMP(MlogAuditTime(20), 8, 0)
						.MlogAuditTime_22 = QSSHPNET.VarToCOMP(MlogAuditTime(21), 8, 0)
						.MlogAuditTime_23 = QSSHPNET.VarToCOMP(MlogAuditTime(22), 8, 0)
						.MlogAuditTime_24 = QSSHPNET.VarToCOMP(MlogAuditTime(23), 8, 0)
						.MlogAuditTime_25 = QSSHPNET.VarToCOMP(MlogAuditTime(24), 8, 0)
						.MlogAuditTime_26 = QSSHPNET.VarToCOMP(MlogAuditTime(25), 8, 0)
						.MlogAuditTime_27 = QSSHPNET.VarToCOMP(MlogAuditTime(26), 8, 0)
						.MlogAuditTime_28 = QSSHPNET.VarToCOMP(MlogAuditTime(27), 8, 0)
						.MlogAuditTime_29 = QSSHPNET.VarToCOMP(MlogAuditTime(28), 8, 0)
						.MlogAuditTime_30 = QSSHPNET.VarToCOMP(MlogAuditTime(29), 8, 0)
						' As in the first branch, this read must stay after the last assignment so
						' that every field is reflected in the returned text.
						asStringRet = sHPInt.AsString
					End With
				Catch ex As Exception
					' The message text matches the first branch's handler word for word, so a
					' report from either handler does not show which layout was being built.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' Rethrowing here means the Return below is never reached after a failure in
					' this layout, just as in the first branch.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try			
			End If

			' Reached only when no exception escaped, since both Catch blocks rethrow. The value
			' is the interim record's AsString, and it is vbNullString only if that call itself
			' returned it.
			Return asStringRet
		End Function

	End Structure

	#End Region

End Class
