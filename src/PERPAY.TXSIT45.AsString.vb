' Serializes one TXSIT45 record into a fixed-layout string in one of two target encodings, chosen
' by the format argument passed to AsString. A format that trims and uppercases to exactly "QDBI"
' fills the sQDBIInt layout, and every other value fills sHPInt. Both paths copy the same members
' in the same order, then return that layout's own AsString. Dates and numbers go through QSSHPNET
' converters. Text is padded to fixed widths, with blanks for Nothing, and thirty-slot arrays are
' unrolled into numbered fields _1 to _30. Any exception during the copy is shown in a message box
' and rethrown as an ApplicationException, so a caller never receives a partially built string.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.Terminal
Imports System.Data.OleDb

' ReSharper disable once CheckNamespace
Partial Public Class PERPAY
Partial Public Structure TXSIT45
    Implements IMasterfileRetriever

    '***************************************************************************************************
    Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString

        ' Normalizing with UCase and Trim$ makes the match ignore case and surrounding spaces. For
        ' example, " qdbi " becomes "QDBI" and takes the first branch, while "QDBI2" or "HP" fall
        ' to the Else branch. After normalizing, the comparison is exact, so there is no third
        ' format and an unrecognized value raises no error.
        Dim vFormat As String = Trim$(UCase(DataFormatString))
        If vFormat = "QDBI" Then
            ' The Try covers only the QDBI copy. Its Catch reports the error and rethrows, so on
            ' failure nothing after the With runs and this branch never assigns a return value.
            Try
                ' Each call reassigns the sQDBIInt fields below from the current members of this
                ' structure before sQDBIInt.AsString serializes them, so the string reflects the
                ' values at the moment of the call. The order of assignments here matches the Else
                ' branch line for line, which makes it easy to keep both layouts in step when a
                ' member is added or resized.
                With sQDBIInt
	' Dates go through VBDateToHPUnsignedNum in this layout, while the Else branch uses
	' VBDateToCOMP for the same two members. A change to date handling here needs the matching
	' change there.
	.Txsit45EffDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit45EffDate)
	.Txsit45AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit45AuditDate)
	' Strings are checked for Nothing because calling PadRight on Nothing would throw a
	' NullReferenceException. A missing value is written as blanks of the field width instead.
	If Txsit45AuditId IsNot Nothing Then
		' AuditId is eight characters wide in this layout but four in the HP layout. For "AB",
		' PadRight(8) gives "AB" followed by six spaces. PadRight only lengthens, so a value
		' longer than eight characters reaches VBStrToHPStr at full length, together with the
		' width 8.
		.Txsit45AuditId = QSSHPNET.VBStrToHPStr(Txsit45AuditId.PadRight(8), 8)
	Else
		' Space(8) uses the same width as the padded value above, so the field is eight characters
		' whether or not AuditId is set.
		.Txsit45AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
	End If
	If Txsit45Comment IsNot Nothing Then
		' Comment is thirty characters wide in both layouts, so a twelve-character comment is
		' padded with eighteen trailing spaces.
		.Txsit45Comment = QSSHPNET.VBStrToHPStr(Txsit45Comment.PadRight(30), 30)
	Else
		.Txsit45Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
	End If
	' SupRate uses the unsigned converter with the argument pair 0, 4, the same pair the Else
	' branch passes to VarToCOMP. Because Option Strict is Off, the member is handed over without
	' compile-time type checks. A value the converter cannot handle therefore fails at runtime and
	' lands in the Catch below.
	.Txsit45SupRate = QSSHPNET.VarToHPUnsignedNum(Txsit45SupRate, 0, 4)
	' The single and married amounts use the signed QDBI converter with 5, 2. The same pair is
	' used later for TaxBase and for the Txsit4505 amount fields.
	.Txsit45WhSingle = QSSHPNET.VarToQDBISignedNum(Txsit45WhSingle, 5, 2)
	.Txsit45WhMarried = QSSHPNET.VarToQDBISignedNum(Txsit45WhMarried, 5, 2)
	' The MStat array is read by zero-based index and written to one-based numbered fields, so
	' Txsit45MStat(0) lands in Txsit45MStat_1 and Txsit45MStat(29) in Txsit45MStat_30. The array
	' must hold at least thirty elements. A shorter array raises IndexOutOfRangeException, and an
	' array that is Nothing raises NullReferenceException; both are caught below.
	If Txsit45MStat(0) IsNot Nothing Then
		' Each status slot is one character wide. "X" passes through unchanged, while a longer
		' string is not shortened by PadRight(1).
		.Txsit45MStat_1 = QSSHPNET.VBStrToHPStr(Txsit45MStat(0).PadRight(1), 1)
	Else
		' A Nothing element becomes a single space, so an unset slot is written as blank rather
		' than failing the whole record.
		.Txsit45MStat_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(1) IsNot Nothing Then
		.Txsit45MStat_2 = QSSHPNET.VBStrToHPStr(Txsit45MStat(1).PadRight(1), 1)
	Else
		.Txsit45MStat_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	' Slots are handled independently, so a Nothing in one slot blanks only that field and leaves
	' its neighbours as set.
	If Txsit45MStat(2) IsNot Nothing Then
		.Txsit45MStat_3 = QSSHPNET.VBStrToHPStr(Txsit45MStat(2).PadRight(1), 1)
	Else
		.Txsit45MStat_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(3) IsNot Nothing Then
		.Txsit45MStat_4 = QSSHPNET.VBStrToHPStr(Txsit45MStat(3).PadRight(1), 1)
	Else
		.Txsit45MStat_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(4) IsNot Nothing Then
		.Txsit45MStat_5 = QSSHPNET.VBStrToHPStr(Txsit45MStat(4).PadRight(1), 1)
	Else
		.Txsit45MStat_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(5) IsNot Nothing Then
		.Txsit45MStat_6 = QSSHPNET.VBStrToHPStr(Txsit45MStat(5).PadRight(1), 1)
	Else
		.Txsit45MStat_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(6) IsNot Nothing Then
		.Txsit45MStat_7 = QSSHPNET.VBStrToHPStr(Txsit45MStat(6).PadRight(1), 1)
	Else
		.Txsit45MStat_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(7) IsNot Nothing Then
		.Txsit45MStat_8 = QSSHPNET.VBStrToHPStr(Txsit45MStat(7).PadRight(1), 1)
	Else
		.Txsit45MStat_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(8) IsNot Nothing Then
		.Txsit45MStat_9 = QSSHPNET.VBStrToHPStr(Txsit45MStat(8).PadRight(1), 1)
	Else
		.Txsit45MStat_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(9) IsNot Nothing Then
		.Txsit45MStat_10 = QSSHPNET.VBStrToHPStr(Txsit45MStat(9).PadRight(1), 1)
	Else
		.Txsit45MStat_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(10) IsNot Nothing Then
		.Txsit45MStat_11 = QSSHPNET.VBStrToHPStr(Txsit45MStat(10).PadRight(1), 1)
	Else
		.Txsit45MStat_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(11) IsNot Nothing Then
		.Txsit45MStat_12 = QSSHPNET.VBStrToHPStr(Txsit45MStat(11).PadRight(1), 1)
	Else
		.Txsit45MStat_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(12) IsNot Nothing Then
		.Txsit45MStat_13 = QSSHPNET.VBStrToHPStr(Txsit45MStat(12).PadRight(1), 1)
	Else
		.Txsit45MStat_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(13) IsNot Nothing Then
		.Txsit45MStat_14 = QSSHPNET.VBStrToHPStr(Txsit45MStat(13).PadRight(1), 1)
	Else
		.Txsit45MStat_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(14) IsNot Nothing Then
		.Txsit45MStat_15 = QSSHPNET.VBStrToHPStr(Txsit45MStat(14).PadRight(1), 1)
	Else
		.Txsit45MStat_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(15) IsNot Nothing Then
		.Txsit45MStat_16 = QSSHPNET.VBStrToHPStr(Txsit45MStat(15).PadRight(1), 1)
	Else
		.Txsit45MStat_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(16) IsNot Nothing Then
		.Txsit45MStat_17 = QSSHPNET.VBStrToHPStr(Txsit45MStat(16).PadRight(1), 1)
	Else
		.Txsit45MStat_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(17) IsNot Nothing Then
		.Txsit45MStat_18 = QSSHPNET.VBStrToHPStr(Txsit45MStat(17).PadRight(1), 1)
	Else
		.Txsit45MStat_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(18) IsNot Nothing Then
		.Txsit45MStat_19 = QSSHPNET.VBStrToHPStr(Txsit45MStat(18).PadRight(1), 1)
	Else
		.Txsit45MStat_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(19) IsNot Nothing Then
		.Txsit45MStat_20 = QSSHPNET.VBStrToHPStr(Txsit45MStat(19).PadRight(1), 1)
	Else
		.Txsit45MStat_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(20) IsNot Nothing Then
		.Txsit45MStat_21 = QSSHPNET.VBStrToHPStr(Txsit45MStat(20).PadRight(1), 1)
	Else
		.Txsit45MStat_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(21) IsNot Nothing Then
		.Txsit45MStat_22 = QSSHPNET.VBStrToHPStr(Txsit45MStat(21).PadRight(1), 1)
	Else
		.Txsit45MStat_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(22) IsNot Nothing Then
		.Txsit45MStat_23 = QSSHPNET.VBStrToHPStr(Txsit45MStat(22).PadRight(1), 1)
	Else
		.Txsit45MStat_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(23) IsNot Nothing Then
		.Txsit45MStat_24 = QSSHPNET.VBStrToHPStr(Txsit45MStat(23).PadRight(1), 1)
	Else
		.Txsit45MStat_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(24) IsNot Nothing Then
		.Txsit45MStat_25 = QSSHPNET.VBStrToHPStr(Txsit45MStat(24).PadRight(1), 1)
	Else
		.Txsit45MStat_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(25) IsNot Nothing Then
		.Txsit45MStat_26 = QSSHPNET.VBStrToHPStr(Txsit45MStat(25).PadRight(1), 1)
	Else
		.Txsit45MStat_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(26) IsNot Nothing Then
		.Txsit45MStat_27 = QSSHPNET.VBStrToHPStr(Txsit45MStat(26).PadRight(1), 1)
	Else
		.Txsit45MStat_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(27) IsNot Nothing Then
		.Txsit45MStat_28 = QSSHPNET.VBStrToHPStr(Txsit45MStat(27).PadRight(1), 1)
	Else
		.Txsit45MStat_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(28) IsNot Nothing Then
		.Txsit45MStat_29 = QSSHPNET.VBStrToHPStr(Txsit45MStat(28).PadRight(1), 1)
	Else
		.Txsit45MStat_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	' This is the thirtieth and last status slot. The Over, NotOver, TaxBase and TaxPct blocks
	' that follow share the same index range 0 to 29, and index i of each array lands in the field
	' numbered i + 1.
	If Txsit45MStat(29) IsNot Nothing Then
		.Txsit45MStat_30 = QSSHPNET.VBStrToHPStr(Txsit45MStat(29).PadRight(1), 1)
	Else
		.Txsit45MStat_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	' Over and NotOver slots use the signed converter with 6, 2, a wider first argument than the
	' 5, 2 used for TaxBase; the Else branch passes the same pairs to VarToCOMP3. Unlike the
	' string fields, there is no Nothing check here, so how an empty element is written is left to
	' VarToQDBISignedNum.
	.Txsit45Over_1 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(0), 6, 2)
	.Txsit45Over_2 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(1), 6, 2)
	.Txsit45Over_3 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(2), 6, 2)
	.Txsit45Over_4 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(3), 6, 2)
	.Txsit45Over_5 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(4), 6, 2)
	.Txsit45Over_6 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(5), 6, 2)
	.Txsit45Over_7 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(6), 6, 2)
	.Txsit45Over_8 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(7), 6, 2)
	.Txsit45Over_9 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(8), 6, 2)
	.Txsit45Over_10 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(9), 6, 2)
	.Txsit45Over_11 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(10), 6, 2)
	.Txsit45Over_12 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(11), 6, 2)
	.Txsit45Over_13 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(12), 6, 2)
	.Txsit45Over_14 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(13), 6, 2)
	.Txsit45Over_15 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(14), 6, 2)
	.Txsit45Over_16 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(15), 6, 2)
	.Txsit45Over_17 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(16), 6, 2)
	.Txsit45Over_18 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(17), 6, 2)
	.Txsit45Over_19 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(18), 6, 2)
	.Txsit45Over_20 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(19), 6, 2)
	.Txsit45Over_21 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(20), 6, 2)
	.Txsit45Over_22 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(21), 6, 2)
	.Txsit45Over_23 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(22), 6, 2)
	.Txsit45Over_24 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(23), 6, 2)
	.Txsit45Over_25 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(24), 6, 2)
	.Txsit45Over_26 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(25), 6, 2)
	.Txsit45Over_27 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(26), 6, 2)
	.Txsit45Over_28 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(27), 6, 2)
	.Txsit45Over_29 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(28), 6, 2)
	' Txsit45Over(29) is the last index read. Any elements beyond index 29 are ignored by this
	' copy.
	.Txsit45Over_30 = QSSHPNET.VarToQDBISignedNum(Txsit45Over(29), 6, 2)
	' NotOver is unrolled the same way, from index 0 into field _1 through index 29 into field
	' _30. An array with fewer than thirty elements stops the copy at the first missing index.
	.Txsit45NotOver_1 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(0), 6, 2)
	.Txsit45NotOver_2 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(1), 6, 2)
	.Txsit45NotOver_3 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(2), 6, 2)
	.Txsit45NotOver_4 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(3), 6, 2)
	.Txsit45NotOver_5 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(4), 6, 2)
	.Txsit45NotOver_6 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(5), 6, 2)
	.Txsit45NotOver_7 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(6), 6, 2)
	.Txsit45NotOver_8 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(7), 6, 2)
	.Txsit45NotOver_9 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(8), 6, 2)
	.Txsit45NotOver_10 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(9), 6, 2)
	.Txsit45NotOver_11 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(10), 6, 2)
	.Txsit45NotOver_12 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(11), 6, 2)
	.Txsit45NotOver_13 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(12), 6, 2)
	.Txsit45NotOver_14 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(13), 6, 2)
	.Txsit45NotOver_15 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(14), 6, 2)
	.Txsit45NotOver_16 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(15), 6, 2)
	.Txsit45NotOver_17 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(16), 6, 2)
	.Txsit45NotOver_18 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(17), 6, 2)
	.Txsit45NotOver_19 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(18), 6, 2)
	.Txsit45NotOver_20 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(19), 6, 2)
	.Txsit45NotOver_21 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(20), 6, 2)
	.Txsit45NotOver_22 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(21), 6, 2)
	.Txsit45NotOver_23 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(22), 6, 2)
	.Txsit45NotOver_24 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(23), 6, 2)
	.Txsit45NotOver_25 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(24), 6, 2)
	.Txsit45NotOver_26 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(25), 6, 2)
	.Txsit45NotOver_27 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(26), 6, 2)
	.Txsit45NotOver_28 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(27), 6, 2)
	.Txsit45NotOver_29 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(28), 6, 2)
	.Txsit45NotOver_30 = QSSHPNET.VarToQDBISignedNum(Txsit45NotOver(29), 6, 2)
	' TaxBase elements use 5, 2, matching the single and married amounts above rather than the 6,
	' 2 of the Over and NotOver blocks.
	.Txsit45TaxBase_1 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(0), 5, 2)
	.Txsit45TaxBase_2 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(1), 5, 2)
	.Txsit45TaxBase_3 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(2), 5, 2)
	.Txsit45TaxBase_4 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(3), 5, 2)
	.Txsit45TaxBase_5 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(4), 5, 2)
	.Txsit45TaxBase_6 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(5), 5, 2)
	.Txsit45TaxBase_7 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(6), 5, 2)
	.Txsit45TaxBase_8 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(7), 5, 2)
	.Txsit45TaxBase_9 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(8), 5, 2)
	.Txsit45TaxBase_10 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(9), 5, 2)
	.Txsit45TaxBase_11 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(10), 5, 2)
	.Txsit45TaxBase_12 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(11), 5, 2)
	.Txsit45TaxBase_13 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(12), 5, 2)
	.Txsit45TaxBase_14 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(13), 5, 2)
	.Txsit45TaxBase_15 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(14), 5, 2)
	.Txsit45TaxBase_16 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(15), 5, 2)
	.Txsit45TaxBase_17 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(16), 5, 2)
	.Txsit45TaxBase_18 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(17), 5, 2)
	.Txsit45TaxBase_19 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(18), 5, 2)
	.Txsit45TaxBase_20 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(19), 5, 2)
	.Txsit45TaxBase_21 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(20), 5, 2)
	.Txsit45TaxBase_22 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(21), 5, 2)
	.Txsit45TaxBase_23 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(22), 5, 2)
	.Txsit45TaxBase_24 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(23), 5, 2)
	.Txsit45TaxBase_25 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(24), 5, 2)
	.Txsit45TaxBase_26 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(25), 5, 2)
	.Txsit45TaxBase_27 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(26), 5, 2)
	.Txsit45TaxBase_28 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(27), 5, 2)
	.Txsit45TaxBase_29 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(28), 5, 2)
	.Txsit45TaxBase_30 = QSSHPNET.VarToQDBISignedNum(Txsit45TaxBase(29), 5, 2)
	' TaxPct elements go through the unsigned converter with 0, 4, the same pair as SupRate, so a
	' change to how one of these is encoded likely applies to the other.
	.Txsit45TaxPct_1 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(0), 0, 4)
	.Txsit45TaxPct_2 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(1), 0, 4)
	.Txsit45TaxPct_3 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(2), 0, 4)
	.Txsit45TaxPct_4 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(3), 0, 4)
	.Txsit45TaxPct_5 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(4), 0, 4)
	.Txsit45TaxPct_6 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(5), 0, 4)
	.Txsit45TaxPct_7 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(6), 0, 4)
	.Txsit45TaxPct_8 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(7), 0, 4)
	.Txsit45TaxPct_9 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(8), 0, 4)
	.Txsit45TaxPct_10 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(9), 0, 4)
	.Txsit45TaxPct_11 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(10), 0, 4)
	.Txsit45TaxPct_12 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(11), 0, 4)
	.Txsit45TaxPct_13 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(12), 0, 4)
	.Txsit45TaxPct_14 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(13), 0, 4)
	.Txsit45TaxPct_15 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(14), 0, 4)
	.Txsit45TaxPct_16 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(15), 0, 4)
	.Txsit45TaxPct_17 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(16), 0, 4)
	.Txsit45TaxPct_18 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(17), 0, 4)
	.Txsit45TaxPct_19 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(18), 0, 4)
	.Txsit45TaxPct_20 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(19), 0, 4)
	.Txsit45TaxPct_21 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(20), 0, 4)
	.Txsit45TaxPct_22 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(21), 0, 4)
	.Txsit45TaxPct_23 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(22), 0, 4)
	.Txsit45TaxPct_24 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(23), 0, 4)
	.Txsit45TaxPct_25 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(24), 0, 4)
	.Txsit45TaxPct_26 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(25), 0, 4)
	.Txsit45TaxPct_27 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(26), 0, 4)
	.Txsit45TaxPct_28 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(27), 0, 4)
	.Txsit45TaxPct_29 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(28), 0, 4)
	' TaxPct(29) ends the array section. The only length requirement on the five arrays is that
	' each must reach index 29; their lengths are not compared with one another.
	.Txsit45TaxPct_30 = QSSHPNET.VarToHPUnsignedNum(Txsit45TaxPct(29), 0, 4)
	' SegValid is two characters wide in both layouts, and Nothing becomes two spaces.
	If Txsit4505SegValid IsNot Nothing Then
		.Txsit4505SegValid = QSSHPNET.VBStrToHPStr(Txsit4505SegValid.PadRight(2), 2)
	Else
		.Txsit4505SegValid = QSSHPNET.VBStrToHPStr(Space(2), 2)
	End If
	' The Txsit4505 amount fields use the signed converter with 5, 2, as the matching amounts in
	' the main section do.
	.Txsit4505SWh = QSSHPNET.VarToQDBISignedNum(Txsit4505SWh, 5, 2)
	.Txsit4505MWh = QSSHPNET.VarToQDBISignedNum(Txsit4505MWh, 5, 2)
	.Txsit4505SWhBase = QSSHPNET.VarToQDBISignedNum(Txsit4505SWhBase, 5, 2)
	.Txsit4505MWhBase = QSSHPNET.VarToQDBISignedNum(Txsit4505MWhBase, 5, 2)
	.Txsit4505SCrWageBase = QSSHPNET.VarToQDBISignedNum(Txsit4505SCrWageBase, 5, 2)
	.Txsit4505MCrWageBase = QSSHPNET.VarToQDBISignedNum(Txsit4505MCrWageBase, 5, 2)
	' BaseTax and CrFactor use the unsigned converter with 0, 6. These four members are the only
	' ones passed a second argument of 6, and the Else branch uses VarToCOMP with the same pair.
	.Txsit4505SBaseTax = QSSHPNET.VarToHPUnsignedNum(Txsit4505SBaseTax, 0, 6)
	.Txsit4505MBaseTax = QSSHPNET.VarToHPUnsignedNum(Txsit4505MBaseTax, 0, 6)
	.Txsit4505SCrFactor = QSSHPNET.VarToHPUnsignedNum(Txsit4505SCrFactor, 0, 6)
	.Txsit4505MCrFactor = QSSHPNET.VarToHPUnsignedNum(Txsit4505MCrFactor, 0, 6)
	' Rfu is the widest text field at fifty characters. In both layouts it is filled with fifty
	' spaces when Nothing.
	If Txsit4505Rfu IsNot Nothing Then
		.Txsit4505Rfu = QSSHPNET.VBStrToHPStr(Txsit4505Rfu.PadRight(50), 50)
	Else
		.Txsit4505Rfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
	End If
