' Builds a fixed-layout string from one TXSIT41 record, in one of two layouts picked by the
' caller. The text "QDBI" fills the sQDBIInt buffer, and any other text fills the sHPInt buffer.
' Each branch copies the record's two dates, two text fields and three scalar numbers into its
' buffer through QSSHPNET converters. It then copies the thirty status codes and the four
' thirty-slot numeric groups, and returns the buffer's own AsString. Both branches give each field
' the same numeric argument pair. They differ in the converter family and in the width given to
' the audit identifier. Any failure while filling a buffer is shown in a message box and then
' rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Partial Public Class PERPAY
    Partial Public Structure TXSIT41
        Implements IMasterfileRetriever
#Region "Public Methods"
        ''' <summary>
        ''' Callers pass only a format name. A misspelled name such as "QDB" is not rejected: it
        ''' quietly yields the HP layout, not an error. The method reads the structure's own value
        ''' fields. Its effects are the returned string and the changed contents of whichever buffer
        ''' it fills. The other buffer is left as it was.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' strReturn is assigned only as the last step of each Try. Both Catch blocks end in a
            ' Throw, so the Return is reached only after a complete fill and conversion. The value
            ' returned is therefore always the text of a fully assigned buffer.
            Dim strReturn As String

            ' Upper-casing makes the format name case-insensitive, and Trim drops leading and
            ' trailing spaces. So " qdbi " and "QDBI" both select the first branch. Only this one
            ' literal has its own case; every other result, an empty string included, goes to Case
            ' Else.
            Select Case Trim(UCase(DataFormatString))
                ' In the QDBI layout, dates, the supplementary rate and the percentage slots go
                ' through the HPUnsignedNum converters. Signed amounts go through
                ' VarToQDBISignedNum, and text goes through VBStrToHPStr. All results land in
                ' sQDBIInt.
                Case "QDBI"
#Region "Call QDBI Table Format Conversion Function"

                    ' One Try covers every assignment in this branch, so any failure gets the same
                    ' report. Examples are a null array or an index beyond an array's end. Fields
                    ' assigned before the failing line keep their new values, so sQDBIInt can be
                    ' left partly updated after an exception.
                    Try
                        ' sQDBIInt is not declared in this method, so it is filled in place rather
                        ' than created per call. Any field of the layout that is not assigned
                        ' below keeps whatever an earlier call left in it. Every field must
                        ' therefore be set before the buffer's AsString is read at the end of this
                        ' block.
                        With sQDBIInt
                            ' The effective date and the audit date go through the same converter,
                            ' so within the QDBI layout they share one encoding. The HP branch
                            ' passes the same two values to VBDateToCOMP instead.
                            .Txsit41EffDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit41EffDate)
                            ' Each assignment here targets its own field, and the string is
                            ' produced only after all are set. So the order of these lines does
                            ' not change the result, only which fields are already updated if one
                            ' fails.
                            .Txsit41AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit41AuditDate)
                            ' A null audit identifier becomes eight spaces. A non-null one is
                            ' right-padded with spaces to at least eight characters: "AB" is
                            ' passed as "AB" plus six spaces. PadRight never shortens, so a
                            ' ten-character value reaches VBStrToHPStr whole, with 8 as the width
                            ' argument. The HP branch uses 4 for this same field.
                            If Txsit41AuditId IsNot Nothing Then .Txsit41AuditId = QSSHPNET.VBStrToHPStr(Txsit41AuditId.PadRight(8), 8) Else .Txsit41AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' The comment field follows the same null-or-pad rule at thirty
                            ' characters. Null and an empty string both end up as thirty spaces.
                            ' Unlike the audit identifier, this width is the same in both layouts.
                            If Txsit41Comment IsNot Nothing Then .Txsit41Comment = QSSHPNET.VBStrToHPStr(Txsit41Comment.PadRight(30), 30) Else .Txsit41Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' SupRate uses the unsigned converter with the pair (0, 4), the same
                            ' pair used by every TaxPct slot further down. This field and the
                            ' percentage slots therefore share one encoding in this layout.
                            .Txsit41SupRate = QSSHPNET.VarToHPUnsignedNum(Txsit41SupRate, 0, 4)
                            ' Whallow uses the signed converter with the pair (5, 2), the same
                            ' pair as FedDedMax and the thirty TaxBase slots. The Over and NotOver
                            ' groups use (6, 2) instead. The HP branch repeats these pairs field
                            ' for field, so each field has the same numeric arguments in both
                            ' layouts.
                            .Txsit41Whallow = QSSHPNET.VarToQDBISignedNum(Txsit41Whallow, 5, 2)
                            ' FedDedMax is converted exactly like Whallow. Changing its pair here
                            ' without the matching line in the HP branch would make the two
                            ' layouts disagree on this field.
                            .Txsit41FedDedMax = QSSHPNET.VarToQDBISignedNum(Txsit41FedDedMax, 5, 2)
                            ' The status codes are numbered from one in the layout (_1 to _30) but
                            ' read from Txsit41MStat by zero-based index (0 to 29), so slot n
                            ' takes element n - 1. Each slot is one character wide. Null becomes a
                            ' single space, "" is padded to " ", and "M" stays "M". A longer
                            ' string is not cut here; it reaches the converter whole, with width
                            ' 1.
                            If Txsit41MStat(0) IsNot Nothing Then .Txsit41MStat_1 = QSSHPNET.VBStrToHPStr(Txsit41MStat(0).PadRight(1), 1) Else .Txsit41MStat_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Every following status line repeats the same null-or-pad rule for
                            ' the next index. The array must hold at least thirty elements,
                            ' because reading an index beyond its end throws and ends in the Catch
                            ' below. A null Txsit41MStat array fails on the first of these lines
                            ' in the same way.
                            If Txsit41MStat(1) IsNot Nothing Then .Txsit41MStat_2 = QSSHPNET.VBStrToHPStr(Txsit41MStat(1).PadRight(1), 1) Else .Txsit41MStat_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(2) IsNot Nothing Then .Txsit41MStat_3 = QSSHPNET.VBStrToHPStr(Txsit41MStat(2).PadRight(1), 1) Else .Txsit41MStat_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(3) IsNot Nothing Then .Txsit41MStat_4 = QSSHPNET.VBStrToHPStr(Txsit41MStat(3).PadRight(1), 1) Else .Txsit41MStat_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(4) IsNot Nothing Then .Txsit41MStat_5 = QSSHPNET.VBStrToHPStr(Txsit41MStat(4).PadRight(1), 1) Else .Txsit41MStat_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(5) IsNot Nothing Then .Txsit41MStat_6 = QSSHPNET.VBStrToHPStr(Txsit41MStat(5).PadRight(1), 1) Else .Txsit41MStat_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(6) IsNot Nothing Then .Txsit41MStat_7 = QSSHPNET.VBStrToHPStr(Txsit41MStat(6).PadRight(1), 1) Else .Txsit41MStat_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(7) IsNot Nothing Then .Txsit41MStat_8 = QSSHPNET.VBStrToHPStr(Txsit41MStat(7).PadRight(1), 1) Else .Txsit41MStat_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(8) IsNot Nothing Then .Txsit41MStat_9 = QSSHPNET.VBStrToHPStr(Txsit41MStat(8).PadRight(1), 1) Else .Txsit41MStat_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(9) IsNot Nothing Then .Txsit41MStat_10 = QSSHPNET.VBStrToHPStr(Txsit41MStat(9).PadRight(1), 1) Else .Txsit41MStat_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(10) IsNot Nothing Then .Txsit41MStat_11 = QSSHPNET.VBStrToHPStr(Txsit41MStat(10).PadRight(1), 1) Else .Txsit41MStat_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(11) IsNot Nothing Then .Txsit41MStat_12 = QSSHPNET.VBStrToHPStr(Txsit41MStat(11).PadRight(1), 1) Else .Txsit41MStat_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(12) IsNot Nothing Then .Txsit41MStat_13 = QSSHPNET.VBStrToHPStr(Txsit41MStat(12).PadRight(1), 1) Else .Txsit41MStat_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(13) IsNot Nothing Then .Txsit41MStat_14 = QSSHPNET.VBStrToHPStr(Txsit41MStat(13).PadRight(1), 1) Else .Txsit41MStat_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(14) IsNot Nothing Then .Txsit41MStat_15 = QSSHPNET.VBStrToHPStr(Txsit41MStat(14).PadRight(1), 1) Else .Txsit41MStat_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Slot 16 takes element 15. The one-off shift between field suffix and
                            ' array index holds for every line of every group in both branches.
                            If Txsit41MStat(15) IsNot Nothing Then .Txsit41MStat_16 = QSSHPNET.VBStrToHPStr(Txsit41MStat(15).PadRight(1), 1) Else .Txsit41MStat_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(16) IsNot Nothing Then .Txsit41MStat_17 = QSSHPNET.VBStrToHPStr(Txsit41MStat(16).PadRight(1), 1) Else .Txsit41MStat_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(17) IsNot Nothing Then .Txsit41MStat_18 = QSSHPNET.VBStrToHPStr(Txsit41MStat(17).PadRight(1), 1) Else .Txsit41MStat_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(18) IsNot Nothing Then .Txsit41MStat_19 = QSSHPNET.VBStrToHPStr(Txsit41MStat(18).PadRight(1), 1) Else .Txsit41MStat_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(19) IsNot Nothing Then .Txsit41MStat_20 = QSSHPNET.VBStrToHPStr(Txsit41MStat(19).PadRight(1), 1) Else .Txsit41MStat_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(20) IsNot Nothing Then .Txsit41MStat_21 = QSSHPNET.VBStrToHPStr(Txsit41MStat(20).PadRight(1), 1) Else .Txsit41MStat_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(21) IsNot Nothing Then .Txsit41MStat_22 = QSSHPNET.VBStrToHPStr(Txsit41MStat(21).PadRight(1), 1) Else .Txsit41MStat_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(22) IsNot Nothing Then .Txsit41MStat_23 = QSSHPNET.VBStrToHPStr(Txsit41MStat(22).PadRight(1), 1) Else .Txsit41MStat_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(23) IsNot Nothing Then .Txsit41MStat_24 = QSSHPNET.VBStrToHPStr(Txsit41MStat(23).PadRight(1), 1) Else .Txsit41MStat_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(24) IsNot Nothing Then .Txsit41MStat_25 = QSSHPNET.VBStrToHPStr(Txsit41MStat(24).PadRight(1), 1) Else .Txsit41MStat_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(25) IsNot Nothing Then .Txsit41MStat_26 = QSSHPNET.VBStrToHPStr(Txsit41MStat(25).PadRight(1), 1) Else .Txsit41MStat_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(26) IsNot Nothing Then .Txsit41MStat_27 = QSSHPNET.VBStrToHPStr(Txsit41MStat(26).PadRight(1), 1) Else .Txsit41MStat_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(27) IsNot Nothing Then .Txsit41MStat_28 = QSSHPNET.VBStrToHPStr(Txsit41MStat(27).PadRight(1), 1) Else .Txsit41MStat_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(28) IsNot Nothing Then .Txsit41MStat_29 = QSSHPNET.VBStrToHPStr(Txsit41MStat(28).PadRight(1), 1) Else .Txsit41MStat_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The last status slot reads element 29, and no line reads a higher
                            ' index. An array longer than thirty is accepted, and its extra
                            ' entries are ignored.
                            If Txsit41MStat(29) IsNot Nothing Then .Txsit41MStat_30 = QSSHPNET.VBStrToHPStr(Txsit41MStat(29).PadRight(1), 1) Else .Txsit41MStat_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The Over group holds thirty signed amounts converted with the pair
                            ' (6, 2), again mapping zero-based elements to one-based fields.
                            ' Unlike the status codes, these elements go straight to the converter
                            ' with no null test. How an empty element is encoded rests entirely on
                            ' VarToQDBISignedNum.
                            .Txsit41Over_1 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(0), 6, 2)
                            .Txsit41Over_2 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(1), 6, 2)
                            .Txsit41Over_3 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(2), 6, 2)
                            .Txsit41Over_4 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(3), 6, 2)
                            .Txsit41Over_5 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(4), 6, 2)
                            .Txsit41Over_6 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(5), 6, 2)
                            .Txsit41Over_7 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(6), 6, 2)
                            .Txsit41Over_8 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(7), 6, 2)
                            .Txsit41Over_9 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(8), 6, 2)
                            .Txsit41Over_10 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(9), 6, 2)
                            .Txsit41Over_11 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(10), 6, 2)
                            .Txsit41Over_12 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(11), 6, 2)
                            .Txsit41Over_13 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(12), 6, 2)
                            .Txsit41Over_14 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(13), 6, 2)
                            ' Over_15 takes element 14. The group has no gaps or reordering, so
                            ' slot k and element k - 1 always match.
                            .Txsit41Over_15 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(14), 6, 2)
                            .Txsit41Over_16 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(15), 6, 2)
                            .Txsit41Over_17 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(16), 6, 2)
                            .Txsit41Over_18 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(17), 6, 2)
                            .Txsit41Over_19 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(18), 6, 2)
                            .Txsit41Over_20 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(19), 6, 2)
                            .Txsit41Over_21 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(20), 6, 2)
                            .Txsit41Over_22 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(21), 6, 2)
                            .Txsit41Over_23 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(22), 6, 2)
                            .Txsit41Over_24 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(23), 6, 2)
                            .Txsit41Over_25 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(24), 6, 2)
                            .Txsit41Over_26 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(25), 6, 2)
                            .Txsit41Over_27 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(26), 6, 2)
                            .Txsit41Over_28 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(27), 6, 2)
                            .Txsit41Over_29 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(28), 6, 2)
                            ' Over_30 reads element 29, so the Over array needs at least thirty
                            ' elements. A shorter array throws here and is reported through the
                            ' Catch below.
                            .Txsit41Over_30 = QSSHPNET.VarToQDBISignedNum(Txsit41Over(29), 6, 2)
                            ' NotOver uses the same converter and the same (6, 2) pair as Over,
                            ' slot for slot. The two groups differ only in which array they read
                            ' and which fields they fill.
                            .Txsit41NotOver_1 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(0), 6, 2)
                            .Txsit41NotOver_2 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(1), 6, 2)
                            .Txsit41NotOver_3 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(2), 6, 2)
                            .Txsit41NotOver_4 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(3), 6, 2)
                            .Txsit41NotOver_5 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(4), 6, 2)
                            .Txsit41NotOver_6 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(5), 6, 2)
                            .Txsit41NotOver_7 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(6), 6, 2)
                            .Txsit41NotOver_8 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(7), 6, 2)
                            .Txsit41NotOver_9 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(8), 6, 2)
                            .Txsit41NotOver_10 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(9), 6, 2)
                            .Txsit41NotOver_11 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(10), 6, 2)
                            .Txsit41NotOver_12 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(11), 6, 2)
                            .Txsit41NotOver_13 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(12), 6, 2)
                            .Txsit41NotOver_14 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(13), 6, 2)
                            ' NotOver_15 takes element 14. The pattern matches Over exactly, so
                            ' any change to this group's pair must be made on all thirty lines and
                            ' on the HP counterparts.
                            .Txsit41NotOver_15 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(14), 6, 2)
                            .Txsit41NotOver_16 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(15), 6, 2)
                            .Txsit41NotOver_17 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(16), 6, 2)
                            .Txsit41NotOver_18 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(17), 6, 2)
                            .Txsit41NotOver_19 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(18), 6, 2)
                            .Txsit41NotOver_20 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(19), 6, 2)
                            .Txsit41NotOver_21 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(20), 6, 2)
                            .Txsit41NotOver_22 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(21), 6, 2)
                            .Txsit41NotOver_23 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(22), 6, 2)
                            .Txsit41NotOver_24 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(23), 6, 2)
                            .Txsit41NotOver_25 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(24), 6, 2)
                            .Txsit41NotOver_26 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(25), 6, 2)
                            .Txsit41NotOver_27 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(26), 6, 2)
                            .Txsit41NotOver_28 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(27), 6, 2)
                            .Txsit41NotOver_29 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(28), 6, 2)
                            ' NotOver_30 reads element 29. As with Over, the source array must
                            ' reach that index.
                            .Txsit41NotOver_30 = QSSHPNET.VarToQDBISignedNum(Txsit41NotOver(29), 6, 2)
                            ' TaxBase uses the narrower pair (5, 2), the same as Whallow and
                            ' FedDedMax rather than the Over groups. Widening it means changing
                            ' all thirty lines here and the thirty matching VarToCOMP3 lines in
                            ' the HP branch together.
                            .Txsit41TaxBase_1 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(0), 5, 2)
                            .Txsit41TaxBase_2 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(1), 5, 2)
                            .Txsit41TaxBase_3 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(2), 5, 2)
                            .Txsit41TaxBase_4 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(3), 5, 2)
                            .Txsit41TaxBase_5 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(4), 5, 2)
                            .Txsit41TaxBase_6 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(5), 5, 2)
                            .Txsit41TaxBase_7 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(6), 5, 2)
                            .Txsit41TaxBase_8 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(7), 5, 2)
                            .Txsit41TaxBase_9 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(8), 5, 2)
                            .Txsit41TaxBase_10 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(9), 5, 2)
                            .Txsit41TaxBase_11 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(10), 5, 2)
                            .Txsit41TaxBase_12 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(11), 5, 2)
                            .Txsit41TaxBase_13 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(12), 5, 2)
                            .Txsit41TaxBase_14 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(13), 5, 2)
                            ' TaxBase_15 takes element 14, and elements past index 29 are never
                            ' read.
                            .Txsit41TaxBase_15 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(14), 5, 2)
                            .Txsit41TaxBase_16 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(15), 5, 2)
                            .Txsit41TaxBase_17 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(16), 5, 2)
                            .Txsit41TaxBase_18 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(17), 5, 2)
                            .Txsit41TaxBase_19 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(18), 5, 2)
                            .Txsit41TaxBase_20 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(19), 5, 2)
                            .Txsit41TaxBase_21 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(20), 5, 2)
                            .Txsit41TaxBase_22 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(21), 5, 2)
                            .Txsit41TaxBase_23 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(22), 5, 2)
                            .Txsit41TaxBase_24 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(23), 5, 2)
                            .Txsit41TaxBase_25 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(24), 5, 2)
                            .Txsit41TaxBase_26 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(25), 5, 2)
                            .Txsit41TaxBase_27 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(26), 5, 2)
                            .Txsit41TaxBase_28 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(27), 5, 2)
                            .Txsit41TaxBase_29 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(28), 5, 2)
                            ' TaxBase_30 reads element 29, closing the third numeric group.
                            .Txsit41TaxBase_30 = QSSHPNET.VarToQDBISignedNum(Txsit41TaxBase(29), 5, 2)
                            ' The percentage slots use the unsigned converter with (0, 4), like
                            ' SupRate. They are the only thirty-slot numeric group sent through an
                            ' unsigned converter; Over, NotOver and TaxBase all use the signed
                            ' one.
                            .Txsit41TaxPct_1 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(0), 0, 4)
                            .Txsit41TaxPct_2 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(1), 0, 4)
                            .Txsit41TaxPct_3 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(2), 0, 4)
                            .Txsit41TaxPct_4 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(3), 0, 4)
                            .Txsit41TaxPct_5 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(4), 0, 4)
                            .Txsit41TaxPct_6 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(5), 0, 4)
                            .Txsit41TaxPct_7 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(6), 0, 4)
                            .Txsit41TaxPct_8 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(7), 0, 4)
                            .Txsit41TaxPct_9 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(8), 0, 4)
                            .Txsit41TaxPct_10 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(9), 0, 4)
                            .Txsit41TaxPct_11 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(10), 0, 4)
                            .Txsit41TaxPct_12 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(11), 0, 4)
                            .Txsit41TaxPct_13 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(12), 0, 4)
                            .Txsit41TaxPct_14 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(13), 0, 4)
                            ' TaxPct_15 takes element 14. No null test is made, so each element
                            ' goes to VarToHPUnsignedNum as it stands.
                            .Txsit41TaxPct_15 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(14), 0, 4)
                            .Txsit41TaxPct_16 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(15), 0, 4)
                            .Txsit41TaxPct_17 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(16), 0, 4)
                            .Txsit41TaxPct_18 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(17), 0, 4)
                            .Txsit41TaxPct_19 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(18), 0, 4)
                            .Txsit41TaxPct_20 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(19), 0, 4)
                            .Txsit41TaxPct_21 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(20), 0, 4)
                            .Txsit41TaxPct_22 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(21), 0, 4)
                            .Txsit41TaxPct_23 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(22), 0, 4)
                            .Txsit41TaxPct_24 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(23), 0, 4)
                            .Txsit41TaxPct_25 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(24), 0, 4)
                            .Txsit41TaxPct_26 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(25), 0, 4)
                            .Txsit41TaxPct_27 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(26), 0, 4)
                            .Txsit41TaxPct_28 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(27), 0, 4)
                            .Txsit41TaxPct_29 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(28), 0, 4)
                            ' This is the last field set in the QDBI buffer. Any field added to
                            ' that layout needs an assignment above this point, or it keeps a
                            ' value from an earlier call.
                            .Txsit41TaxPct_30 = QSSHPNET.VarToHPUnsignedNum(Txsit41TaxPct(29), 0, 4)
                            ' The text returned comes from sQDBIInt's own AsString. The
                            ' assignments above only set field values; the string's shape comes
                            ' from that buffer. strReturn is set only here in this branch, after
                            ' every field has been written.
                            strReturn = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox shows a modal box naming PERPAY and TXSIT41, with the error text
                        ' and stack trace. The Throw below runs only after the box is dismissed,
                        ' so the caller waits until someone responds.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The rethrow carries the details as text only. The caught exception is
                        ' not attached as an inner exception, so a caller sees an
                        ' ApplicationException and can learn the cause only from its message. The
                        ' same text is used in both branches, so it does not say which layout was
                        ' being built.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try


#End Region
                ' Case Else builds the HP layout in sHPInt for every format name other than QDBI,
                ' an empty or unknown name included. Dates go through VBDateToCOMP, the
                ' supplementary rate and percentages through VarToCOMP, and signed amounts through
                ' VarToCOMP3.
                Case Else
#Region "Call HP3000 Table Format Conversion Function"
                    ' This Try mirrors the QDBI one. A failure anywhere in the fill leaves sHPInt
                    ' holding the fields assigned before the failing line.
                    Try
                        ' sHPInt is a separate buffer from sQDBIInt, so filling one never touches
                        ' the other. A "QDBI" call leaves sHPInt as the last HP call left it, and
                        ' the reverse. As with the QDBI buffer, any field not assigned below keeps
                        ' an earlier value.
                        With sHPInt
                            ' The same date values that the QDBI branch gives to
                            ' VBDateToHPUnsignedNum go to VBDateToCOMP here. So one record yields
                            ' differently encoded dates in the two layouts.
                            .Txsit41EffDate = QSSHPNET.VBDateToCOMP(Txsit41EffDate)
                            ' The audit date gets the same converter as the effective date,
                            ' keeping both dates in one encoding within this layout.
                            .Txsit41AuditDate = QSSHPNET.VBDateToCOMP(Txsit41AuditDate)
                            ' The audit identifier is padded to four characters here, against
                            ' eight in the QDBI layout. "AB" becomes "AB" plus two spaces, and
                            ' null becomes four spaces. A six-character identifier keeps all six
                            ' characters when handed to VBStrToHPStr with width 4, so any cutting
                            ' is left to that function.
                            If Txsit41AuditId IsNot Nothing Then .Txsit41AuditId = QSSHPNET.VBStrToHPStr(Txsit41AuditId.PadRight(4), 4) Else .Txsit41AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' Same thirty-character null-or-pad rule as the QDBI branch, so the
                            ' comment field has one width in both layouts.
                            If Txsit41Comment IsNot Nothing Then .Txsit41Comment = QSSHPNET.VBStrToHPStr(Txsit41Comment.PadRight(30), 30) Else .Txsit41Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' SupRate keeps the (0, 4) pair used in the QDBI layout, but here goes
                            ' through VarToCOMP. That matches the TaxPct slots of this branch.
                            .Txsit41SupRate = QSSHPNET.VarToCOMP(Txsit41SupRate, 0, 4)
                            ' Whallow keeps the (5, 2) pair and uses VarToCOMP3, the converter
                            ' used for every signed amount in this layout.
                            .Txsit41Whallow = QSSHPNET.VarToCOMP3(Txsit41Whallow, 5, 2)
                            ' FedDedMax pairs with Whallow here exactly as in the QDBI branch;
                            ' only the converter differs.
                            .Txsit41FedDedMax = QSSHPNET.VarToCOMP3(Txsit41FedDedMax, 5, 2)
                            ' The status codes follow the same one-character rule and the same
                            ' index shift as in the QDBI branch. Slot 1 takes element 0, and a
                            ' null element becomes one space.
                            If Txsit41MStat(0) IsNot Nothing Then .Txsit41MStat_1 = QSSHPNET.VBStrToHPStr(Txsit41MStat(0).PadRight(1), 1) Else .Txsit41MStat_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(1) IsNot Nothing Then .Txsit41MStat_2 = QSSHPNET.VBStrToHPStr(Txsit41MStat(1).PadRight(1), 1) Else .Txsit41MStat_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(2) IsNot Nothing Then .Txsit41MStat_3 = QSSHPNET.VBStrToHPStr(Txsit41MStat(2).PadRight(1), 1) Else .Txsit41MStat_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(3) IsNot Nothing Then .Txsit41MStat_4 = QSSHPNET.VBStrToHPStr(Txsit41MStat(3).PadRight(1), 1) Else .Txsit41MStat_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(4) IsNot Nothing Then .Txsit41MStat_5 = QSSHPNET.VBStrToHPStr(Txsit41MStat(4).PadRight(1), 1) Else .Txsit41MStat_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(5) IsNot Nothing Then .Txsit41MStat_6 = QSSHPNET.VBStrToHPStr(Txsit41MStat(5).PadRight(1), 1) Else .Txsit41MStat_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(6) IsNot Nothing Then .Txsit41MStat_7 = QSSHPNET.VBStrToHPStr(Txsit41MStat(6).PadRight(1), 1) Else .Txsit41MStat_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(7) IsNot Nothing Then .Txsit41MStat_8 = QSSHPNET.VBStrToHPStr(Txsit41MStat(7).PadRight(1), 1) Else .Txsit41MStat_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(8) IsNot Nothing Then .Txsit41MStat_9 = QSSHPNET.VBStrToHPStr(Txsit41MStat(8).PadRight(1), 1) Else .Txsit41MStat_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(9) IsNot Nothing Then .Txsit41MStat_10 = QSSHPNET.VBStrToHPStr(Txsit41MStat(9).PadRight(1), 1) Else .Txsit41MStat_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(10) IsNot Nothing Then .Txsit41MStat_11 = QSSHPNET.VBStrToHPStr(Txsit41MStat(10).PadRight(1), 1) Else .Txsit41MStat_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(11) IsNot Nothing Then .Txsit41MStat_12 = QSSHPNET.VBStrToHPStr(Txsit41MStat(11).PadRight(1), 1) Else .Txsit41MStat_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(12) IsNot Nothing Then .Txsit41MStat_13 = QSSHPNET.VBStrToHPStr(Txsit41MStat(12).PadRight(1), 1) Else .Txsit41MStat_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(13) IsNot Nothing Then .Txsit41MStat_14 = QSSHPNET.VBStrToHPStr(Txsit41MStat(13).PadRight(1), 1) Else .Txsit41MStat_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(14) IsNot Nothing Then .Txsit41MStat_15 = QSSHPNET.VBStrToHPStr(Txsit41MStat(14).PadRight(1), 1) Else .Txsit41MStat_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Slot 16 takes element 15, exactly as in the QDBI branch. Both
                            ' layouts therefore see the same character for each status position.
                            If Txsit41MStat(15) IsNot Nothing Then .Txsit41MStat_16 = QSSHPNET.VBStrToHPStr(Txsit41MStat(15).PadRight(1), 1) Else .Txsit41MStat_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(16) IsNot Nothing Then .Txsit41MStat_17 = QSSHPNET.VBStrToHPStr(Txsit41MStat(16).PadRight(1), 1) Else .Txsit41MStat_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(17) IsNot Nothing Then .Txsit41MStat_18 = QSSHPNET.VBStrToHPStr(Txsit41MStat(17).PadRight(1), 1) Else .Txsit41MStat_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(18) IsNot Nothing Then .Txsit41MStat_19 = QSSHPNET.VBStrToHPStr(Txsit41MStat(18).PadRight(1), 1) Else .Txsit41MStat_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(19) IsNot Nothing Then .Txsit41MStat_20 = QSSHPNET.VBStrToHPStr(Txsit41MStat(19).PadRight(1), 1) Else .Txsit41MStat_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(20) IsNot Nothing Then .Txsit41MStat_21 = QSSHPNET.VBStrToHPStr(Txsit41MStat(20).PadRight(1), 1) Else .Txsit41MStat_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(21) IsNot Nothing Then .Txsit41MStat_22 = QSSHPNET.VBStrToHPStr(Txsit41MStat(21).PadRight(1), 1) Else .Txsit41MStat_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(22) IsNot Nothing Then .Txsit41MStat_23 = QSSHPNET.VBStrToHPStr(Txsit41MStat(22).PadRight(1), 1) Else .Txsit41MStat_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(23) IsNot Nothing Then .Txsit41MStat_24 = QSSHPNET.VBStrToHPStr(Txsit41MStat(23).PadRight(1), 1) Else .Txsit41MStat_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(24) IsNot Nothing Then .Txsit41MStat_25 = QSSHPNET.VBStrToHPStr(Txsit41MStat(24).PadRight(1), 1) Else .Txsit41MStat_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(25) IsNot Nothing Then .Txsit41MStat_26 = QSSHPNET.VBStrToHPStr(Txsit41MStat(25).PadRight(1), 1) Else .Txsit41MStat_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(26) IsNot Nothing Then .Txsit41MStat_27 = QSSHPNET.VBStrToHPStr(Txsit41MStat(26).PadRight(1), 1) Else .Txsit41MStat_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(27) IsNot Nothing Then .Txsit41MStat_28 = QSSHPNET.VBStrToHPStr(Txsit41MStat(27).PadRight(1), 1) Else .Txsit41MStat_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Txsit41MStat(28) IsNot Nothing Then .Txsit41MStat_29 = QSSHPNET.VBStrToHPStr(Txsit41MStat(28).PadRight(1), 1) Else .Txsit41MStat_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The last status slot again reads element 29, so the status array
                            ' needs thirty elements for this layout too.
                            If Txsit41MStat(29) IsNot Nothing Then .Txsit41MStat_30 = QSSHPNET.VBStrToHPStr(Txsit41MStat(29).PadRight(1), 1) Else .Txsit41MStat_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The Over slots use VarToCOMP3 with the same (6, 2) pair as the QDBI
                            ' branch. Each element is passed without a null test.
                            .Txsit41Over_1 = QSSHPNET.VarToCOMP3(Txsit41Over(0), 6, 2)
                            .Txsit41Over_2 = QSSHPNET.VarToCOMP3(Txsit41Over(1), 6, 2)
                            .Txsit41Over_3 = QSSHPNET.VarToCOMP3(Txsit41Over(2), 6, 2)
                            .Txsit41Over_4 = QSSHPNET.VarToCOMP3(Txsit41Over(3), 6, 2)
                            .Txsit41Over_5 = QSSHPNET.VarToCOMP3(Txsit41Over(4), 6, 2)
                            .Txsit41Over_6 = QSSHPNET.VarToCOMP3(Txsit41Over(5), 6, 2)
                            .Txsit41Over_7 = QSSHPNET.VarToCOMP3(Txsit41Over(6), 6, 2)
                            .Txsit41Over_8 = QSSHPNET.VarToCOMP3(Txsit41Over(7), 6, 2)
                            .Txsit41Over_9 = QSSHPNET.VarToCOMP3(Txsit41Over(8), 6, 2)
                            .Txsit41Over_10 = QSSHPNET.VarToCOMP3(Txsit41Over(9), 6, 2)
                            .Txsit41Over_11 = QSSHPNET.VarToCOMP3(Txsit41Over(10), 6, 2)
                            .Txsit41Over_12 = QSSHPNET.VarToCOMP3(Txsit41Over(11), 6, 2)
                            .Txsit41Over_13 = QSSHPNET.VarToCOMP3(Txsit41Over(12), 6, 2)
                            .Txsit41Over_14 = QSSHPNET.VarToCOMP3(Txsit41Over(13), 6, 2)
                            .Txsit41Over_15 = QSSHPNET.VarToCOMP3(Txsit41Over(14), 6, 2)
                            ' Over_16 takes element 15. The mapping matches the QDBI branch line
                            ' for line.
                            .Txsit41Over_16 = QSSHPNET.VarToCOMP3(Txsit41Over(15), 6, 2)
                            .Txsit41Over_17 = QSSHPNET.VarToCOMP3(Txsit41Over(16), 6, 2)
                            .Txsit41Over_18 = QSSHPNET.VarToCOMP3(Txsit41Over(17), 6, 2)
                            .Txsit41Over_19 = QSSHPNET.VarToCOMP3(Txsit41Over(18), 6, 2)
                            .Txsit41Over_20 = QSSHPNET.VarToCOMP3(Txsit41Over(19), 6, 2)
                            .Txsit41Over_21 = QSSHPNET.VarToCOMP3(Txsit41Over(20), 6, 2)
                            .Txsit41Over_22 = QSSHPNET.VarToCOMP3(Txsit41Over(21), 6, 2)
                            .Txsit41Over_23 = QSSHPNET.VarToCOMP3(Txsit41Over(22), 6, 2)
                            .Txsit41Over_24 = QSSHPNET.VarToCOMP3(Txsit41Over(23), 6, 2)
                            .Txsit41Over_25 = QSSHPNET.VarToCOMP3(Txsit41Over(24), 6, 2)
                            .Txsit41Over_26 = QSSHPNET.VarToCOMP3(Txsit41Over(25), 6, 2)
                            .Txsit41Over_27 = QSSHPNET.VarToCOMP3(Txsit41Over(26), 6, 2)
                            .Txsit41Over_28 = QSSHPNET.VarToCOMP3(Txsit41Over(27), 6, 2)
                            .Txsit41Over_29 = QSSHPNET.VarToCOMP3(Txsit41Over(28), 6, 2)
                            ' Over_30 reads element 29; a shorter Over array fails here and is
                            ' reported by the Catch below.
                            .Txsit41Over_30 = QSSHPNET.VarToCOMP3(Txsit41Over(29), 6, 2)
                            ' NotOver repeats the Over conversion with VarToCOMP3 and (6, 2), slot
                            ' for slot.
                            .Txsit41NotOver_1 = QSSHPNET.VarToCOMP3(Txsit41NotOver(0), 6, 2)
                            .Txsit41NotOver_2 = QSSHPNET.VarToCOMP3(Txsit41NotOver(1), 6, 2)
                            .Txsit41NotOver_3 = QSSHPNET.VarToCOMP3(Txsit41NotOver(2), 6, 2)
                            .Txsit41NotOver_4 = QSSHPNET.VarToCOMP3(Txsit41NotOver(3), 6, 2)
                            .Txsit41NotOver_5 = QSSHPNET.VarToCOMP3(Txsit41NotOver(4), 6, 2)
                            .Txsit41NotOver_6 = QSSHPNET.VarToCOMP3(Txsit41NotOver(5), 6, 2)
                            .Txsit41NotOver_7 = QSSHPNET.VarToCOMP3(Txsit41NotOver(6), 6, 2)
                            .Txsit41NotOver_8 = QSSHPNET.VarToCOMP3(Txsit41NotOver(7), 6, 2)
                            .Txsit41NotOver_9 = QSSHPNET.VarToCOMP3(Txsit41NotOver(8), 6, 2)
                            .Txsit41NotOver_10 = QSSHPNET.VarToCOMP3(Txsit41NotOver(9), 6, 2)
                            .Txsit41NotOver_11 = QSSHPNET.VarToCOMP3(Txsit41NotOver(10), 6, 2)
                            .Txsit41NotOver_12 = QSSHPNET.VarToCOMP3(Txsit41NotOver(11), 6, 2)
                            .Txsit41NotOver_13 = QSSHPNET.VarToCOMP3(Txsit41NotOver(12), 6, 2)
                            .Txsit41NotOver_14 = QSSHPNET.VarToCOMP3(Txsit41NotOver(13), 6, 2)
                            .Txsit41NotOver_15 = QSSHPNET.VarToCOMP3(Txsit41NotOver(14), 6, 2)
                            ' NotOver_16 takes element 15, keeping the same one-off shift as every
                            ' other group.
                            .Txsit41NotOver_16 = QSSHPNET.VarToCOMP3(Txsit41NotOver(15), 6, 2)
                            .Txsit41NotOver_17 = QSSHPNET.VarToCOMP3(Txsit41NotOver(16), 6, 2)
                            .Txsit41NotOver_18 = QSSHPNET.VarToCOMP3(Txsit41NotOver(17), 6, 2)
                            .Txsit41NotOver_19 = QSSHPNET.VarToCOMP3(Txsit41NotOver(18), 6, 2)
                            .Txsit41NotOver_20 = QSSHPNET.VarToCOMP3(Txsit41NotOver(19), 6, 2)
                            .Txsit41NotOver_21 = QSSHPNET.VarToCOMP3(Txsit41NotOver(20), 6, 2)
                            .Txsit41NotOver_22 = QSSHPNET.VarToCOMP3(Txsit41NotOver(21), 6, 2)
                            .Txsit41NotOver_23 = QSSHPNET.VarToCOMP3(Txsit41NotOver(22), 6, 2)
                            .Txsit41NotOver_24 = QSSHPNET.VarToCOMP3(Txsit41NotOver(23), 6, 2)
                            .Txsit41NotOver_25 = QSSHPNET.VarToCOMP3(Txsit41NotOver(24), 6, 2)
                            .Txsit41NotOver_26 = QSSHPNET.VarToCOMP3(Txsit41NotOver(25), 6, 2)
                            .Txsit41NotOver_27 = QSSHPNET.VarToCOMP3(Txsit41NotOver(26), 6, 2)
                            .Txsit41NotOver_28 = QSSHPNET.VarToCOMP3(Txsit41NotOver(27), 6, 2)
                            .Txsit41NotOver_29 = QSSHPNET.VarToCOMP3(Txsit41NotOver(28), 6, 2)
                            ' NotOver_30 reads element 29, the last element this group uses.
                            .Txsit41NotOver_30 = QSSHPNET.VarToCOMP3(Txsit41NotOver(29), 6, 2)
                            ' TaxBase uses VarToCOMP3 with (5, 2), the same narrower pair as in
                            ' the QDBI branch. Changes to this pair must be mirrored there.
                            .Txsit41TaxBase_1 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(0), 5, 2)
                            .Txsit41TaxBase_2 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(1), 5, 2)
                            .Txsit41TaxBase_3 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(2), 5, 2)
                            .Txsit41TaxBase_4 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(3), 5, 2)
                            .Txsit41TaxBase_5 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(4), 5, 2)
                            .Txsit41TaxBase_6 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(5), 5, 2)
                            .Txsit41TaxBase_7 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(6), 5, 2)
                            .Txsit41TaxBase_8 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(7), 5, 2)
                            .Txsit41TaxBase_9 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(8), 5, 2)
                            .Txsit41TaxBase_10 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(9), 5, 2)
                            .Txsit41TaxBase_11 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(10), 5, 2)
                            .Txsit41TaxBase_12 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(11), 5, 2)
                            .Txsit41TaxBase_13 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(12), 5, 2)
                            .Txsit41TaxBase_14 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(13), 5, 2)
                            .Txsit41TaxBase_15 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(14), 5, 2)
                            ' TaxBase_16 takes element 15. Elements beyond index 29 are ignored in
                            ' this layout as well.
                            .Txsit41TaxBase_16 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(15), 5, 2)
                            .Txsit41TaxBase_17 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(16), 5, 2)
                            .Txsit41TaxBase_18 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(17), 5, 2)
                            .Txsit41TaxBase_19 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(18), 5, 2)
                            .Txsit41TaxBase_20 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(19), 5, 2)
                            .Txsit41TaxBase_21 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(20), 5, 2)
                            .Txsit41TaxBase_22 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(21), 5, 2)
                            .Txsit41TaxBase_23 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(22), 5, 2)
                            .Txsit41TaxBase_24 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(23), 5, 2)
                            .Txsit41TaxBase_25 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(24), 5, 2)
                            .Txsit41TaxBase_26 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(25), 5, 2)
                            .Txsit41TaxBase_27 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(26), 5, 2)
                            .Txsit41TaxBase_28 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(27), 5, 2)
                            .Txsit41TaxBase_29 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(28), 5, 2)
                            ' TaxBase_30 reads element 29, closing the third numeric group of the
                            ' HP layout.
                            .Txsit41TaxBase_30 = QSSHPNET.VarToCOMP3(Txsit41TaxBase(29), 5, 2)
                            ' The percentage slots use VarToCOMP with (0, 4), the same converter
                            ' as SupRate in this branch. Each of the thirty slots gets its own
                            ' element without a null test.
                            .Txsit41TaxPct_1 = QSSHPNET.VarToCOMP(Txsit41TaxPct(0), 0, 4)
                            .Txsit41TaxPct_2 = QSSHPNET.VarToCOMP(Txsit41TaxPct(1), 0, 4)
                            .Txsit41TaxPct_3 = QSSHPNET.VarToCOMP(Txsit41TaxPct(2), 0, 4)
                            .Txsit41TaxPct_4 = QSSHPNET.VarToCOMP(Txsit41TaxPct(3), 0, 4)
                            .Txsit41TaxPct_5 = QSSHPNET.VarToCOMP(Txsit41TaxPct(4), 0, 4)
                            .Txsit41TaxPct_6 = QSSHPNET.VarToCOMP(Txsit41TaxPct(5), 0, 4)
                            .Txsit41TaxPct_7 = QSSHPNET.VarToCOMP(Txsit41TaxPct(6), 0, 4)
                            .Txsit41TaxPct_8 = QSSHPNET.VarToCOMP(Txsit41TaxPct(7), 0, 4)
                            .Txsit41TaxPct_9 = QSSHPNET.VarToCOMP(Txsit41TaxPct(8), 0, 4)
                            .Txsit41TaxPct_10 = QSSHPNET.VarToCOMP(Txsit41TaxPct(9), 0, 4)
                            .Txsit41TaxPct_11 = QSSHPNET.VarToCOMP(Txsit41TaxPct(10), 0, 4)
                            .Txsit41TaxPct_12 = QSSHPNET.VarToCOMP(Txsit41TaxPct(11), 0, 4)
                            .Txsit41TaxPct_13 = QSSHPNET.VarToCOMP(Txsit41TaxPct(12), 0, 4)
                            .Txsit41TaxPct_14 = QSSHPNET.VarToCOMP(Txsit41TaxPct(13), 0, 4)
                            .Txsit41TaxPct_15 = QSSHPNET.VarToCOMP(Txsit41TaxPct(14), 0, 4)
                            ' TaxPct_16 takes element 15. The HP and QDBI percentage groups read
                            ' the same elements in the same order.
                            .Txsit41TaxPct_16 = QSSHPNET.VarToCOMP(Txsit41TaxPct(15), 0, 4)
                            .Txsit41TaxPct_17 = QSSHPNET.VarToCOMP(Txsit41TaxPct(16), 0, 4)
                            .Txsit41TaxPct_18 = QSSHPNET.VarToCOMP(Txsit41TaxPct(17), 0, 4)
                            .Txsit41TaxPct_19 = QSSHPNET.VarToCOMP(Txsit41TaxPct(18), 0, 4)
                            .Txsit41TaxPct_20 = QSSHPNET.VarToCOMP(Txsit41TaxPct(19), 0, 4)
                            .Txsit41TaxPct_21 = QSSHPNET.VarToCOMP(Txsit41TaxPct(20), 0, 4)
                            .Txsit41TaxPct_22 = QSSHPNET.VarToCOMP(Txsit41TaxPct(21), 0, 4)
                            .Txsit41TaxPct_23 = QSSHPNET.VarToCOMP(Txsit41TaxPct(22), 0, 4)
                            .Txsit41TaxPct_24 = QSSHPNET.VarToCOMP(Txsit41TaxPct(23), 0, 4)
                            .Txsit41TaxPct_25 = QSSHPNET.VarToCOMP(Txsit41TaxPct(24), 0, 4)
                            .Txsit41TaxPct_26 = QSSHPNET.VarToCOMP(Txsit41TaxPct(25), 0, 4)
                            .Txsit41TaxPct_27 = QSSHPNET.VarToCOMP(Txsit41TaxPct(26), 0, 4)
                            .Txsit41TaxPct_28 = QSSHPNET.VarToCOMP(Txsit41TaxPct(27), 0, 4)
                            .Txsit41TaxPct_29 = QSSHPNET.VarToCOMP(Txsit41TaxPct(28), 0, 4)
                            ' This is the last field set in the HP buffer. A field added to this
                            ' layout needs an assignment above, or it keeps a value from an
                            ' earlier call.
                            .Txsit41TaxPct_30 = QSSHPNET.VarToCOMP(Txsit41TaxPct(29), 0, 4)
                            ' The HP text comes from sHPInt's own AsString, so the same record
                            ' yields a different string depending on the format name. strReturn is
                            ' set only here in this branch, once the fill has finished.
                            strReturn = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same modal report as in the QDBI branch. The following Throw waits until
                        ' the box is dismissed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The rethrown exception carries the failure only as message text, with
                        ' the original exception not attached. The text is identical to the QDBI
                        ' branch's, so the layout being built cannot be told from it.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
#End Region
            End Select


            ' Reached only after one branch has filled its buffer and read its text. Both Catch
            ' blocks throw, so no failed fill returns a value.
            Return strReturn

        End Function

#End Region

    End Structure

End Class
