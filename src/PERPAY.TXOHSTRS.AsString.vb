Option Strict Off
Option Explicit On

Imports LorroZo.SharedModule
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSHPSharedModule


Partial Public Class PERPAY
#Region "Structs"

#Region "TXOHSTRS Structure"

    ''' <summary>
    ''' Structure with COMP-3 date and time fields
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Partial Public Structure TXOHSTRS : Implements IMasterfileRetriever

#Region "Hidden c'tors"

#End Region

#Region "Structure Strings"

        ''' <summary>
        ''' Builds the record text for IMasterfileRetriever.AsString in one of two layouts, chosen
        ''' by DataFormatString. Every field is rewritten from the current members on each call, so
        ''' the result always reflects the record as it is now. A failure in either branch is shown
        ''' to the user and then raised as ApplicationException, so no partial text is ever
        ''' returned.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The match ignores case and surrounding blanks, so " qdbi " selects the QDBI layout.
            ' Every other value, including an empty string, falls through to the host layout in
            ' Case Else.
            Select Case Trim(UCase(DataFormatString))
                ' Only a name that reads QDBI after trimming and upper-casing selects this branch.
                ' A name of Nothing compares as an empty string once Trim and UCase have run, so
                ' it goes to the host layout like any other unmatched value. Near misses such as
                ' "QDBI2" or "Q DBI" also go there, because the inner characters are kept.
                Case "QDBI"
                    ' The Try covers every field conversion and the closing sQDBIInt.AsString
                    ' call, so an exception from any of them reaches the Catch. The Catch undoes
                    ' nothing. Members of sQDBIInt assigned before the failing statement keep
                    ' their new values, so after a failure sQDBIInt can hold values from this call
                    ' mixed with values from an earlier one.
                    Try
                        ' Every write in this branch goes to a member of sQDBIInt. sHPInt is
                        ' neither read nor changed, so a QDBI call leaves in place whatever the
                        ' last host-layout call stored there.
                        With sQDBIInt
                            ' QDBI dates go through VBDateToHPUnsignedNum, while the host branch
                            ' uses VBDateToCOMP. The same date is therefore laid out differently
                            ' in each branch.
                            .TxohstrsEffDate = CType(VBDateToHPUnsignedNum(Me.TxohstrsEffDate), Char())
                            ' Both dates are read straight from Me with no Nothing or range test,
                            ' unlike the string members below, so VBDateToHPUnsignedNum alone
                            ' decides how an unusual date is rendered. The effective date is
                            ' converted first, so if both dates fail, the exception reported is
                            ' the one from the effective date.
                            .TxohstrsAuditDate = CType(VBDateToHPUnsignedNum(Me.TxohstrsAuditDate), Char())
                            ' A missing audit id becomes eight spaces rather than an error. An
                            ' empty string gives the same result, because PadRight(8) on "" yields
                            ' Space(8).
                            If Me.TxohstrsAuditId IsNot Nothing Then
                                ' PadRight only lengthens a string and never trims it, so a
                                ' 10-character id reaches VBStrToHPStr with all 10 characters
                                ' alongside the width 8. The host branch uses width 4 for the same
                                ' member.
                                .TxohstrsAuditId = CType(VBStrToHPStr(Me.TxohstrsAuditId.PadRight(8), 8), Char())
                            Else
                                ' A Nothing id is replaced by Space(8), the same length a short id
                                ' reaches after padding. For example, "AB12" becomes "AB12" plus
                                ' four spaces, so both paths hand VBStrToHPStr eight characters
                                ' along with the width 8.
                                .TxohstrsAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' The comment is 30 wide in both layouts, and Nothing and "" both
                            ' become 30 spaces.
                            If Me.TxohstrsComment IsNot Nothing Then
                                ' The comment is tested only for Nothing. Its content is not
                                ' checked, trimmed or upper-cased before conversion. For example,
                                ' "Rate change" has 11 characters, so PadRight(30) adds 19 spaces
                                ' and 30 characters go to VBStrToHPStr with width 30.
                                .TxohstrsComment = CType(VBStrToHPStr(Me.TxohstrsComment.PadRight(30), 30), Char())
                            Else
                                .TxohstrsComment = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' Every rate in both branches is converted with the arguments 0 and 6,
                            ' so a value gets the same parameters whichever layout is chosen;
                            ' change them together. Unlike the string fields, rates get no Nothing
                            ' check here.
                            .TxohstrsErRate = CType(VarToHPUnsignedNum(Me.TxohstrsErRate, 0, 6), Char())
                            ' The twelve monthly slots map zero-based elements to one-based
                            ' fields: TxohstrsAc(0) fills TxohstrsAc_1 and TxohstrsAc(11) fills
                            ' TxohstrsAc_12. Each array must therefore hold at least twelve
                            ' elements. A shorter array, or one that is Nothing, throws on
                            ' indexing, and the Catch below reports and rethrows that. Ac slots
                            ' are two wide, so "A" becomes "A " and a Nothing slot becomes two
                            ' spaces.
                            If Me.TxohstrsAc(0) IsNot Nothing Then
                                ' Worked example: TxohstrsAc(0) = "7" becomes "7 " after
                                ' PadRight(2), is converted with width 2 and is stored in
                                ' TxohstrsAc_1, while "12" passes through unchanged. Each CType
                                ' turns the converter's result into a Char array. A result that
                                ' cannot be converted to Char() would throw here and be reported
                                ' by the Catch like any other failure.
                                .TxohstrsAc_1 = CType(VBStrToHPStr(Me.TxohstrsAc(0).PadRight(2), 2), Char())
                            Else
                                ' The blank path calls VBStrToHPStr with the same width 2 as the
                                ' set path, so the stored field is built the same way whether or
                                ' not a value was present. Only the two characters passed in
                                ' differ.
                                .TxohstrsAc_1 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(1) IsNot Nothing Then
                                ' Element 1 goes to TxohstrsAc_2, and each pair below shifts both
                                ' numbers by one. Adding or renumbering a slot means changing the
                                ' array index, the field suffix and the matching pair in the host
                                ' branch together.
                                .TxohstrsAc_2 = CType(VBStrToHPStr(Me.TxohstrsAc(1).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_2 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(2) IsNot Nothing Then
                                .TxohstrsAc_3 = CType(VBStrToHPStr(Me.TxohstrsAc(2).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_3 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(3) IsNot Nothing Then
                                ' An empty string in this slot takes the set path, yet
                                ' "".PadRight(2) gives the same two blanks as Space(2). An empty
                                ' element and a Nothing element therefore produce the same
                                ' TxohstrsAc_4.
                                .TxohstrsAc_4 = CType(VBStrToHPStr(Me.TxohstrsAc(3).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_4 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(4) IsNot Nothing Then
                                .TxohstrsAc_5 = CType(VBStrToHPStr(Me.TxohstrsAc(4).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_5 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(5) IsNot Nothing Then
                                .TxohstrsAc_6 = CType(VBStrToHPStr(Me.TxohstrsAc(5).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_6 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Slots are written strictly in index order. If TxohstrsAc holds only
                            ' six elements, TxohstrsAc_1 to TxohstrsAc_6 are set and the read of
                            ' index 6 here throws. TxohstrsAc_7 onward, and every later member of
                            ' sQDBIInt, then keep their previous values.
                            If Me.TxohstrsAc(6) IsNot Nothing Then
                                .TxohstrsAc_7 = CType(VBStrToHPStr(Me.TxohstrsAc(6).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_7 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(7) IsNot Nothing Then
                                .TxohstrsAc_8 = CType(VBStrToHPStr(Me.TxohstrsAc(7).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_8 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(8) IsNot Nothing Then
                                ' Element 8 goes to TxohstrsAc_9. A two-character value such as
                                ' "AB" already matches the width and is passed on as it is.
                                .TxohstrsAc_9 = CType(VBStrToHPStr(Me.TxohstrsAc(8).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_9 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(9) IsNot Nothing Then
                                .TxohstrsAc_10 = CType(VBStrToHPStr(Me.TxohstrsAc(9).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_10 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(10) IsNot Nothing Then
                                ' Element 10 fills TxohstrsAc_11. A value with a trailing blank
                                ' such as "A " is passed untouched, since PadRight keeps it and no
                                ' field value is trimmed anywhere in this method.
                                .TxohstrsAc_11 = CType(VBStrToHPStr(Me.TxohstrsAc(10).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_11 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Index 11 is the highest Ac element read. An array with more than
                            ' twelve elements is accepted, and anything from index 12 on is not
                            ' part of the record.
                            If Me.TxohstrsAc(11) IsNot Nothing Then
                                .TxohstrsAc_12 = CType(VBStrToHPStr(Me.TxohstrsAc(11).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_12 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Ts slots are one character wide, and a Nothing slot becomes a single
                            ' space. Because PadRight(1) never trims, a value such as "XY" reaches
                            ' VBStrToHPStr at full length with width 1.
                            If Me.TxohstrsTs(0) IsNot Nothing Then
                                ' Example: TxohstrsTs(0) = "N" is already one character and is
                                ' passed unchanged with width 1 into TxohstrsTs_1. An empty string
                                ' becomes " " through PadRight(1), the same blank the Else path
                                ' supplies.
                                .TxohstrsTs_1 = CType(VBStrToHPStr(Me.TxohstrsTs(0).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Ts writing starts only after all twelve Ac fields are done, so a
                            ' fault in the Ts array cannot stop the Ac fields from being rewritten
                            ' first.
                            If Me.TxohstrsTs(1) IsNot Nothing Then
                                .TxohstrsTs_2 = CType(VBStrToHPStr(Me.TxohstrsTs(1).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(2) IsNot Nothing Then
                                ' A value that is a single blank, " ", is kept as it is, so
                                ' TxohstrsTs_3 then receives the same argument as it would for a
                                ' Nothing element.
                                .TxohstrsTs_3 = CType(VBStrToHPStr(Me.TxohstrsTs(2).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(3) IsNot Nothing Then
                                .TxohstrsTs_4 = CType(VBStrToHPStr(Me.TxohstrsTs(3).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(4) IsNot Nothing Then
                                .TxohstrsTs_5 = CType(VBStrToHPStr(Me.TxohstrsTs(4).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(5) IsNot Nothing Then
                                .TxohstrsTs_6 = CType(VBStrToHPStr(Me.TxohstrsTs(5).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(6) IsNot Nothing Then
                                ' Element 6 fills TxohstrsTs_7. Values keep their case, because
                                ' only the format name is upper-cased and never the field values.
                                .TxohstrsTs_7 = CType(VBStrToHPStr(Me.TxohstrsTs(6).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(7) IsNot Nothing Then
                                .TxohstrsTs_8 = CType(VBStrToHPStr(Me.TxohstrsTs(7).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(8) IsNot Nothing Then
                                .TxohstrsTs_9 = CType(VBStrToHPStr(Me.TxohstrsTs(8).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(9) IsNot Nothing Then
                                ' Each slot is tested and converted on its own. A Nothing element
                                ' in the middle, such as index 9 here, gives a blank TxohstrsTs_10
                                ' and does not shift later elements into earlier fields.
                                .TxohstrsTs_10 = CType(VBStrToHPStr(Me.TxohstrsTs(9).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(10) IsNot Nothing Then
                                .TxohstrsTs_11 = CType(VBStrToHPStr(Me.TxohstrsTs(10).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(11) IsNot Nothing Then
                                .TxohstrsTs_12 = CType(VBStrToHPStr(Me.TxohstrsTs(11).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Ic slots follow the same one-character rule and the same
                            ' zero-to-one-based mapping as Ts.
                            If Me.TxohstrsIc(0) IsNot Nothing Then
                                ' Example: TxohstrsIc(0) = "Y" reaches TxohstrsIc_1 as "Y" with
                                ' width 1, and a Nothing element gives one blank. Ic is processed
                                ' after Ts, so a Ts array shorter than twelve ends the method
                                ' before any Ic field of sQDBIInt is touched.
                                .TxohstrsIc_1 = CType(VBStrToHPStr(Me.TxohstrsIc(0).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(1) IsNot Nothing Then
                                .TxohstrsIc_2 = CType(VBStrToHPStr(Me.TxohstrsIc(1).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(2) IsNot Nothing Then
                                ' Example: TxohstrsIc(2) = "n" reaches TxohstrsIc_3 as "n" with
                                ' width 1. Values are not upper-cased, so "n" and "N" are passed
                                ' on differently.
                                .TxohstrsIc_3 = CType(VBStrToHPStr(Me.TxohstrsIc(2).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(3) IsNot Nothing Then
                                .TxohstrsIc_4 = CType(VBStrToHPStr(Me.TxohstrsIc(3).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(4) IsNot Nothing Then
                                .TxohstrsIc_5 = CType(VBStrToHPStr(Me.TxohstrsIc(4).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(5) IsNot Nothing Then
                                .TxohstrsIc_6 = CType(VBStrToHPStr(Me.TxohstrsIc(5).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(6) IsNot Nothing Then
                                .TxohstrsIc_7 = CType(VBStrToHPStr(Me.TxohstrsIc(6).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' The Ac, Ts and Ic arrays are read independently. Nothing here
                            ' requires them to have the same length, only that each reaches index
                            ' 11.
                            If Me.TxohstrsIc(7) IsNot Nothing Then
                                .TxohstrsIc_8 = CType(VBStrToHPStr(Me.TxohstrsIc(7).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(8) IsNot Nothing Then
                                .TxohstrsIc_9 = CType(VBStrToHPStr(Me.TxohstrsIc(8).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(9) IsNot Nothing Then
                                ' Element 9 fills TxohstrsIc_10. Every Ic slot is independent, so
                                ' a Nothing element here does not affect indexes 10 and 11.
                                .TxohstrsIc_10 = CType(VBStrToHPStr(Me.TxohstrsIc(9).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(10) IsNot Nothing Then
                                .TxohstrsIc_11 = CType(VBStrToHPStr(Me.TxohstrsIc(10).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(11) IsNot Nothing Then
                                ' After this line all thirty-six one- and two-character slot
                                ' fields of sQDBIInt have been rewritten, twelve each for Ac, Ts
                                ' and Ic.
                                .TxohstrsIc_12 = CType(VBStrToHPStr(Me.TxohstrsIc(11).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Employee rates are written first, then employer rates, each element
                            ' (k) going to field _k+1. The element is passed to the conversion as
                            ' it is, with no Nothing check.
                            .TxohstrsEmpeRate_1 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(0), 0, 6), Char())
                            ' Rates are written after every text slot. If TxohstrsEmpeRate is too
                            ' short, the failure therefore comes only after all Ac, Ts and Ic
                            ' fields of sQDBIInt have been replaced.
                            .TxohstrsEmpeRate_2 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(1), 0, 6), Char())
                            .TxohstrsEmpeRate_3 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(2), 0, 6), Char())
                            .TxohstrsEmpeRate_4 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(3), 0, 6), Char())
                            .TxohstrsEmpeRate_5 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(4), 0, 6), Char())
                            .TxohstrsEmpeRate_6 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(5), 0, 6), Char())
                            ' Element 6 fills TxohstrsEmpeRate_7. Each rate is read once and
                            ' passed on directly. This method does no rounding, scaling or range
                            ' check of its own.
                            .TxohstrsEmpeRate_7 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(6), 0, 6), Char())
                            .TxohstrsEmpeRate_8 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(7), 0, 6), Char())
                            .TxohstrsEmpeRate_9 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(8), 0, 6), Char())
                            .TxohstrsEmpeRate_10 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(9), 0, 6), Char())
                            .TxohstrsEmpeRate_11 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(10), 0, 6), Char())
                            .TxohstrsEmpeRate_12 = CType(VarToHPUnsignedNum(Me.TxohstrsEmpeRate(11), 0, 6), Char())
                            ' Employer rates begin only after all twelve employee rates are
                            ' stored. A short employer array therefore throws with every employee
                            ' rate already written.
                            .TxohstrsEmprRate_1 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(0), 0, 6), Char())
                            .TxohstrsEmprRate_2 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(1), 0, 6), Char())
                            .TxohstrsEmprRate_3 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(2), 0, 6), Char())
                            .TxohstrsEmprRate_4 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(3), 0, 6), Char())
                            .TxohstrsEmprRate_5 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(4), 0, 6), Char())
                            ' Element 5 fills TxohstrsEmprRate_6. Employee and employer rates with
                            ' the same index land in fields with the same suffix, so the pairs
                            ' line up by number.
                            .TxohstrsEmprRate_6 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(5), 0, 6), Char())
                            .TxohstrsEmprRate_7 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(6), 0, 6), Char())
                            .TxohstrsEmprRate_8 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(7), 0, 6), Char())
                            .TxohstrsEmprRate_9 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(8), 0, 6), Char())
                            .TxohstrsEmprRate_10 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(9), 0, 6), Char())
                            .TxohstrsEmprRate_11 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(10), 0, 6), Char())
                            ' After this line every member the QDBI branch sets has been assigned
                            ' in this call, 65 in all. That is two dates, the audit id, the
                            ' comment and TxohstrsErRate (5), thirty-six slot fields, and
                            ' twenty-four rates.
                            .TxohstrsEmprRate_12 = CType(VarToHPUnsignedNum(Me.TxohstrsEmprRate(11), 0, 6), Char())
                            ' This return is reached only when every field above converted without
                            ' an exception. sQDBIInt.AsString then builds the final text from the
                            ' fields just set.
                            Return sQDBIInt.AsString()
                        End With
                    Catch ex As System.Exception
                        ' MsgBox is modal, so the throw below only happens after the user
                        ' dismisses the box. If no one is at the screen, the call waits here.
                        MsgBox("Error in public AsString.  " &
                        "Class>" & "PERPAY" &
                        " and structure>" & "TXOHSTRS" & ".  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        ' The new exception carries the original message and stack trace only as
                        ' text. The original is not attached as InnerException, so callers cannot
                        ' catch on its type.
                        Throw New System.ApplicationException("Error in public AsString.  " &
                        "Class>" & "PERPAY" &
                        " and structure>" & "TXOHSTRS" & ".  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                ' This host layout is used for every format name other than QDBI. It differs from
                ' QDBI in three ways: dates and rates go through VBDateToCOMP and VarToCOMP, the
                ' audit id is 4 wide instead of 8, and the twelve buy rates are written only in
                ' this branch.
                Case Else
                    ' This Try likewise covers every conversion and the final sHPInt.AsString
                    ' call. As in the QDBI branch, members of sHPInt assigned before a failure
                    ' keep their new values, because the Catch only reports and rethrows.
                    Try
                        ' All writes here go to sHPInt. sQDBIInt is left untouched and keeps
                        ' whatever the last QDBI call stored there.
                        With sHPInt
                            ' Dates here become COMP fields, matching the COMP-3 date fields named
                            ' in the structure summary.
                            .TxohstrsEffDate = CType(VBDateToCOMP(Me.TxohstrsEffDate), Char())
                            ' The effective date is converted just before this line. If that
                            ' conversion throws, the audit date is never converted and neither
                            ' date member of sHPInt changes.
                            .TxohstrsAuditDate = CType(VBDateToCOMP(Me.TxohstrsAuditDate), Char())
                            ' Example for width 4: "AB12" passes unchanged and "AB1" becomes "AB1
                            ' ". A Nothing id takes the Else path and yields four blanks, and an
                            ' empty id gives the same four blanks through PadRight(4).
                            If Me.TxohstrsAuditId IsNot Nothing Then
                                ' The width is 4 here, against 8 in QDBI. Padding still never
                                ' shortens, so an id of 5 or more characters reaches VBStrToHPStr
                                ' longer than the width it is given.
                                .TxohstrsAuditId = CType(VBStrToHPStr(Me.TxohstrsAuditId.PadRight(4), 4), Char())
                            Else
                                .TxohstrsAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Me.TxohstrsComment IsNot Nothing Then
                                ' A comment of exactly 30 characters is passed unchanged, since
                                ' PadRight(30) adds nothing, while a 12-character comment gains 18
                                ' spaces before conversion.
                                .TxohstrsComment = CType(VBStrToHPStr(Me.TxohstrsComment.PadRight(30), 30), Char())
                            Else
                                .TxohstrsComment = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' This uses the same 0 and 6 arguments as the QDBI branch, passed to
                            ' VarToCOMP instead of VarToHPUnsignedNum.
                            .TxohstrsErRate = CType(VarToCOMP(Me.TxohstrsErRate, 0, 6), Char())
                            ' The slot widths (Ac 2, Ts 1, Ic 1) and the (k) to _k+1 mapping are
                            ' the same in both layouts. Only the date, rate and audit-id handling
                            ' differ.
                            If Me.TxohstrsAc(0) IsNot Nothing Then
                                ' Example: TxohstrsAc(0) = "3" becomes "3 " and is converted with
                                ' width 2 into TxohstrsAc_1 of sHPInt. This is the same argument
                                ' pair the QDBI branch passes for that value.
                                .TxohstrsAc_1 = CType(VBStrToHPStr(Me.TxohstrsAc(0).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_1 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(1) IsNot Nothing Then
                                ' Element 1 fills TxohstrsAc_2, as in the QDBI branch. The two
                                ' branches repeat the mapping separately, so editing one changes
                                ' only that layout.
                                .TxohstrsAc_2 = CType(VBStrToHPStr(Me.TxohstrsAc(1).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_2 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(2) IsNot Nothing Then
                                .TxohstrsAc_3 = CType(VBStrToHPStr(Me.TxohstrsAc(2).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_3 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(3) IsNot Nothing Then
                                .TxohstrsAc_4 = CType(VBStrToHPStr(Me.TxohstrsAc(3).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_4 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' If TxohstrsAc has exactly four elements, indexes 0 to 3 are written
                            ' and this read of index 4 throws. TxohstrsAc_5 to TxohstrsAc_12 and
                            ' every later member of sHPInt are then left as they were.
                            If Me.TxohstrsAc(4) IsNot Nothing Then
                                .TxohstrsAc_5 = CType(VBStrToHPStr(Me.TxohstrsAc(4).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_5 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(5) IsNot Nothing Then
                                .TxohstrsAc_6 = CType(VBStrToHPStr(Me.TxohstrsAc(5).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_6 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(6) IsNot Nothing Then
                                .TxohstrsAc_7 = CType(VBStrToHPStr(Me.TxohstrsAc(6).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_7 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(7) IsNot Nothing Then
                                ' Element 7 fills TxohstrsAc_8. A value of "XYZ" keeps all three
                                ' characters after PadRight(2) and is passed with width 2, so
                                ' VBStrToHPStr decides what happens to the extra character.
                                .TxohstrsAc_8 = CType(VBStrToHPStr(Me.TxohstrsAc(7).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_8 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(8) IsNot Nothing Then
                                .TxohstrsAc_9 = CType(VBStrToHPStr(Me.TxohstrsAc(8).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_9 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(9) IsNot Nothing Then
                                .TxohstrsAc_10 = CType(VBStrToHPStr(Me.TxohstrsAc(9).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_10 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.TxohstrsAc(10) IsNot Nothing Then
                                .TxohstrsAc_11 = CType(VBStrToHPStr(Me.TxohstrsAc(10).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_11 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Index 11 is also the last Ac element the host layout reads. Longer
                            ' arrays are accepted, and their extra elements do not appear in the
                            ' record.
                            If Me.TxohstrsAc(11) IsNot Nothing Then
                                .TxohstrsAc_12 = CType(VBStrToHPStr(Me.TxohstrsAc(11).PadRight(2), 2), Char())
                            Else
                                .TxohstrsAc_12 = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Ts writing starts after the twelfth Ac slot. Example: TxohstrsTs(0)
                            ' = "" takes the set path and becomes " " through PadRight(1), the
                            ' same single blank a Nothing element gets.
                            If Me.TxohstrsTs(0) IsNot Nothing Then
                                .TxohstrsTs_1 = CType(VBStrToHPStr(Me.TxohstrsTs(0).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(1) IsNot Nothing Then
                                .TxohstrsTs_2 = CType(VBStrToHPStr(Me.TxohstrsTs(1).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(2) IsNot Nothing Then
                                .TxohstrsTs_3 = CType(VBStrToHPStr(Me.TxohstrsTs(2).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(3) IsNot Nothing Then
                                .TxohstrsTs_4 = CType(VBStrToHPStr(Me.TxohstrsTs(3).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(4) IsNot Nothing Then
                                ' Element 4 fills TxohstrsTs_5. A single blank " " and a Nothing
                                ' element both give VBStrToHPStr one space with width 1.
                                .TxohstrsTs_5 = CType(VBStrToHPStr(Me.TxohstrsTs(4).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(5) IsNot Nothing Then
                                .TxohstrsTs_6 = CType(VBStrToHPStr(Me.TxohstrsTs(5).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(6) IsNot Nothing Then
                                .TxohstrsTs_7 = CType(VBStrToHPStr(Me.TxohstrsTs(6).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(7) IsNot Nothing Then
                                .TxohstrsTs_8 = CType(VBStrToHPStr(Me.TxohstrsTs(7).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(8) IsNot Nothing Then
                                .TxohstrsTs_9 = CType(VBStrToHPStr(Me.TxohstrsTs(8).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(9) IsNot Nothing Then
                                .TxohstrsTs_10 = CType(VBStrToHPStr(Me.TxohstrsTs(9).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(10) IsNot Nothing Then
                                .TxohstrsTs_11 = CType(VBStrToHPStr(Me.TxohstrsTs(10).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsTs(11) IsNot Nothing Then
                                .TxohstrsTs_12 = CType(VBStrToHPStr(Me.TxohstrsTs(11).PadRight(1), 1), Char())
                            Else
                                .TxohstrsTs_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Ic follows Ts in this branch too. Example: TxohstrsIc(0) = "Y" is
                            ' already one character and reaches TxohstrsIc_1 unchanged with width
                            ' 1.
                            If Me.TxohstrsIc(0) IsNot Nothing Then
                                .TxohstrsIc_1 = CType(VBStrToHPStr(Me.TxohstrsIc(0).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(1) IsNot Nothing Then
                                .TxohstrsIc_2 = CType(VBStrToHPStr(Me.TxohstrsIc(1).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(2) IsNot Nothing Then
                                .TxohstrsIc_3 = CType(VBStrToHPStr(Me.TxohstrsIc(2).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(3) IsNot Nothing Then
                                .TxohstrsIc_4 = CType(VBStrToHPStr(Me.TxohstrsIc(3).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(4) IsNot Nothing Then
                                ' Element 4 fills TxohstrsIc_5. The Ic fields are written after
                                ' all Ts fields, so if both arrays are short, the reported error
                                ' comes from Ts.
                                .TxohstrsIc_5 = CType(VBStrToHPStr(Me.TxohstrsIc(4).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(5) IsNot Nothing Then
                                .TxohstrsIc_6 = CType(VBStrToHPStr(Me.TxohstrsIc(5).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(6) IsNot Nothing Then
                                .TxohstrsIc_7 = CType(VBStrToHPStr(Me.TxohstrsIc(6).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(7) IsNot Nothing Then
                                .TxohstrsIc_8 = CType(VBStrToHPStr(Me.TxohstrsIc(7).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(8) IsNot Nothing Then
                                .TxohstrsIc_9 = CType(VBStrToHPStr(Me.TxohstrsIc(8).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(9) IsNot Nothing Then
                                .TxohstrsIc_10 = CType(VBStrToHPStr(Me.TxohstrsIc(9).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If Me.TxohstrsIc(10) IsNot Nothing Then
                                .TxohstrsIc_11 = CType(VBStrToHPStr(Me.TxohstrsIc(10).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' TxohstrsIc(11) is the last text element read. The rates that follow
                            ' each need their own array of at least twelve elements, whatever the
                            ' lengths of Ac, Ts and Ic.
                            If Me.TxohstrsIc(11) IsNot Nothing Then
                                .TxohstrsIc_12 = CType(VBStrToHPStr(Me.TxohstrsIc(11).PadRight(1), 1), Char())
                            Else
                                .TxohstrsIc_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' Each rate is converted with VarToCOMP(…, 0, 6), element (k) into
                            ' field _k+1, with no Nothing check on the element.
                            .TxohstrsEmpeRate_1 = CType(VarToCOMP(Me.TxohstrsEmpeRate(0), 0, 6), Char())
                            ' The employee rates are reached only after all thirty-six slot fields
                            ' are set. A short TxohstrsEmpeRate array therefore throws with every
                            ' text field of sHPInt already rewritten.
                            .TxohstrsEmpeRate_2 = CType(VarToCOMP(Me.TxohstrsEmpeRate(1), 0, 6), Char())
                            .TxohstrsEmpeRate_3 = CType(VarToCOMP(Me.TxohstrsEmpeRate(2), 0, 6), Char())
                            .TxohstrsEmpeRate_4 = CType(VarToCOMP(Me.TxohstrsEmpeRate(3), 0, 6), Char())
                            .TxohstrsEmpeRate_5 = CType(VarToCOMP(Me.TxohstrsEmpeRate(4), 0, 6), Char())
                            .TxohstrsEmpeRate_6 = CType(VarToCOMP(Me.TxohstrsEmpeRate(5), 0, 6), Char())
                            ' Element 6 fills TxohstrsEmpeRate_7. The value is read directly from
                            ' the array, and no default is put in place of a missing element.
                            .TxohstrsEmpeRate_7 = CType(VarToCOMP(Me.TxohstrsEmpeRate(6), 0, 6), Char())
                            .TxohstrsEmpeRate_8 = CType(VarToCOMP(Me.TxohstrsEmpeRate(7), 0, 6), Char())
                            .TxohstrsEmpeRate_9 = CType(VarToCOMP(Me.TxohstrsEmpeRate(8), 0, 6), Char())
                            .TxohstrsEmpeRate_10 = CType(VarToCOMP(Me.TxohstrsEmpeRate(9), 0, 6), Char())
                            .TxohstrsEmpeRate_11 = CType(VarToCOMP(Me.TxohstrsEmpeRate(10), 0, 6), Char())
                            .TxohstrsEmpeRate_12 = CType(VarToCOMP(Me.TxohstrsEmpeRate(11), 0, 6), Char())
                            ' Employer rates begin after the twelfth employee rate. With an
                            ' employer array of three elements, TxohstrsEmprRate_1 to
                            ' TxohstrsEmprRate_3 are set and the read of index 3 throws.
                            .TxohstrsEmprRate_1 = CType(VarToCOMP(Me.TxohstrsEmprRate(0), 0, 6), Char())
                            .TxohstrsEmprRate_2 = CType(VarToCOMP(Me.TxohstrsEmprRate(1), 0, 6), Char())
                            .TxohstrsEmprRate_3 = CType(VarToCOMP(Me.TxohstrsEmprRate(2), 0, 6), Char())
                            .TxohstrsEmprRate_4 = CType(VarToCOMP(Me.TxohstrsEmprRate(3), 0, 6), Char())
                            .TxohstrsEmprRate_5 = CType(VarToCOMP(Me.TxohstrsEmprRate(4), 0, 6), Char())
                            ' Element 5 fills TxohstrsEmprRate_6, the same suffix that element 5
                            ' of the employee and buy rates uses.
                            .TxohstrsEmprRate_6 = CType(VarToCOMP(Me.TxohstrsEmprRate(5), 0, 6), Char())
                            .TxohstrsEmprRate_7 = CType(VarToCOMP(Me.TxohstrsEmprRate(6), 0, 6), Char())
                            .TxohstrsEmprRate_8 = CType(VarToCOMP(Me.TxohstrsEmprRate(7), 0, 6), Char())
                            .TxohstrsEmprRate_9 = CType(VarToCOMP(Me.TxohstrsEmprRate(8), 0, 6), Char())
                            .TxohstrsEmprRate_10 = CType(VarToCOMP(Me.TxohstrsEmprRate(9), 0, 6), Char())
                            .TxohstrsEmprRate_11 = CType(VarToCOMP(Me.TxohstrsEmprRate(10), 0, 6), Char())
                            .TxohstrsEmprRate_12 = CType(VarToCOMP(Me.TxohstrsEmprRate(11), 0, 6), Char())
                            ' Buy rates follow the same mapping and arguments as the other rates.
                            ' TxohstrsBuyRate must also hold twelve elements, but only when this
                            ' branch runs, since the QDBI branch never reads it.
                            .TxohstrsBuyRate_1 = CType(VarToCOMP(Me.TxohstrsBuyRate(0), 0, 6), Char())
                            ' With a buy-rate array of one element, TxohstrsBuyRate_1 is written
                            ' and this read of index 1 is the first to throw. By then 66 members
                            ' of sHPInt have been set: the 65 shared with the QDBI layout plus the
                            ' first buy rate.
                            .TxohstrsBuyRate_2 = CType(VarToCOMP(Me.TxohstrsBuyRate(1), 0, 6), Char())
                            .TxohstrsBuyRate_3 = CType(VarToCOMP(Me.TxohstrsBuyRate(2), 0, 6), Char())
                            .TxohstrsBuyRate_4 = CType(VarToCOMP(Me.TxohstrsBuyRate(3), 0, 6), Char())
                            .TxohstrsBuyRate_5 = CType(VarToCOMP(Me.TxohstrsBuyRate(4), 0, 6), Char())
                            .TxohstrsBuyRate_6 = CType(VarToCOMP(Me.TxohstrsBuyRate(5), 0, 6), Char())
                            ' Element 6 fills TxohstrsBuyRate_7. These buy-rate fields are set
                            ' only on sHPInt.
                            .TxohstrsBuyRate_7 = CType(VarToCOMP(Me.TxohstrsBuyRate(6), 0, 6), Char())
                            .TxohstrsBuyRate_8 = CType(VarToCOMP(Me.TxohstrsBuyRate(7), 0, 6), Char())
                            .TxohstrsBuyRate_9 = CType(VarToCOMP(Me.TxohstrsBuyRate(8), 0, 6), Char())
                            .TxohstrsBuyRate_10 = CType(VarToCOMP(Me.TxohstrsBuyRate(9), 0, 6), Char())
                            .TxohstrsBuyRate_11 = CType(VarToCOMP(Me.TxohstrsBuyRate(10), 0, 6), Char())
                            ' After this assignment the host branch has set 77 members, the same
                            ' 65 the QDBI branch sets plus the twelve buy rates.
                            .TxohstrsBuyRate_12 = CType(VarToCOMP(Me.TxohstrsBuyRate(11), 0, 6), Char())
                            ' sHPInt.AsString assembles the host record from the fields just set.
                            ' It is reached only if no conversion above threw.
                            Return sHPInt.AsString()
                        End With
                    Catch ex As System.Exception
                        ' The report-then-rethrow matches the QDBI branch word for word. Because
                        ' the text is identical, the message alone does not say which layout
                        ' failed.
                        MsgBox("Error in public AsString.  " &
                        "Class>" & "PERPAY" &
                        " and structure>" & "TXOHSTRS" & ".  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        ' As in the QDBI branch, the original exception survives only as message
                        ' and stack-trace text, not as InnerException.
                        Throw New System.ApplicationException("Error in public AsString.  " &
                        "Class>" & "PERPAY" &
                        " and structure>" & "TXOHSTRS" & ".  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
            End Select
        End Function


#End Region


    End Structure
#End Region


#End Region

End Class