End With

                ' The layout is serialized only after every field is assigned, so a failure
                ' anywhere above produces no result from this branch. The returned text is
                ' whatever sQDBIInt.AsString builds from the values just written.
                AsString = sQDBIInt.AsString
            Catch ex As Exception
                ' MsgBox blocks until the user presses OK, so this error path assumes an
                ' interactive session. The text carries the message and stack trace of the
                ' original exception.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, _
                       MsgBoxStyle.OkOnly)
                ' The rethrow puts the details as text into a new ApplicationException without
                ' setting an inner exception. Callers that catch it therefore see the original
                ' message and stack trace only inside the message string, not as a typed
                ' exception.
                Throw new ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT45.  message>" & _
                                               ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            ' The Else branch handles every format other than "QDBI" and mirrors the QDBI copy
            ' field for field. It differs only in the date and numeric converters it calls and in
            ' the AuditId width.
            Try
                ' sHPInt is filled the same way as sQDBIInt above: every field listed is
                ' reassigned from the current members, then serialized once at the end.
                With sHPInt
	' Dates use VBDateToCOMP here in place of VBDateToHPUnsignedNum.
	.Txsit45EffDate = QSSHPNET.VBDateToCOMP(Txsit45EffDate)
	.Txsit45AuditDate = QSSHPNET.VBDateToCOMP(Txsit45AuditDate)
	If Txsit45AuditId IsNot Nothing Then
		' AuditId is four characters wide in this layout, half the eight used for QDBI. "AB"
		' becomes "AB" followed by two spaces, and a six-character id is passed at full length
		' because PadRight does not truncate.
		.Txsit45AuditId = QSSHPNET.VBStrToHPStr(Txsit45AuditId.PadRight(4), 4)
	Else
		' A missing AuditId becomes four spaces, matching the width above.
		.Txsit45AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
	End If
	' Comment keeps the same thirty-character width as in the QDBI layout.
	If Txsit45Comment IsNot Nothing Then
		.Txsit45Comment = QSSHPNET.VBStrToHPStr(Txsit45Comment.PadRight(30), 30)
	Else
		.Txsit45Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
	End If
	' Numbers that used the unsigned converter in the QDBI branch use VarToCOMP here, and signed
	' ones use VarToCOMP3. The argument pairs stay unchanged, starting with 0, 4 for SupRate.
	.Txsit45SupRate = QSSHPNET.VarToCOMP(Txsit45SupRate, 0, 4)
	.Txsit45WhSingle = QSSHPNET.VarToCOMP3(Txsit45WhSingle, 5, 2)
	.Txsit45WhMarried = QSSHPNET.VarToCOMP3(Txsit45WhMarried, 5, 2)
	' The status slots are unrolled exactly as in the QDBI branch: index i goes to field i + 1,
	' each slot is one character wide, and Nothing becomes a blank.
	If Txsit45MStat(0) IsNot Nothing Then
		.Txsit45MStat_1 = QSSHPNET.VBStrToHPStr(Txsit45MStat(0).PadRight(1), 1)
	Else
		.Txsit45MStat_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(1) IsNot Nothing Then
		.Txsit45MStat_2 = QSSHPNET.VBStrToHPStr(Txsit45MStat(1).PadRight(1), 1)
	Else
		.Txsit45MStat_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(2) IsNot Nothing Then
		.Txsit45MStat_3 = QSSHPNET.VBStrToHPStr(Txsit45MStat(2).PadRight(1), 1)
	Else
		.Txsit45MStat_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(3) IsNot Nothing Then
		.Txsit45MStat_4 = QSSHPNET.VBStrToHPStr(Txsit45MStat(3).PadRight(1), 1)
	Else
		.Txsit45MStat_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(4) IsNot Nothing Then
		.Txsit45MStat_5 = QSSHPNET.VBStrToHPStr(Txsit45MStat(4).PadRight(1), 1)
	Else
		.Txsit45MStat_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(5) IsNot Nothing Then
		.Txsit45MStat_6 = QSSHPNET.VBStrToHPStr(Txsit45MStat(5).PadRight(1), 1)
	Else
		.Txsit45MStat_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(6) IsNot Nothing Then
		.Txsit45MStat_7 = QSSHPNET.VBStrToHPStr(Txsit45MStat(6).PadRight(1), 1)
	Else
		.Txsit45MStat_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(7) IsNot Nothing Then
		.Txsit45MStat_8 = QSSHPNET.VBStrToHPStr(Txsit45MStat(7).PadRight(1), 1)
	Else
		.Txsit45MStat_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(8) IsNot Nothing Then
		.Txsit45MStat_9 = QSSHPNET.VBStrToHPStr(Txsit45MStat(8).PadRight(1), 1)
	Else
		.Txsit45MStat_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(9) IsNot Nothing Then
		.Txsit45MStat_10 = QSSHPNET.VBStrToHPStr(Txsit45MStat(9).PadRight(1), 1)
	Else
		.Txsit45MStat_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(10) IsNot Nothing Then
		.Txsit45MStat_11 = QSSHPNET.VBStrToHPStr(Txsit45MStat(10).PadRight(1), 1)
	Else
		.Txsit45MStat_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(11) IsNot Nothing Then
		.Txsit45MStat_12 = QSSHPNET.VBStrToHPStr(Txsit45MStat(11).PadRight(1), 1)
	Else
		.Txsit45MStat_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(12) IsNot Nothing Then
		.Txsit45MStat_13 = QSSHPNET.VBStrToHPStr(Txsit45MStat(12).PadRight(1), 1)
	Else
		.Txsit45MStat_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(13) IsNot Nothing Then
		.Txsit45MStat_14 = QSSHPNET.VBStrToHPStr(Txsit45MStat(13).PadRight(1), 1)
	Else
		.Txsit45MStat_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(14) IsNot Nothing Then
		.Txsit45MStat_15 = QSSHPNET.VBStrToHPStr(Txsit45MStat(14).PadRight(1), 1)
	Else
		.Txsit45MStat_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(15) IsNot Nothing Then
		.Txsit45MStat_16 = QSSHPNET.VBStrToHPStr(Txsit45MStat(15).PadRight(1), 1)
	Else
		.Txsit45MStat_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(16) IsNot Nothing Then
		.Txsit45MStat_17 = QSSHPNET.VBStrToHPStr(Txsit45MStat(16).PadRight(1), 1)
	Else
		.Txsit45MStat_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(17) IsNot Nothing Then
		.Txsit45MStat_18 = QSSHPNET.VBStrToHPStr(Txsit45MStat(17).PadRight(1), 1)
	Else
		.Txsit45MStat_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(18) IsNot Nothing Then
		.Txsit45MStat_19 = QSSHPNET.VBStrToHPStr(Txsit45MStat(18).PadRight(1), 1)
	Else
		.Txsit45MStat_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(19) IsNot Nothing Then
		.Txsit45MStat_20 = QSSHPNET.VBStrToHPStr(Txsit45MStat(19).PadRight(1), 1)
	Else
		.Txsit45MStat_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(20) IsNot Nothing Then
		.Txsit45MStat_21 = QSSHPNET.VBStrToHPStr(Txsit45MStat(20).PadRight(1), 1)
	Else
		.Txsit45MStat_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(21) IsNot Nothing Then
		.Txsit45MStat_22 = QSSHPNET.VBStrToHPStr(Txsit45MStat(21).PadRight(1), 1)
	Else
		.Txsit45MStat_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(22) IsNot Nothing Then
		.Txsit45MStat_23 = QSSHPNET.VBStrToHPStr(Txsit45MStat(22).PadRight(1), 1)
	Else
		.Txsit45MStat_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(23) IsNot Nothing Then
		.Txsit45MStat_24 = QSSHPNET.VBStrToHPStr(Txsit45MStat(23).PadRight(1), 1)
	Else
		.Txsit45MStat_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(24) IsNot Nothing Then
		.Txsit45MStat_25 = QSSHPNET.VBStrToHPStr(Txsit45MStat(24).PadRight(1), 1)
	Else
		.Txsit45MStat_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(25) IsNot Nothing Then
		.Txsit45MStat_26 = QSSHPNET.VBStrToHPStr(Txsit45MStat(25).PadRight(1), 1)
	Else
		.Txsit45MStat_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(26) IsNot Nothing Then
		.Txsit45MStat_27 = QSSHPNET.VBStrToHPStr(Txsit45MStat(26).PadRight(1), 1)
	Else
		.Txsit45MStat_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(27) IsNot Nothing Then
		.Txsit45MStat_28 = QSSHPNET.VBStrToHPStr(Txsit45MStat(27).PadRight(1), 1)
	Else
		.Txsit45MStat_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(28) IsNot Nothing Then
		.Txsit45MStat_29 = QSSHPNET.VBStrToHPStr(Txsit45MStat(28).PadRight(1), 1)
	Else
		.Txsit45MStat_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	If Txsit45MStat(29) IsNot Nothing Then
		.Txsit45MStat_30 = QSSHPNET.VBStrToHPStr(Txsit45MStat(29).PadRight(1), 1)
	Else
		.Txsit45MStat_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
	End If
	' Over and NotOver use VarToCOMP3 with 6, 2 here, and each array must still reach index 29.
	.Txsit45Over_1 = QSSHPNET.VarToCOMP3(Txsit45Over(0), 6, 2)
	.Txsit45Over_2 = QSSHPNET.VarToCOMP3(Txsit45Over(1), 6, 2)
	.Txsit45Over_3 = QSSHPNET.VarToCOMP3(Txsit45Over(2), 6, 2)
	.Txsit45Over_4 = QSSHPNET.VarToCOMP3(Txsit45Over(3), 6, 2)
	.Txsit45Over_5 = QSSHPNET.VarToCOMP3(Txsit45Over(4), 6, 2)
	.Txsit45Over_6 = QSSHPNET.VarToCOMP3(Txsit45Over(5), 6, 2)
	.Txsit45Over_7 = QSSHPNET.VarToCOMP3(Txsit45Over(6), 6, 2)
	.Txsit45Over_8 = QSSHPNET.VarToCOMP3(Txsit45Over(7), 6, 2)
	.Txsit45Over_9 = QSSHPNET.VarToCOMP3(Txsit45Over(8), 6, 2)
	.Txsit45Over_10 = QSSHPNET.VarToCOMP3(Txsit45Over(9), 6, 2)
	.Txsit45Over_11 = QSSHPNET.VarToCOMP3(Txsit45Over(10), 6, 2)
	.Txsit45Over_12 = QSSHPNET.VarToCOMP3(Txsit45Over(11), 6, 2)
	.Txsit45Over_13 = QSSHPNET.VarToCOMP3(Txsit45Over(12), 6, 2)
	.Txsit45Over_14 = QSSHPNET.VarToCOMP3(Txsit45Over(13), 6, 2)
	.Txsit45Over_15 = QSSHPNET.VarToCOMP3(Txsit45Over(14), 6, 2)
	.Txsit45Over_16 = QSSHPNET.VarToCOMP3(Txsit45Over(15), 6, 2)
	.Txsit45Over_17 = QSSHPNET.VarToCOMP3(Txsit45Over(16), 6, 2)
	.Txsit45Over_18 = QSSHPNET.VarToCOMP3(Txsit45Over(17), 6, 2)
	.Txsit45Over_19 = QSSHPNET.VarToCOMP3(Txsit45Over(18), 6, 2)
	.Txsit45Over_20 = QSSHPNET.VarToCOMP3(Txsit45Over(19), 6, 2)
	.Txsit45Over_21 = QSSHPNET.VarToCOMP3(Txsit45Over(20), 6, 2)
	.Txsit45Over_22 = QSSHPNET.VarToCOMP3(Txsit45Over(21), 6, 2)
	.Txsit45Over_23 = QSSHPNET.VarToCOMP3(Txsit45Over(22), 6, 2)
	.Txsit45Over_24 = QSSHPNET.VarToCOMP3(Txsit45Over(23), 6, 2)
	.Txsit45Over_25 = QSSHPNET.VarToCOMP3(Txsit45Over(24), 6, 2)
	.Txsit45Over_26 = QSSHPNET.VarToCOMP3(Txsit45Over(25), 6, 2)
	.Txsit45Over_27 = QSSHPNET.VarToCOMP3(Txsit45Over(26), 6, 2)
	.Txsit45Over_28 = QSSHPNET.VarToCOMP3(Txsit45Over(27), 6, 2)
	.Txsit45Over_29 = QSSHPNET.VarToCOMP3(Txsit45Over(28), 6, 2)
	.Txsit45Over_30 = QSSHPNET.VarToCOMP3(Txsit45Over(29), 6, 2)
	.Txsit45NotOver_1 = QSSHPNET.VarToCOMP3(Txsit45NotOver(0), 6, 2)
	.Txsit45NotOver_2 = QSSHPNET.VarToCOMP3(Txsit45NotOver(1), 6, 2)
	.Txsit45NotOver_3 = QSSHPNET.VarToCOMP3(Txsit45NotOver(2), 6, 2)
	.Txsit45NotOver_4 = QSSHPNET.VarToCOMP3(Txsit45NotOver(3), 6, 2)
	.Txsit45NotOver_5 = QSSHPNET.VarToCOMP3(Txsit45NotOver(4), 6, 2)
	.Txsit45NotOver_6 = QSSHPNET.VarToCOMP3(Txsit45NotOver(5), 6, 2)
	.Txsit45NotOver_7 = QSSHPNET.VarToCOMP3(Txsit45NotOver(6), 6, 2)
	.Txsit45NotOver_8 = QSSHPNET.VarToCOMP3(Txsit45NotOver(7), 6, 2)
	.Txsit45NotOver_9 = QSSHPNET.VarToCOMP3(Txsit45NotOver(8), 6, 2)
	.Txsit45NotOver_10 = QSSHPNET.VarToCOMP3(Txsit45NotOver(9), 6, 2)
	.Txsit45NotOver_11 = QSSHPNET.VarToCOMP3(Txsit45NotOver(10), 6, 2)
	.Txsit45NotOver_12 = QSSHPNET.VarToCOMP3(Txsit45NotOver(11), 6, 2)
	.Txsit45NotOver_13 = QSSHPNET.VarToCOMP3(Txsit45NotOver(12), 6, 2)
	.Txsit45NotOver_14 = QSSHPNET.VarToCOMP3(Txsit45NotOver(13), 6, 2)
	.Txsit45NotOver_15 = QSSHPNET.VarToCOMP3(Txsit45NotOver(14), 6, 2)
	.Txsit45NotOver_16 = QSSHPNET.VarToCOMP3(Txsit45NotOver(15), 6, 2)
	.Txsit45NotOver_17 = QSSHPNET.VarToCOMP3(Txsit45NotOver(16), 6, 2)
	.Txsit45NotOver_18 = QSSHPNET.VarToCOMP3(Txsit45NotOver(17), 6, 2)
	.Txsit45NotOver_19 = QSSHPNET.VarToCOMP3(Txsit45NotOver(18), 6, 2)
	.Txsit45NotOver_20 = QSSHPNET.VarToCOMP3(Txsit45NotOver(19), 6, 2)
	.Txsit45NotOver_21 = QSSHPNET.VarToCOMP3(Txsit45NotOver(20), 6, 2)
	.Txsit45NotOver_22 = QSSHPNET.VarToCOMP3(Txsit45NotOver(21), 6, 2)
	.Txsit45NotOver_23 = QSSHPNET.VarToCOMP3(Txsit45NotOver(22), 6, 2)
	.Txsit45NotOver_24 = QSSHPNET.VarToCOMP3(Txsit45NotOver(23), 6, 2)
	.Txsit45NotOver_25 = QSSHPNET.VarToCOMP3(Txsit45NotOver(24), 6, 2)
	.Txsit45NotOver_26 = QSSHPNET.VarToCOMP3(Txsit45NotOver(25), 6, 2)
	.Txsit45NotOver_27 = QSSHPNET.VarToCOMP3(Txsit45NotOver(26), 6, 2)
	.Txsit45NotOver_28 = QSSHPNET.VarToCOMP3(Txsit45NotOver(27), 6, 2)
	.Txsit45NotOver_29 = QSSHPNET.VarToCOMP3(Txsit45NotOver(28), 6, 2)
	.Txsit45NotOver_30 = QSSHPNET.VarToCOMP3(Txsit45NotOver(29), 6, 2)
	' TaxBase uses VarToCOMP3 with 5, 2, the same pair as in the QDBI branch.
	.Txsit45TaxBase_1 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(0), 5, 2)
	.Txsit45TaxBase_2 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(1), 5, 2)
	.Txsit45TaxBase_3 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(2), 5, 2)
	.Txsit45TaxBase_4 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(3), 5, 2)
	.Txsit45TaxBase_5 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(4), 5, 2)
	.Txsit45TaxBase_6 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(5), 5, 2)
	.Txsit45TaxBase_7 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(6), 5, 2)
	.Txsit45TaxBase_8 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(7), 5, 2)
	.Txsit45TaxBase_9 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(8), 5, 2)
	.Txsit45TaxBase_10 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(9), 5, 2)
	.Txsit45TaxBase_11 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(10), 5, 2)
	.Txsit45TaxBase_12 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(11), 5, 2)
	.Txsit45TaxBase_13 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(12), 5, 2)
	.Txsit45TaxBase_14 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(13), 5, 2)
	.Txsit45TaxBase_15 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(14), 5, 2)
	.Txsit45TaxBase_16 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(15), 5, 2)
	.Txsit45TaxBase_17 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(16), 5, 2)
	.Txsit45TaxBase_18 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(17), 5, 2)
	.Txsit45TaxBase_19 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(18), 5, 2)
	.Txsit45TaxBase_20 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(19), 5, 2)
	.Txsit45TaxBase_21 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(20), 5, 2)
	.Txsit45TaxBase_22 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(21), 5, 2)
	.Txsit45TaxBase_23 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(22), 5, 2)
	.Txsit45TaxBase_24 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(23), 5, 2)
	.Txsit45TaxBase_25 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(24), 5, 2)
	.Txsit45TaxBase_26 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(25), 5, 2)
	.Txsit45TaxBase_27 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(26), 5, 2)
	.Txsit45TaxBase_28 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(27), 5, 2)
	.Txsit45TaxBase_29 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(28), 5, 2)
	.Txsit45TaxBase_30 = QSSHPNET.VarToCOMP3(Txsit45TaxBase(29), 5, 2)
	' TaxPct uses VarToCOMP with 0, 4, mirroring the unsigned converter call in the QDBI branch.
	.Txsit45TaxPct_1 = QSSHPNET.VarToCOMP(Txsit45TaxPct(0), 0, 4)
	.Txsit45TaxPct_2 = QSSHPNET.VarToCOMP(Txsit45TaxPct(1), 0, 4)
	.Txsit45TaxPct_3 = QSSHPNET.VarToCOMP(Txsit45TaxPct(2), 0, 4)
	.Txsit45TaxPct_4 = QSSHPNET.VarToCOMP(Txsit45TaxPct(3), 0, 4)
	.Txsit45TaxPct_5 = QSSHPNET.VarToCOMP(Txsit45TaxPct(4), 0, 4)
	.Txsit45TaxPct_6 = QSSHPNET.VarToCOMP(Txsit45TaxPct(5), 0, 4)
	.Txsit45TaxPct_7 = QSSHPNET.VarToCOMP(Txsit45TaxPct(6), 0, 4)
	.Txsit45TaxPct_8 = QSSHPNET.VarToCOMP(Txsit45TaxPct(7), 0, 4)
	.Txsit45TaxPct_9 = QSSHPNET.VarToCOMP(Txsit45TaxPct(8), 0, 4)
	.Txsit45TaxPct_10 = QSSHPNET.VarToCOMP(Txsit45TaxPct(9), 0, 4)
	.Txsit45TaxPct_11 = QSSHPNET.VarToCOMP(Txsit45TaxPct(10), 0, 4)
	.Txsit45TaxPct_12 = QSSHPNET.VarToCOMP(Txsit45TaxPct(11), 0, 4)
	.Txsit45TaxPct_13 = QSSHPNET.VarToCOMP(Txsit45TaxPct(12), 0, 4)
	.Txsit45TaxPct_14 = QSSHPNET.VarToCOMP(Txsit45TaxPct(13), 0, 4)
	.Txsit45TaxPct_15 = QSSHPNET.VarToCOMP(Txsit45TaxPct(14), 0, 4)
	.Txsit45TaxPct_16 = QSSHPNET.VarToCOMP(Txsit45TaxPct(15), 0, 4)
	.Txsit45TaxPct_17 = QSSHPNET.VarToCOMP(Txsit45TaxPct(16), 0, 4)
	.Txsit45TaxPct_18 = QSSHPNET.VarToCOMP(Txsit45TaxPct(17), 0, 4)
	.Txsit45TaxPct_19 = QSSHPNET.VarToCOMP(Txsit45TaxPct(18), 0, 4)
	.Txsit45TaxPct_20 = QSSHPNET.VarToCOMP(Txsit45TaxPct(19), 0, 4)
	.Txsit45TaxPct_21 = QSSHPNET.VarToCOMP(Txsit45TaxPct(20), 0, 4)
	.Txsit45TaxPct_22 = QSSHPNET.VarToCOMP(Txsit45TaxPct(21), 0, 4)
	.Txsit45TaxPct_23 = QSSHPNET.VarToCOMP(Txsit45TaxPct(22), 0, 4)
	.Txsit45TaxPct_24 = QSSHPNET.VarToCOMP(Txsit45TaxPct(23), 0, 4)
	.Txsit45TaxPct_25 = QSSHPNET.VarToCOMP(Txsit45TaxPct(24), 0, 4)
	.Txsit45TaxPct_26 = QSSHPNET.VarToCOMP(Txsit45TaxPct(25), 0, 4)
	.Txsit45TaxPct_27 = QSSHPNET.VarToCOMP(Txsit45TaxPct(26), 0, 4)
	.Txsit45TaxPct_28 = QSSHPNET.VarToCOMP(Txsit45TaxPct(27), 0, 4)
	.Txsit45TaxPct_29 = QSSHPNET.VarToCOMP(Txsit45TaxPct(28), 0, 4)
	.Txsit45TaxPct_30 = QSSHPNET.VarToCOMP(Txsit45TaxPct(29), 0, 4)
	' The text fields after the arrays keep the same widths as in the QDBI branch: two for
	' SegValid and fifty for Rfu.
	If Txsit4505SegValid IsNot Nothing Then
		.Txsit4505SegValid = QSSHPNET.VBStrToHPStr(Txsit4505SegValid.PadRight(2), 2)
	Else
		.Txsit4505SegValid = QSSHPNET.VBStrToHPStr(Space(2), 2)
	End If
	' The Txsit4505 amount fields keep the 5, 2 pair, now passed to VarToCOMP3.
	.Txsit4505SWh = QSSHPNET.VarToCOMP3(Txsit4505SWh, 5, 2)
	.Txsit4505MWh = QSSHPNET.VarToCOMP3(Txsit4505MWh, 5, 2)
	.Txsit4505SWhBase = QSSHPNET.VarToCOMP3(Txsit4505SWhBase, 5, 2)
	.Txsit4505MWhBase = QSSHPNET.VarToCOMP3(Txsit4505MWhBase, 5, 2)
	.Txsit4505SCrWageBase = QSSHPNET.VarToCOMP3(Txsit4505SCrWageBase, 5, 2)
	.Txsit4505MCrWageBase = QSSHPNET.VarToCOMP3(Txsit4505MCrWageBase, 5, 2)
	' BaseTax and CrFactor keep the 0, 6 pair, now passed to VarToCOMP.
	.Txsit4505SBaseTax = QSSHPNET.VarToCOMP(Txsit4505SBaseTax, 0, 6)
	.Txsit4505MBaseTax = QSSHPNET.VarToCOMP(Txsit4505MBaseTax, 0, 6)
	.Txsit4505SCrFactor = QSSHPNET.VarToCOMP(Txsit4505SCrFactor, 0, 6)
	.Txsit4505MCrFactor = QSSHPNET.VarToCOMP(Txsit4505MCrFactor, 0, 6)
	If Txsit4505Rfu IsNot Nothing Then
		.Txsit4505Rfu = QSSHPNET.VBStrToHPStr(Txsit4505Rfu.PadRight(50), 50)
	Else
		.Txsit4505Rfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
	End If
End With

                ' The result is sHPInt's serialization of the fields just written. This line and
                ' the QDBI return are the only places the function is given a value.
                AsString = sHPInt.AsString
            Catch ex As Exception
                ' This is the same report and rethrow as the QDBI Catch, with identical text, so
                ' the message does not show which of the two layouts was being built.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, _
                        MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT45.  message>" & _
                                                ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End If

    End Function

End Structure
End Class
