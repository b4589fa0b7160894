' Parses one fixed-layout text record into a D_BEN_ROW_AMT value and exposes that parsing, with
' the matching serialization, through the IMasterfileRetriever interface. FromString picks one of
' two source layouts from a format code: "QDBI" reads through the sQDBIInt field view, and every
' other code reads through sHPInt. Each branch loads the raw string into its view, then converts
' the key fields, twenty old flag/amount pairs, twenty new flag/amount pairs and the audit stamp
' into typed members using QSSHPNET helpers. StringToObject delegates to FromString and
' ObjectToString to AsString, so both interface calls are steered by the same format code.
Imports LorroZo.TELTANORNetBase
Partial Public Class BDEVOL
	Partial Public Structure D_BEN_ROW_AMT
        Implements IMasterfileRetriever

		''' <summary>
		''' Builds and returns a new record rather than filling Me, so the caller's instance keeps
		''' its own values. The only state it writes besides the result is the layout view it reads
		''' through, sQDBIInt or sHPInt, which keeps the last string parsed in that layout.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BEN_ROW_AMT
			Try
				' The OldFlag, OldDollar, NewFlag and NewDollar arrays are written at indexes 0
				' through 19, so this constructor must leave each with at least 20 elements; a
				' shorter array throws, and the Catch below reports it.
				Dim rec As New D_BEN_ROW_AMT(Nothing)
			' The code is upper-cased and trimmed before matching, so " qdbi " becomes "QDBI" and
			' takes the first branch, while "HP" or any other text falls to Case Else.
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					' Loading the raw string into the QDBI view must come first, because every
					' line below reads its fields from sQDBIInt.
					sQDBIInt = sQDBIInt.FromString(str)
			' In this layout the key fields go through DeflateString and QDBIYearToVBStr instead
			' of the plain text conversion used by the other branch.
			rec.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
			rec.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
			' The QDBI view is read for DiNo and YrNo again here, so DiNo2 and YrNo2 end up with
			' the same values as DiNo and YrNo.
			rec.DiNo2 = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
			rec.YrNo2 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
			' Row is plain text in both layouts and uses the same conversion in each branch.
			rec.Row = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Row))
					' Source fields are numbered from 1 and array slots from 0, so OldFlag_1 lands
					' in OldFlag(0) and OldFlag_20 in OldFlag(19); the same offset holds for all
					' four repeated groups.
					rec.OldFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_1))
			rec.OldFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_2))
			rec.OldFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_3))
			rec.OldFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_4))
			rec.OldFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_5))
			rec.OldFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_6))
			rec.OldFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_7))
			rec.OldFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_8))
			rec.OldFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_9))
			rec.OldFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_10))
			rec.OldFlag(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_11))
			rec.OldFlag(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_12))
			rec.OldFlag(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_13))
			rec.OldFlag(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_14))
			rec.OldFlag(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_15))
			rec.OldFlag(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_16))
			rec.OldFlag(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_17))
			rec.OldFlag(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_18))
			rec.OldFlag(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_19))
			rec.OldFlag(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OldFlag_20))
			' Every amount in this layout is decoded with QDBISignedNumToVar and the same argument
			' 2, so old and new amounts share one numeric form.
			rec.OldDollar(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_1), 2)
			rec.OldDollar(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_2), 2)
			rec.OldDollar(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_3), 2)
			rec.OldDollar(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_4), 2)
			rec.OldDollar(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_5), 2)
			rec.OldDollar(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_6), 2)
			rec.OldDollar(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_7), 2)
			rec.OldDollar(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_8), 2)
			rec.OldDollar(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_9), 2)
			rec.OldDollar(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_10), 2)
			rec.OldDollar(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_11), 2)
			rec.OldDollar(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_12), 2)
			rec.OldDollar(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_13), 2)
			rec.OldDollar(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_14), 2)
			rec.OldDollar(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_15), 2)
			rec.OldDollar(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_16), 2)
			rec.OldDollar(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_17), 2)
			rec.OldDollar(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_18), 2)
			rec.OldDollar(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_19), 2)
			rec.OldDollar(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OldDollar_20), 2)
					' The new flags follow the same slot mapping and text conversion as the old
					' flags above.
					rec.NewFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_1))
			rec.NewFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_2))
			rec.NewFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_3))
			rec.NewFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_4))
			rec.NewFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_5))
			rec.NewFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_6))
			rec.NewFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_7))
			rec.NewFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_8))
			rec.NewFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_9))
			rec.NewFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_10))
			rec.NewFlag(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_11))
			rec.NewFlag(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_12))
			rec.NewFlag(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_13))
			rec.NewFlag(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_14))
			rec.NewFlag(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_15))
			rec.NewFlag(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_16))
			rec.NewFlag(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_17))
			rec.NewFlag(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_18))
			rec.NewFlag(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_19))
			rec.NewFlag(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NewFlag_20))
			' New amounts use the same decoding call and argument as the old amounts, keeping old
			' and new values comparable slot by slot.
			rec.NewDollar(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_1), 2)
			rec.NewDollar(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_2), 2)
			rec.NewDollar(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_3), 2)
			rec.NewDollar(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_4), 2)
			rec.NewDollar(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_5), 2)
			rec.NewDollar(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_6), 2)
			rec.NewDollar(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_7), 2)
			rec.NewDollar(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_8), 2)
			rec.NewDollar(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_9), 2)
			rec.NewDollar(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_10), 2)
			rec.NewDollar(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_11), 2)
			rec.NewDollar(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_12), 2)
			rec.NewDollar(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_13), 2)
			rec.NewDollar(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_14), 2)
			rec.NewDollar(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_15), 2)
			rec.NewDollar(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_16), 2)
			rec.NewDollar(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_17), 2)
			rec.NewDollar(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_18), 2)
			rec.NewDollar(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_19), 2)
			rec.NewDollar(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NewDollar_20), 2)
			' The audit identifier is plain text, converted the same way in both layouts.
			rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
			' In the QDBI layout the audit date is read as an unsigned number and turned into a
			' date, while the other branch reads it with COMPToVBDate.
			rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
					' The audit time is converted with HPUnsignedNumToVar and argument 0, unlike
					' the COMPToVar call used for the same field in the other branch.
					rec.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)

	' Any format code other than "QDBI", including an unrecognized one, is parsed with this
	' layout; no code is rejected.
	Case Else
			' As in the QDBI branch, the string is loaded into the sHPInt view before any field is
			' read from it.
			sHPInt = sHPInt.FromString(str)
			' The key fields here are straight text conversions, with no deflating or year
			' translation.
			rec.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
			rec.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
			' Unlike the QDBI branch, this layout carries separate DiNo2 and YrNo2 source fields,
			' so the two pairs can hold different values.
			rec.DiNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo2))
			rec.YrNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo2))
			rec.Row = QSSHPNET.HPStrToVBStr(New String(sHPInt.Row))
					' Slot mapping is the same as in the QDBI branch: source field _n fills array
					' index n - 1.
					rec.OldFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_1))
			rec.OldFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_2))
			rec.OldFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_3))
			rec.OldFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_4))
			rec.OldFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_5))
			rec.OldFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_6))
			rec.OldFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_7))
			rec.OldFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_8))
			rec.OldFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_9))
			rec.OldFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_10))
			rec.OldFlag(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_11))
			rec.OldFlag(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_12))
			rec.OldFlag(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_13))
			rec.OldFlag(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_14))
			rec.OldFlag(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_15))
			rec.OldFlag(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_16))
			rec.OldFlag(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_17))
			rec.OldFlag(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_18))
			rec.OldFlag(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_19))
			rec.OldFlag(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.OldFlag_20))
			' Amounts in this layout are decoded with COMP3ToVar, and all forty calls pass the
			' same arguments 5 and 2, so a change to the amount field format has to be made in
			' every one of them.
			rec.OldDollar(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_1), 5, 2)
			rec.OldDollar(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_2), 5, 2)
			rec.OldDollar(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_3), 5, 2)
			rec.OldDollar(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_4), 5, 2)
			rec.OldDollar(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_5), 5, 2)
			rec.OldDollar(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_6), 5, 2)
			rec.OldDollar(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_7), 5, 2)
			rec.OldDollar(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_8), 5, 2)
			rec.OldDollar(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_9), 5, 2)
			rec.OldDollar(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_10), 5, 2)
			rec.OldDollar(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_11), 5, 2)
			rec.OldDollar(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_12), 5, 2)
			rec.OldDollar(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_13), 5, 2)
			rec.OldDollar(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_14), 5, 2)
			rec.OldDollar(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_15), 5, 2)
			rec.OldDollar(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_16), 5, 2)
			rec.OldDollar(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_17), 5, 2)
			rec.OldDollar(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_18), 5, 2)
			rec.OldDollar(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_19), 5, 2)
			rec.OldDollar(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.OldDollar_20), 5, 2)
					' The new flags use the same text conversion and slot mapping as the old
					' flags.
					rec.NewFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_1))
			rec.NewFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_2))
			rec.NewFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_3))
			rec.NewFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_4))
			rec.NewFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_5))
			rec.NewFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_6))
			rec.NewFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_7))
			rec.NewFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_8))
			rec.NewFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_9))
			rec.NewFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_10))
			rec.NewFlag(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_11))
			rec.NewFlag(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_12))
			rec.NewFlag(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_13))
			rec.NewFlag(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_14))
			rec.NewFlag(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_15))
			rec.NewFlag(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_16))
			rec.NewFlag(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_17))
			rec.NewFlag(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_18))
			rec.NewFlag(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_19))
			rec.NewFlag(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.NewFlag_20))
			' New amounts are decoded with the same COMP3ToVar arguments as the old amounts above.
			rec.NewDollar(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_1), 5, 2)
			rec.NewDollar(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_2), 5, 2)
			rec.NewDollar(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_3), 5, 2)
			rec.NewDollar(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_4), 5, 2)
			rec.NewDollar(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_5), 5, 2)
			rec.NewDollar(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_6), 5, 2)
			rec.NewDollar(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_7), 5, 2)
			rec.NewDollar(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_8), 5, 2)
			rec.NewDollar(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_9), 5, 2)
			rec.NewDollar(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_10), 5, 2)
			rec.NewDollar(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_11), 5, 2)
			rec.NewDollar(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_12), 5, 2)
			rec.NewDollar(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_13), 5, 2)
			rec.NewDollar(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_14), 5, 2)
			rec.NewDollar(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_15), 5, 2)
			rec.NewDollar(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_16), 5, 2)
			rec.NewDollar(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_17), 5, 2)
			rec.NewDollar(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_18), 5, 2)
			rec.NewDollar(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_19), 5, 2)
			rec.NewDollar(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.NewDollar_20), 5, 2)
			' The audit identifier is converted with the same plain text conversion as every flag
			' in this branch.
			rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
			' The audit date here is decoded by COMPToVBDate, where the QDBI branch uses
			' HPUnsignedNumToVBDate.
			rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
			' The audit time uses COMPToVar with argument 0, where the QDBI branch uses
			' HPUnsignedNumToVar.
			rec.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)

	End Select
			' The record is returned only after every field of the chosen branch converted without
			' an exception; there is no partial result.
			Return rec
			Catch ex As Exception
				' A failing conversion first shows a modal message box with the original message
				' and stack trace, so this path needs an interactive session to continue.
				MsgBox("Error in Public FromString.  Class>" & "BDEVOL" & " and structure>" & "D_BEN_ROW_AMT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				' The caller then gets an ApplicationException whose text embeds the original
				' message and stack trace as plain text.
				Throw New ApplicationException("Error in Public FromString.  Class>" & "BDEVOL" & " and structure>" & "D_BEN_ROW_AMT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function

			''' <summary>
			''' Serializes this instance through AsString with the given format code; the obj
			''' argument is not read, so the output describes Me.
			''' </summary>
			Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever, so the caller gets a copy
        ''' separate from this structure instance, and parse failures arrive as the
        ''' ApplicationException raised in FromString.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
End Class
