Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.Database

Partial Public Class PERPAY
    Partial Public Structure TXCASTRH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-width text for this record in one of two layouts, chosen by
        ''' DataFormatString. Any failure is shown in a message box and then rethrown as
        ''' ApplicationException, so no partial string is ever returned.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strDataFormatString As String
            ' UCase runs before Trim, and Trim strips only leading and trailing spaces, so inner
            ' characters stay in place. "Q DBI" keeps its inner space and "QDBI." keeps its dot.
            ' Neither equals "QDBI", so each silently selects the sHPInt layout instead of raising
            ' an error.
            strDataFormatString = Trim(UCase(DataFormatString))
            ' Only "QDBI" selects the sQDBIInt layout, after trimming and upper-casing, so " qdbi
            ' " also matches. Any other value, including an empty string or Nothing, falls through
            ' to the sHPInt layout without an error.
            If (strDataFormatString = "QDBI") Then
                ' This Try covers both the field conversions and the final AsString call on
                ' sQDBIInt, so a failure in either reaches the same Catch. TXCASTRH is a
                ' Structure, so sQDBIInt belongs to the value this method runs on. A call on a
                ' copy, or through an IMasterfileRetriever reference holding a boxed copy, updates
                ' that copy's sQDBIInt and not the caller's original variable.
                Try

                    ' The conversions write straight into sQDBIInt. A call that fails partway
                    ' leaves the fields assigned before the failure changed, and the later ones
                    ' keep whatever they held before.
                    With sQDBIInt
                        ' In this layout every date, service period and rate goes through the
                        ' HPUnsignedNum conversions. The other layout uses the COMP conversions
                        ' for the same fields.
                        .TxcastrhEffDate = QSSHPNET.VBDateToHPUnsignedNum(TxcastrhEffDate)
                        ' AuditDate is converted only after EffDate. A failure on EffDate leaves
                        ' AuditDate in sQDBIInt untouched. A failure here leaves the newly
                        ' converted EffDate already stored.
                        .TxcastrhAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TxcastrhAuditDate)
                        ' PadRight on Nothing would throw and send the whole record to the Catch.
                        ' The check writes a missing audit id as 8 spaces instead.
                        If TxcastrhAuditId IsNot Nothing Then
                            ' PadRight only adds spaces and never shortens. A value longer than 8
                            ' characters reaches VBStrToHPStr at full length, with 8 still passed
                            ' as the width.
                            .TxcastrhAuditId = QSSHPNET.VBStrToHPStr(TxcastrhAuditId.PadRight(8), 8)
                        Else
                            ' Space(8) yields exactly the width passed as the second argument. An
                            ' empty string padded by PadRight(8) gives the same 8 spaces, so a
                            ' Nothing id and an empty id produce identical output.
                            .TxcastrhAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The same Nothing-to-spaces rule applies here, at 30 characters.
                        If TxcastrhDesc IsNot Nothing Then
                            ' A 12-character description gets 18 trailing spaces from PadRight to
                            ' make 30 before it reaches VBStrToHPStr. The value held in
                            ' TxcastrhDesc itself is not changed by the padding.
                            .TxcastrhDesc = QSSHPNET.VBStrToHPStr(TxcastrhDesc.PadRight(30), 30)
                        Else
                            ' An empty Desc and a Nothing Desc both reach VBStrToHPStr as 30
                            ' spaces, so the resulting text cannot tell the two apart.
                            .TxcastrhDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The same rule applies here, at 14 characters. This width is the same in
                        ' both layouts.
                        If TxcastrhRfu IsNot Nothing Then
                            ' A 3-character Rfu value gets 11 spaces appended to reach 14 before
                            ' conversion, the same padding rule used for AuditId and Desc.
                            .TxcastrhRfu = QSSHPNET.VBStrToHPStr(TxcastrhRfu.PadRight(14), 14)
                        Else
                            ' Rfu is the last text field. Every assignment after this one reads an
                            ' element of an array and passes it with two numeric arguments.
                            .TxcastrhRfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        End If
                        ' Elements 0 through 11 fill fields _1 to _12 in order, so index i lands
                        ' in field i + 1. Each array used below therefore needs at least 12
                        ' elements. A shorter array, or one that is Nothing, throws into the
                        ' Catch. Elements past index 11 are never written.
                        .TxcastrhServBeg_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(0), 8, 0)
                        ' Index 1 goes to field _2, so TxcastrhServBeg(1) is written to
                        ' TxcastrhServBeg_2. If the array holds only one element, this line
                        ' throws. TxcastrhServBeg_1 then already has its new value, and _2 onward,
                        ' plus every later field, keep the values they held before.
                        .TxcastrhServBeg_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(1), 8, 0)
                        .TxcastrhServBeg_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(2), 8, 0)
                        .TxcastrhServBeg_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(3), 8, 0)
                        .TxcastrhServBeg_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(4), 8, 0)
                        .TxcastrhServBeg_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(5), 8, 0)
                        .TxcastrhServBeg_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(6), 8, 0)
                        ' A ServBeg array of exactly 7 elements fails on this read of index 7.
                        ' ServBeg_1 to ServBeg_7 are then new in sQDBIInt, while ServBeg_8 to
                        ' ServBeg_12 and all later fields are left as they were.
                        .TxcastrhServBeg_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(7), 8, 0)
                        .TxcastrhServBeg_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(8), 8, 0)
                        .TxcastrhServBeg_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(9), 8, 0)
                        .TxcastrhServBeg_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(10), 8, 0)
                        ' Index 11 is the last position read from TxcastrhServBeg. An array
                        ' declared with upper bound 11 holds 12 elements, which is exactly enough.
                        .TxcastrhServBeg_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServBeg(11), 8, 0)
                        ' Service ends use the same 12 positions and the same 8, 0 arguments as
                        ' the begin values. ServBeg(i) and ServEnd(i) always land in fields with
                        ' the same suffix.
                        .TxcastrhServEnd_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(0), 8, 0)
                        ' ServEnd is read only after all twelve ServBeg values are stored. An
                        ' error anywhere in ServEnd therefore leaves the full ServBeg set already
                        ' converted in sQDBIInt.
                        .TxcastrhServEnd_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(1), 8, 0)
                        .TxcastrhServEnd_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(2), 8, 0)
                        .TxcastrhServEnd_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(3), 8, 0)
                        .TxcastrhServEnd_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(4), 8, 0)
                        .TxcastrhServEnd_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(5), 8, 0)
                        .TxcastrhServEnd_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(6), 8, 0)
                        .TxcastrhServEnd_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(7), 8, 0)
                        .TxcastrhServEnd_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(8), 8, 0)
                        .TxcastrhServEnd_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(9), 8, 0)
                        .TxcastrhServEnd_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(10), 8, 0)
                        ' After this twelfth ServEnd value, every remaining array in the branch is
                        ' a rate array converted with the same pair of arguments.
                        .TxcastrhServEnd_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhServEnd(11), 8, 0)
                        ' From here to the end of the block, every rate array is converted with
                        ' the arguments 0, 6, not the 8, 0 used for service periods. The other
                        ' layout passes the same pairs for the same fields.
                        .TxcastrhEeRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(0), 0, 6)
                        ' EeRate(1) lands in TxcastrhEeRate_2. The index-plus-one rule holds for
                        ' each rate group below, so index 11 of any rate array is written to that
                        ' group's _12 field.
                        .TxcastrhEeRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(1), 0, 6)
                        .TxcastrhEeRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(2), 0, 6)
                        .TxcastrhEeRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(3), 0, 6)
                        .TxcastrhEeRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(4), 0, 6)
                        ' An EeRate array of 5 elements fails here on index 5. EeRate_1 to
                        ' EeRate_5 are new, and EeRate_6 onward keep their old values along with
                        ' every group that follows.
                        .TxcastrhEeRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(5), 0, 6)
                        .TxcastrhEeRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(6), 0, 6)
                        .TxcastrhEeRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(7), 0, 6)
                        .TxcastrhEeRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(8), 0, 6)
                        .TxcastrhEeRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(9), 0, 6)
                        .TxcastrhEeRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(10), 0, 6)
                        .TxcastrhEeRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEeRate(11), 0, 6)
                        ' ErRate starts only after all twelve EeRate fields are written. If
                        ' TxcastrhErRate has 11 elements, ErRate_1 to ErRate_11 take new values
                        ' and the read at index 11 throws. ErRate_12 and every later group then
                        ' keep their previous contents.
                        .TxcastrhErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(0), 0, 6)
                        .TxcastrhErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(1), 0, 6)
                        .TxcastrhErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(2), 0, 6)
                        .TxcastrhErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(3), 0, 6)
                        .TxcastrhErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(4), 0, 6)
                        .TxcastrhErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(5), 0, 6)
                        .TxcastrhErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(6), 0, 6)
                        .TxcastrhErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(7), 0, 6)
                        .TxcastrhErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(8), 0, 6)
                        .TxcastrhErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(9), 0, 6)
                        .TxcastrhErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(10), 0, 6)
                        .TxcastrhErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhErRate(11), 0, 6)
                        ' RwErRate follows ErRate with the same 0, 6 arguments. If this array is
                        ' Nothing, the very first read here throws, after every earlier group has
                        ' already been stored in sQDBIInt.
                        .TxcastrhRwErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(0), 0, 6)
                        .TxcastrhRwErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(1), 0, 6)
                        .TxcastrhRwErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(2), 0, 6)
                        .TxcastrhRwErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(3), 0, 6)
                        .TxcastrhRwErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(4), 0, 6)
                        .TxcastrhRwErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(5), 0, 6)
                        .TxcastrhRwErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(6), 0, 6)
                        .TxcastrhRwErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(7), 0, 6)
                        .TxcastrhRwErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(8), 0, 6)
                        .TxcastrhRwErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(9), 0, 6)
                        .TxcastrhRwErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(10), 0, 6)
                        .TxcastrhRwErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRwErRate(11), 0, 6)
                        ' EoErRate is converted next, its twelve values filling the _1 to _12
                        ' fields in index order like each group before it.
                        .TxcastrhEoErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(0), 0, 6)
                        .TxcastrhEoErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(1), 0, 6)
                        .TxcastrhEoErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(2), 0, 6)
                        .TxcastrhEoErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(3), 0, 6)
                        .TxcastrhEoErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(4), 0, 6)
                        .TxcastrhEoErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(5), 0, 6)
                        ' An EoErRate array of exactly 6 elements fails on this read of index 6.
                        ' EoErRate_1 to _6 hold new values, and EoErRate_7 onward plus everything
                        ' after them keep what they held.
                        .TxcastrhEoErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(6), 0, 6)
                        .TxcastrhEoErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(7), 0, 6)
                        .TxcastrhEoErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(8), 0, 6)
                        .TxcastrhEoErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(9), 0, 6)
                        .TxcastrhEoErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(10), 0, 6)
                        .TxcastrhEoErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhEoErRate(11), 0, 6)
                        ' DbsEeRate and then DbsErRate follow. An exception from
                        ' VarToHPUnsignedNum on any single element stops the sequence at that
                        ' field, with the same partial result as a short array.
                        .TxcastrhDbsEeRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(0), 0, 6)
                        .TxcastrhDbsEeRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(1), 0, 6)
                        .TxcastrhDbsEeRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(2), 0, 6)
                        .TxcastrhDbsEeRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(3), 0, 6)
                        .TxcastrhDbsEeRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(4), 0, 6)
                        .TxcastrhDbsEeRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(5), 0, 6)
                        .TxcastrhDbsEeRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(6), 0, 6)
                        .TxcastrhDbsEeRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(7), 0, 6)
                        .TxcastrhDbsEeRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(8), 0, 6)
                        .TxcastrhDbsEeRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(9), 0, 6)
                        .TxcastrhDbsEeRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(10), 0, 6)
                        .TxcastrhDbsEeRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsEeRate(11), 0, 6)
                        ' DbsErRate closes the first run of rate groups. The groups that follow
                        ' repeat the same names with New inserted and pass the same 0, 6
                        ' arguments.
                        .TxcastrhDbsErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(0), 0, 6)
                        .TxcastrhDbsErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(1), 0, 6)
                        .TxcastrhDbsErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(2), 0, 6)
                        .TxcastrhDbsErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(3), 0, 6)
                        .TxcastrhDbsErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(4), 0, 6)
                        .TxcastrhDbsErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(5), 0, 6)
                        .TxcastrhDbsErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(6), 0, 6)
                        .TxcastrhDbsErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(7), 0, 6)
                        .TxcastrhDbsErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(8), 0, 6)
                        .TxcastrhDbsErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(9), 0, 6)
                        .TxcastrhDbsErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(10), 0, 6)
                        .TxcastrhDbsErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhDbsErRate(11), 0, 6)
                        ' NewEeRate opens a second run in the same order as the first: Ee, Er,
                        ' RwEr, EoEr, DbsEe, DbsEr. NewEeRate(i) and EeRate(i) both land in fields
                        ' with suffix i + 1, for example index 4 in NewEeRate_5 and in EeRate_5.
                        .TxcastrhNewEeRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(0), 0, 6)
                        .TxcastrhNewEeRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(1), 0, 6)
                        .TxcastrhNewEeRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(2), 0, 6)
                        .TxcastrhNewEeRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(3), 0, 6)
                        .TxcastrhNewEeRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(4), 0, 6)
                        .TxcastrhNewEeRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(5), 0, 6)
                        .TxcastrhNewEeRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(6), 0, 6)
                        .TxcastrhNewEeRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(7), 0, 6)
                        .TxcastrhNewEeRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(8), 0, 6)
                        .TxcastrhNewEeRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(9), 0, 6)
                        .TxcastrhNewEeRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(10), 0, 6)
                        .TxcastrhNewEeRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEeRate(11), 0, 6)
                        ' NewErRate mirrors ErRate position for position and is read only after
                        ' all twelve NewEeRate values are stored.
                        .TxcastrhNewErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(0), 0, 6)
                        .TxcastrhNewErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(1), 0, 6)
                        .TxcastrhNewErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(2), 0, 6)
                        .TxcastrhNewErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(3), 0, 6)
                        .TxcastrhNewErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(4), 0, 6)
                        .TxcastrhNewErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(5), 0, 6)
                        ' A NewErRate array of 6 elements fails here on index 6, leaving
                        ' NewErRate_7 to _12 and all later fields unchanged.
                        .TxcastrhNewErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(6), 0, 6)
                        .TxcastrhNewErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(7), 0, 6)
                        .TxcastrhNewErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(8), 0, 6)
                        .TxcastrhNewErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(9), 0, 6)
                        .TxcastrhNewErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(10), 0, 6)
                        .TxcastrhNewErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewErRate(11), 0, 6)
                        ' NewRwErRate mirrors RwErRate. It is reached only after the two New
                        ' groups above are complete.
                        .TxcastrhNewRwErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(0), 0, 6)
                        .TxcastrhNewRwErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(1), 0, 6)
                        .TxcastrhNewRwErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(2), 0, 6)
                        .TxcastrhNewRwErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(3), 0, 6)
                        .TxcastrhNewRwErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(4), 0, 6)
                        .TxcastrhNewRwErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(5), 0, 6)
                        .TxcastrhNewRwErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(6), 0, 6)
                        .TxcastrhNewRwErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(7), 0, 6)
                        .TxcastrhNewRwErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(8), 0, 6)
                        .TxcastrhNewRwErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(9), 0, 6)
                        .TxcastrhNewRwErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(10), 0, 6)
                        .TxcastrhNewRwErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewRwErRate(11), 0, 6)
                        ' NewEoErRate mirrors EoErRate, with the same twelve positions and the
                        ' same arguments.
                        .TxcastrhNewEoErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(0), 0, 6)
                        .TxcastrhNewEoErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(1), 0, 6)
                        .TxcastrhNewEoErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(2), 0, 6)
                        .TxcastrhNewEoErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(3), 0, 6)
                        .TxcastrhNewEoErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(4), 0, 6)
                        .TxcastrhNewEoErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(5), 0, 6)
                        .TxcastrhNewEoErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(6), 0, 6)
                        .TxcastrhNewEoErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(7), 0, 6)
                        .TxcastrhNewEoErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(8), 0, 6)
                        .TxcastrhNewEoErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(9), 0, 6)
                        .TxcastrhNewEoErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(10), 0, 6)
                        .TxcastrhNewEoErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewEoErRate(11), 0, 6)
                        ' NewDbsEeRate mirrors DbsEeRate. Index 0 goes to NewDbsEeRate_1, and so
                        ' on up to index 11 in NewDbsEeRate_12.
                        .TxcastrhNewDbsEeRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(0), 0, 6)
                        .TxcastrhNewDbsEeRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(1), 0, 6)
                        .TxcastrhNewDbsEeRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(2), 0, 6)
                        .TxcastrhNewDbsEeRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(3), 0, 6)
                        .TxcastrhNewDbsEeRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(4), 0, 6)
                        .TxcastrhNewDbsEeRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(5), 0, 6)
                        .TxcastrhNewDbsEeRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(6), 0, 6)
                        .TxcastrhNewDbsEeRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(7), 0, 6)
                        .TxcastrhNewDbsEeRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(8), 0, 6)
                        .TxcastrhNewDbsEeRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(9), 0, 6)
                        .TxcastrhNewDbsEeRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(10), 0, 6)
                        .TxcastrhNewDbsEeRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsEeRate(11), 0, 6)
                        ' NewDbsErRate is the last New group. After its twelfth value only the
                        ' four RfuRate arrays remain to be read.
                        .TxcastrhNewDbsErRate_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(0), 0, 6)
                        .TxcastrhNewDbsErRate_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(1), 0, 6)
                        .TxcastrhNewDbsErRate_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(2), 0, 6)
                        .TxcastrhNewDbsErRate_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(3), 0, 6)
                        .TxcastrhNewDbsErRate_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(4), 0, 6)
                        .TxcastrhNewDbsErRate_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(5), 0, 6)
                        .TxcastrhNewDbsErRate_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(6), 0, 6)
                        .TxcastrhNewDbsErRate_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(7), 0, 6)
                        .TxcastrhNewDbsErRate_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(8), 0, 6)
                        .TxcastrhNewDbsErRate_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(9), 0, 6)
                        .TxcastrhNewDbsErRate_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(10), 0, 6)
                        .TxcastrhNewDbsErRate_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhNewDbsErRate(11), 0, 6)
                        ' RfuRate1 through RfuRate4 are converted like the other rates. Each must
                        ' also hold at least 12 elements, or the whole call fails.
                        .TxcastrhRfuRate1_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(0), 0, 6)
                        ' RfuRate1(1) lands in TxcastrhRfuRate1_2. The digit after RfuRate picks
                        ' the array, and the number after the underscore is the element index plus
                        ' one.
                        .TxcastrhRfuRate1_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(1), 0, 6)
                        .TxcastrhRfuRate1_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(2), 0, 6)
                        .TxcastrhRfuRate1_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(3), 0, 6)
                        .TxcastrhRfuRate1_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(4), 0, 6)
                        .TxcastrhRfuRate1_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(5), 0, 6)
                        ' An RfuRate1 array of 6 elements fails here on index 6, after every other
                        ' rate group in the branch has already been converted.
                        .TxcastrhRfuRate1_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(6), 0, 6)
                        .TxcastrhRfuRate1_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(7), 0, 6)
                        .TxcastrhRfuRate1_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(8), 0, 6)
                        .TxcastrhRfuRate1_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(9), 0, 6)
                        .TxcastrhRfuRate1_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(10), 0, 6)
                        .TxcastrhRfuRate1_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate1(11), 0, 6)
                        ' RfuRate2 is read only after all of RfuRate1, so a short RfuRate2 leaves
                        ' RfuRate1 fully converted and RfuRate3 and RfuRate4 untouched.
                        .TxcastrhRfuRate2_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(0), 0, 6)
                        .TxcastrhRfuRate2_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(1), 0, 6)
                        .TxcastrhRfuRate2_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(2), 0, 6)
                        .TxcastrhRfuRate2_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(3), 0, 6)
                        .TxcastrhRfuRate2_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(4), 0, 6)
                        .TxcastrhRfuRate2_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(5), 0, 6)
                        .TxcastrhRfuRate2_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(6), 0, 6)
                        .TxcastrhRfuRate2_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(7), 0, 6)
                        .TxcastrhRfuRate2_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(8), 0, 6)
                        .TxcastrhRfuRate2_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(9), 0, 6)
                        .TxcastrhRfuRate2_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(10), 0, 6)
                        .TxcastrhRfuRate2_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate2(11), 0, 6)
                        ' RfuRate3 follows RfuRate2 in the same pattern, index i into field i + 1.
                        .TxcastrhRfuRate3_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(0), 0, 6)
                        .TxcastrhRfuRate3_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(1), 0, 6)
                        .TxcastrhRfuRate3_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(2), 0, 6)
                        .TxcastrhRfuRate3_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(3), 0, 6)
                        .TxcastrhRfuRate3_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(4), 0, 6)
                        .TxcastrhRfuRate3_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(5), 0, 6)
                        .TxcastrhRfuRate3_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(6), 0, 6)
                        .TxcastrhRfuRate3_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(7), 0, 6)
                        .TxcastrhRfuRate3_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(8), 0, 6)
                        .TxcastrhRfuRate3_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(9), 0, 6)
                        .TxcastrhRfuRate3_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(10), 0, 6)
                        .TxcastrhRfuRate3_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate3(11), 0, 6)
                        ' RfuRate4 is the final array read in this branch.
                        .TxcastrhRfuRate4_1 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(0), 0, 6)
                        .TxcastrhRfuRate4_2 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(1), 0, 6)
                        .TxcastrhRfuRate4_3 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(2), 0, 6)
                        .TxcastrhRfuRate4_4 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(3), 0, 6)
                        .TxcastrhRfuRate4_5 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(4), 0, 6)
                        .TxcastrhRfuRate4_6 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(5), 0, 6)
                        ' Reading index 7 here means an RfuRate4 array of 7 elements fails at this
                        ' line, the latest array group at which a short array can stop the call.
                        .TxcastrhRfuRate4_7 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(6), 0, 6)
                        .TxcastrhRfuRate4_8 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(7), 0, 6)
                        .TxcastrhRfuRate4_9 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(8), 0, 6)
                        .TxcastrhRfuRate4_10 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(9), 0, 6)
                        .TxcastrhRfuRate4_11 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(10), 0, 6)
                        ' This is the last assignment before the text is taken. Counting every
                        ' group, the branch fills 5 single fields plus 18 arrays of 12 elements
                        ' each, so 216 array-derived fields, 221 assignments in all. The Return
                        ' that follows is inside the Try, so an exception from sQDBIInt.AsString
                        ' is also shown and rethrown.
                        .TxcastrhRfuRate4_12 = QSSHPNET.VarToHPUnsignedNum(TxcastrhRfuRate4(11), 0, 6)

                        ' The text is taken only after every field has been assigned. sQDBIInt
                        ' keeps the converted values after the call returns.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As System.Exception
                    ' The QDBI branch and the other branch build identical text. The message
                    ' therefore does not show which layout was being written.
                    Dim clause As String = "Error in public AsString.  Class>PERPAY and structure>TXCASTRH."
                    ' MsgBox is modal and runs before the Throw. The caller receives the exception
                    ' only after the box is closed.
                    MsgBox(clause & "  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    ' The original message and stack trace travel only as text in the new message.
                    ' InnerException is not set, so callers see ApplicationException whatever the
                    ' original exception type was.
                    Throw New System.ApplicationException(clause & "  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                ' This Try mirrors the QDBI branch: the conversions, the AsString call on sHPInt
                ' and the error handling all sit inside it. A call takes only one branch, so
                ' sQDBIInt is not touched here and keeps whatever an earlier QDBI call left in it.
                Try

                    ' This branch handles every format string other than "QDBI". It assigns the
                    ' same fields in the same order, into sHPInt, using VBDateToCOMP and
                    ' VarToCOMP. The 12-element array rule and the partial-update behaviour on
                    ' failure are the same as in the QDBI branch.
                    With sHPInt
                        ' VBDateToCOMP stands in for VBDateToHPUnsignedNum. The value read from
                        ' TxcastrhEffDate is the same in both branches; only the conversion
                        ' routine and the target structure differ.
                        .TxcastrhEffDate = QSSHPNET.VBDateToCOMP(TxcastrhEffDate)
                        ' AuditDate again follows EffDate, so the order in which a failure leaves
                        ' fields updated matches the QDBI branch.
                        .TxcastrhAuditDate = QSSHPNET.VBDateToCOMP(TxcastrhAuditDate)
                        ' As in the QDBI branch, a Nothing audit id is written as spaces so that
                        ' PadRight is never called on Nothing.
                        If TxcastrhAuditId IsNot Nothing Then
                            ' In this layout the audit id is 4 characters wide, against 8 in the
                            ' QDBI layout. It is the only text field whose width differs between
                            ' the two layouts. A value longer than 4 characters is passed
                            ' unshortened, as above.
                            .TxcastrhAuditId = QSSHPNET.VBStrToHPStr(TxcastrhAuditId.PadRight(4), 4)
                        Else
                            ' Space(4) matches the width 4 used just above, so Nothing and an
                            ' empty id both reach VBStrToHPStr as 4 spaces. An id "AB" becomes
                            ' "AB" plus 2 spaces here, against "AB" plus 6 spaces in the QDBI
                            ' branch.
                            .TxcastrhAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Desc is 30 characters wide here as in the QDBI layout, so a given
                        ' description is padded to the same text in either layout.
                        If TxcastrhDesc IsNot Nothing Then
                            .TxcastrhDesc = QSSHPNET.VBStrToHPStr(TxcastrhDesc.PadRight(30), 30)
                        Else
                            .TxcastrhDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' Rfu keeps its 14-character width and the same Nothing fallback. It is
                        ' again the last text field before the array reads start.
                        If TxcastrhRfu IsNot Nothing Then
                            .TxcastrhRfu = QSSHPNET.VBStrToHPStr(TxcastrhRfu.PadRight(14), 14)
                        Else
                            .TxcastrhRfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        End If
                        ' Service periods use the arguments 8, 0 here as well, matching the QDBI
                        ' branch.
                        .TxcastrhServBeg_1 = QSSHPNET.VarToCOMP(TxcastrhServBeg(0), 8, 0)
                        ' TxcastrhServBeg(1) lands in TxcastrhServBeg_2 of sHPInt, the same
                        ' position as in sQDBIInt. Only the conversion routine differs.
                        .TxcastrhServBeg_2 = QSSHPNET.VarToCOMP(TxcastrhServBeg(1), 8, 0)
                        .TxcastrhServBeg_3 = QSSHPNET.VarToCOMP(TxcastrhServBeg(2), 8, 0)
                        .TxcastrhServBeg_4 = QSSHPNET.VarToCOMP(TxcastrhServBeg(3), 8, 0)
                        .TxcastrhServBeg_5 = QSSHPNET.VarToCOMP(TxcastrhServBeg(4), 8, 0)
                        .TxcastrhServBeg_6 = QSSHPNET.VarToCOMP(TxcastrhServBeg(5), 8, 0)
                        .TxcastrhServBeg_7 = QSSHPNET.VarToCOMP(TxcastrhServBeg(6), 8, 0)
                        ' A ServBeg array of 7 elements fails on this read of index 7, exactly as
                        ' at the matching line of the QDBI branch, but here it leaves sHPInt
                        ' partly updated.
                        .TxcastrhServBeg_8 = QSSHPNET.VarToCOMP(TxcastrhServBeg(7), 8, 0)
                        .TxcastrhServBeg_9 = QSSHPNET.VarToCOMP(TxcastrhServBeg(8), 8, 0)
                        .TxcastrhServBeg_10 = QSSHPNET.VarToCOMP(TxcastrhServBeg(9), 8, 0)
                        .TxcastrhServBeg_11 = QSSHPNET.VarToCOMP(TxcastrhServBeg(10), 8, 0)
                        ' With index 11 read here, a ServBeg array of fewer than 12 elements fails
                        ' at the same field in either branch.
                        .TxcastrhServBeg_12 = QSSHPNET.VarToCOMP(TxcastrhServBeg(11), 8, 0)
                        ' ServEnd again follows the complete ServBeg set, so an error in ServEnd
                        ' leaves all twelve ServBeg values already converted in sHPInt.
                        .TxcastrhServEnd_1 = QSSHPNET.VarToCOMP(TxcastrhServEnd(0), 8, 0)
                        .TxcastrhServEnd_2 = QSSHPNET.VarToCOMP(TxcastrhServEnd(1), 8, 0)
                        .TxcastrhServEnd_3 = QSSHPNET.VarToCOMP(TxcastrhServEnd(2), 8, 0)
                        .TxcastrhServEnd_4 = QSSHPNET.VarToCOMP(TxcastrhServEnd(3), 8, 0)
                        .TxcastrhServEnd_5 = QSSHPNET.VarToCOMP(TxcastrhServEnd(4), 8, 0)
                        .TxcastrhServEnd_6 = QSSHPNET.VarToCOMP(TxcastrhServEnd(5), 8, 0)
                        .TxcastrhServEnd_7 = QSSHPNET.VarToCOMP(TxcastrhServEnd(6), 8, 0)
                        .TxcastrhServEnd_8 = QSSHPNET.VarToCOMP(TxcastrhServEnd(7), 8, 0)
                        .TxcastrhServEnd_9 = QSSHPNET.VarToCOMP(TxcastrhServEnd(8), 8, 0)
                        .TxcastrhServEnd_10 = QSSHPNET.VarToCOMP(TxcastrhServEnd(9), 8, 0)
                        .TxcastrhServEnd_11 = QSSHPNET.VarToCOMP(TxcastrhServEnd(10), 8, 0)
                        .TxcastrhServEnd_12 = QSSHPNET.VarToCOMP(TxcastrhServEnd(11), 8, 0)
                        ' Rates use the arguments 0, 6 here as well, matching the QDBI branch.
                        .TxcastrhEeRate_1 = QSSHPNET.VarToCOMP(TxcastrhEeRate(0), 0, 6)
                        ' EeRate(1) goes to EeRate_2, as in the other branch. Each rate group
                        ' below keeps the index-plus-one placement.
                        .TxcastrhEeRate_2 = QSSHPNET.VarToCOMP(TxcastrhEeRate(1), 0, 6)
                        .TxcastrhEeRate_3 = QSSHPNET.VarToCOMP(TxcastrhEeRate(2), 0, 6)
                        .TxcastrhEeRate_4 = QSSHPNET.VarToCOMP(TxcastrhEeRate(3), 0, 6)
                        .TxcastrhEeRate_5 = QSSHPNET.VarToCOMP(TxcastrhEeRate(4), 0, 6)
                        .TxcastrhEeRate_6 = QSSHPNET.VarToCOMP(TxcastrhEeRate(5), 0, 6)
                        .TxcastrhEeRate_7 = QSSHPNET.VarToCOMP(TxcastrhEeRate(6), 0, 6)
                        .TxcastrhEeRate_8 = QSSHPNET.VarToCOMP(TxcastrhEeRate(7), 0, 6)
                        .TxcastrhEeRate_9 = QSSHPNET.VarToCOMP(TxcastrhEeRate(8), 0, 6)
                        .TxcastrhEeRate_10 = QSSHPNET.VarToCOMP(TxcastrhEeRate(9), 0, 6)
                        .TxcastrhEeRate_11 = QSSHPNET.VarToCOMP(TxcastrhEeRate(10), 0, 6)
                        .TxcastrhEeRate_12 = QSSHPNET.VarToCOMP(TxcastrhEeRate(11), 0, 6)
                        ' ErRate starts after the twelfth EeRate. A 5-element ErRate, for example,
                        ' writes ErRate_1 to ErRate_5 into sHPInt before the read at index 5
                        ' throws.
                        .TxcastrhErRate_1 = QSSHPNET.VarToCOMP(TxcastrhErRate(0), 0, 6)
                        .TxcastrhErRate_2 = QSSHPNET.VarToCOMP(TxcastrhErRate(1), 0, 6)
                        .TxcastrhErRate_3 = QSSHPNET.VarToCOMP(TxcastrhErRate(2), 0, 6)
                        .TxcastrhErRate_4 = QSSHPNET.VarToCOMP(TxcastrhErRate(3), 0, 6)
                        .TxcastrhErRate_5 = QSSHPNET.VarToCOMP(TxcastrhErRate(4), 0, 6)
                        .TxcastrhErRate_6 = QSSHPNET.VarToCOMP(TxcastrhErRate(5), 0, 6)
                        .TxcastrhErRate_7 = QSSHPNET.VarToCOMP(TxcastrhErRate(6), 0, 6)
                        .TxcastrhErRate_8 = QSSHPNET.VarToCOMP(TxcastrhErRate(7), 0, 6)
                        .TxcastrhErRate_9 = QSSHPNET.VarToCOMP(TxcastrhErRate(8), 0, 6)
                        .TxcastrhErRate_10 = QSSHPNET.VarToCOMP(TxcastrhErRate(9), 0, 6)
                        .TxcastrhErRate_11 = QSSHPNET.VarToCOMP(TxcastrhErRate(10), 0, 6)
                        .TxcastrhErRate_12 = QSSHPNET.VarToCOMP(TxcastrhErRate(11), 0, 6)
                        ' RwErRate follows ErRate, matching the group order of the QDBI branch.
                        .TxcastrhRwErRate_1 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(0), 0, 6)
                        .TxcastrhRwErRate_2 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(1), 0, 6)
                        .TxcastrhRwErRate_3 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(2), 0, 6)
                        .TxcastrhRwErRate_4 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(3), 0, 6)
                        .TxcastrhRwErRate_5 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(4), 0, 6)
                        .TxcastrhRwErRate_6 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(5), 0, 6)
                        .TxcastrhRwErRate_7 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(6), 0, 6)
                        .TxcastrhRwErRate_8 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(7), 0, 6)
                        .TxcastrhRwErRate_9 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(8), 0, 6)
                        .TxcastrhRwErRate_10 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(9), 0, 6)
                        .TxcastrhRwErRate_11 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(10), 0, 6)
                        .TxcastrhRwErRate_12 = QSSHPNET.VarToCOMP(TxcastrhRwErRate(11), 0, 6)
                        ' EoErRate follows RwErRate in the same pattern.
                        .TxcastrhEoErRate_1 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(0), 0, 6)
                        .TxcastrhEoErRate_2 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(1), 0, 6)
                        .TxcastrhEoErRate_3 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(2), 0, 6)
                        .TxcastrhEoErRate_4 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(3), 0, 6)
                        .TxcastrhEoErRate_5 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(4), 0, 6)
                        .TxcastrhEoErRate_6 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(5), 0, 6)
                        .TxcastrhEoErRate_7 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(6), 0, 6)
                        .TxcastrhEoErRate_8 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(7), 0, 6)
                        .TxcastrhEoErRate_9 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(8), 0, 6)
                        .TxcastrhEoErRate_10 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(9), 0, 6)
                        .TxcastrhEoErRate_11 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(10), 0, 6)
                        .TxcastrhEoErRate_12 = QSSHPNET.VarToCOMP(TxcastrhEoErRate(11), 0, 6)
                        ' DbsEeRate and then DbsErRate close the first run of rate groups in this
                        ' branch.
                        .TxcastrhDbsEeRate_1 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(0), 0, 6)
                        .TxcastrhDbsEeRate_2 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(1), 0, 6)
                        .TxcastrhDbsEeRate_3 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(2), 0, 6)
                        .TxcastrhDbsEeRate_4 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(3), 0, 6)
                        .TxcastrhDbsEeRate_5 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(4), 0, 6)
                        .TxcastrhDbsEeRate_6 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(5), 0, 6)
                        .TxcastrhDbsEeRate_7 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(6), 0, 6)
                        ' A DbsEeRate array of 7 elements fails here on index 7, leaving
                        ' DbsEeRate_8 to _12 and every later field in sHPInt unchanged.
                        .TxcastrhDbsEeRate_8 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(7), 0, 6)
                        .TxcastrhDbsEeRate_9 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(8), 0, 6)
                        .TxcastrhDbsEeRate_10 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(9), 0, 6)
                        .TxcastrhDbsEeRate_11 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(10), 0, 6)
                        .TxcastrhDbsEeRate_12 = QSSHPNET.VarToCOMP(TxcastrhDbsEeRate(11), 0, 6)
                        .TxcastrhDbsErRate_1 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(0), 0, 6)
                        .TxcastrhDbsErRate_2 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(1), 0, 6)
                        .TxcastrhDbsErRate_3 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(2), 0, 6)
                        .TxcastrhDbsErRate_4 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(3), 0, 6)
                        .TxcastrhDbsErRate_5 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(4), 0, 6)
                        .TxcastrhDbsErRate_6 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(5), 0, 6)
                        .TxcastrhDbsErRate_7 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(6), 0, 6)
                        .TxcastrhDbsErRate_8 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(7), 0, 6)
                        .TxcastrhDbsErRate_9 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(8), 0, 6)
                        .TxcastrhDbsErRate_10 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(9), 0, 6)
                        .TxcastrhDbsErRate_11 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(10), 0, 6)
                        .TxcastrhDbsErRate_12 = QSSHPNET.VarToCOMP(TxcastrhDbsErRate(11), 0, 6)
                        ' The New groups follow in the same order as in the QDBI branch, Ee, Er,
                        ' RwEr, EoEr, DbsEe, DbsEr, each with twelve positions.
                        .TxcastrhNewEeRate_1 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(0), 0, 6)
                        .TxcastrhNewEeRate_2 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(1), 0, 6)
                        .TxcastrhNewEeRate_3 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(2), 0, 6)
                        .TxcastrhNewEeRate_4 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(3), 0, 6)
                        .TxcastrhNewEeRate_5 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(4), 0, 6)
                        .TxcastrhNewEeRate_6 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(5), 0, 6)
                        .TxcastrhNewEeRate_7 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(6), 0, 6)
                        .TxcastrhNewEeRate_8 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(7), 0, 6)
                        .TxcastrhNewEeRate_9 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(8), 0, 6)
                        .TxcastrhNewEeRate_10 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(9), 0, 6)
                        .TxcastrhNewEeRate_11 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(10), 0, 6)
                        .TxcastrhNewEeRate_12 = QSSHPNET.VarToCOMP(TxcastrhNewEeRate(11), 0, 6)
                        ' NewErRate mirrors ErRate, reached only after all twelve NewEeRate values
                        ' are stored.
                        .TxcastrhNewErRate_1 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(0), 0, 6)
                        .TxcastrhNewErRate_2 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(1), 0, 6)
                        .TxcastrhNewErRate_3 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(2), 0, 6)
                        .TxcastrhNewErRate_4 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(3), 0, 6)
                        .TxcastrhNewErRate_5 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(4), 0, 6)
                        .TxcastrhNewErRate_6 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(5), 0, 6)
                        .TxcastrhNewErRate_7 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(6), 0, 6)
                        .TxcastrhNewErRate_8 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(7), 0, 6)
                        .TxcastrhNewErRate_9 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(8), 0, 6)
                        .TxcastrhNewErRate_10 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(9), 0, 6)
                        .TxcastrhNewErRate_11 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(10), 0, 6)
                        .TxcastrhNewErRate_12 = QSSHPNET.VarToCOMP(TxcastrhNewErRate(11), 0, 6)
                        ' NewRwErRate mirrors RwErRate.
                        .TxcastrhNewRwErRate_1 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(0), 0, 6)
                        .TxcastrhNewRwErRate_2 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(1), 0, 6)
                        .TxcastrhNewRwErRate_3 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(2), 0, 6)
                        .TxcastrhNewRwErRate_4 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(3), 0, 6)
                        .TxcastrhNewRwErRate_5 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(4), 0, 6)
                        .TxcastrhNewRwErRate_6 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(5), 0, 6)
                        .TxcastrhNewRwErRate_7 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(6), 0, 6)
                        .TxcastrhNewRwErRate_8 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(7), 0, 6)
                        .TxcastrhNewRwErRate_9 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(8), 0, 6)
                        .TxcastrhNewRwErRate_10 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(9), 0, 6)
                        .TxcastrhNewRwErRate_11 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(10), 0, 6)
                        .TxcastrhNewRwErRate_12 = QSSHPNET.VarToCOMP(TxcastrhNewRwErRate(11), 0, 6)
                        ' NewEoErRate mirrors EoErRate.
                        .TxcastrhNewEoErRate_1 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(0), 0, 6)
                        .TxcastrhNewEoErRate_2 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(1), 0, 6)
                        .TxcastrhNewEoErRate_3 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(2), 0, 6)
                        .TxcastrhNewEoErRate_4 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(3), 0, 6)
                        .TxcastrhNewEoErRate_5 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(4), 0, 6)
                        .TxcastrhNewEoErRate_6 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(5), 0, 6)
                        .TxcastrhNewEoErRate_7 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(6), 0, 6)
                        .TxcastrhNewEoErRate_8 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(7), 0, 6)
                        .TxcastrhNewEoErRate_9 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(8), 0, 6)
                        .TxcastrhNewEoErRate_10 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(9), 0, 6)
                        .TxcastrhNewEoErRate_11 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(10), 0, 6)
                        .TxcastrhNewEoErRate_12 = QSSHPNET.VarToCOMP(TxcastrhNewEoErRate(11), 0, 6)
                        ' NewDbsEeRate mirrors DbsEeRate.
                        .TxcastrhNewDbsEeRate_1 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(0), 0, 6)
                        .TxcastrhNewDbsEeRate_2 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(1), 0, 6)
                        .TxcastrhNewDbsEeRate_3 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(2), 0, 6)
                        .TxcastrhNewDbsEeRate_4 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(3), 0, 6)
                        .TxcastrhNewDbsEeRate_5 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(4), 0, 6)
                        .TxcastrhNewDbsEeRate_6 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(5), 0, 6)
                        .TxcastrhNewDbsEeRate_7 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(6), 0, 6)
                        .TxcastrhNewDbsEeRate_8 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(7), 0, 6)
                        .TxcastrhNewDbsEeRate_9 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(8), 0, 6)
                        .TxcastrhNewDbsEeRate_10 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(9), 0, 6)
                        .TxcastrhNewDbsEeRate_11 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(10), 0, 6)
                        .TxcastrhNewDbsEeRate_12 = QSSHPNET.VarToCOMP(TxcastrhNewDbsEeRate(11), 0, 6)
                        ' NewDbsErRate is the last New group here too. After it only the RfuRate
                        ' arrays remain.
                        .TxcastrhNewDbsErRate_1 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(0), 0, 6)
                        .TxcastrhNewDbsErRate_2 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(1), 0, 6)
                        .TxcastrhNewDbsErRate_3 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(2), 0, 6)
                        .TxcastrhNewDbsErRate_4 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(3), 0, 6)
                        .TxcastrhNewDbsErRate_5 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(4), 0, 6)
                        .TxcastrhNewDbsErRate_6 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(5), 0, 6)
                        .TxcastrhNewDbsErRate_7 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(6), 0, 6)
                        .TxcastrhNewDbsErRate_8 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(7), 0, 6)
                        .TxcastrhNewDbsErRate_9 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(8), 0, 6)
                        .TxcastrhNewDbsErRate_10 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(9), 0, 6)
                        .TxcastrhNewDbsErRate_11 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(10), 0, 6)
                        .TxcastrhNewDbsErRate_12 = QSSHPNET.VarToCOMP(TxcastrhNewDbsErRate(11), 0, 6)
                        ' The four RfuRate arrays are read last, RfuRate1 first. Each needs 12
                        ' elements in this branch as well.
                        .TxcastrhRfuRate1_1 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(0), 0, 6)
                        .TxcastrhRfuRate1_2 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(1), 0, 6)
                        .TxcastrhRfuRate1_3 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(2), 0, 6)
                        .TxcastrhRfuRate1_4 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(3), 0, 6)
                        .TxcastrhRfuRate1_5 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(4), 0, 6)
                        .TxcastrhRfuRate1_6 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(5), 0, 6)
                        .TxcastrhRfuRate1_7 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(6), 0, 6)
                        .TxcastrhRfuRate1_8 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(7), 0, 6)
                        .TxcastrhRfuRate1_9 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(8), 0, 6)
                        .TxcastrhRfuRate1_10 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(9), 0, 6)
                        .TxcastrhRfuRate1_11 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(10), 0, 6)
                        .TxcastrhRfuRate1_12 = QSSHPNET.VarToCOMP(TxcastrhRfuRate1(11), 0, 6)
                        .TxcastrhRfuRate2_1 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(0), 0, 6)
                        .TxcastrhRfuRate2_2 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(1), 0, 6)
                        .TxcastrhRfuRate2_3 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(2), 0, 6)
                        .TxcastrhRfuRate2_4 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(3), 0, 6)
                        .TxcastrhRfuRate2_5 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(4), 0, 6)
                        .TxcastrhRfuRate2_6 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(5), 0, 6)
                        .TxcastrhRfuRate2_7 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(6), 0, 6)
                        .TxcastrhRfuRate2_8 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(7), 0, 6)
                        .TxcastrhRfuRate2_9 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(8), 0, 6)
                        .TxcastrhRfuRate2_10 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(9), 0, 6)
                        ' Index 10 is read here, so an RfuRate2 array of 10 elements stops at
                        ' RfuRate2_11, with RfuRate3 and RfuRate4 left as they were in sHPInt.
                        .TxcastrhRfuRate2_11 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(10), 0, 6)
                        .TxcastrhRfuRate2_12 = QSSHPNET.VarToCOMP(TxcastrhRfuRate2(11), 0, 6)
                        .TxcastrhRfuRate3_1 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(0), 0, 6)
                        .TxcastrhRfuRate3_2 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(1), 0, 6)
                        .TxcastrhRfuRate3_3 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(2), 0, 6)
                        .TxcastrhRfuRate3_4 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(3), 0, 6)
                        .TxcastrhRfuRate3_5 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(4), 0, 6)
                        .TxcastrhRfuRate3_6 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(5), 0, 6)
                        .TxcastrhRfuRate3_7 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(6), 0, 6)
                        .TxcastrhRfuRate3_8 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(7), 0, 6)
                        .TxcastrhRfuRate3_9 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(8), 0, 6)
                        .TxcastrhRfuRate3_10 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(9), 0, 6)
                        .TxcastrhRfuRate3_11 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(10), 0, 6)
                        .TxcastrhRfuRate3_12 = QSSHPNET.VarToCOMP(TxcastrhRfuRate3(11), 0, 6)
                        .TxcastrhRfuRate4_1 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(0), 0, 6)
                        .TxcastrhRfuRate4_2 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(1), 0, 6)
                        .TxcastrhRfuRate4_3 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(2), 0, 6)
                        .TxcastrhRfuRate4_4 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(3), 0, 6)
                        .TxcastrhRfuRate4_5 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(4), 0, 6)
                        .TxcastrhRfuRate4_6 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(5), 0, 6)
                        .TxcastrhRfuRate4_7 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(6), 0, 6)
                        .TxcastrhRfuRate4_8 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(7), 0, 6)
                        .TxcastrhRfuRate4_9 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(8), 0, 6)
                        .TxcastrhRfuRate4_10 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(9), 0, 6)
                        .TxcastrhRfuRate4_11 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(10), 0, 6)
                        ' This final assignment mirrors RfuRate4_12 in the QDBI branch. After it
                        ' the text is taken from sHPInt inside the Try, so a failure while
                        ' building that text also reaches the message box and the rethrow.
                        .TxcastrhRfuRate4_12 = QSSHPNET.VarToCOMP(TxcastrhRfuRate4(11), 0, 6)

                        ' sHPInt keeps the converted values after the call returns, just as
                        ' sQDBIInt does in the other branch.
                        Return sHPInt.AsString
                    End With
                Catch ex As System.Exception
                    ' The error handling is identical to the QDBI branch: a modal message box
                    ' first, then an ApplicationException carrying the original message and stack
                    ' trace as text only.
                    Dim clause As String = "Error in public AsString.  Class>PERPAY and structure>TXCASTRH."
                    ' ex.Message comes first and ex.StackTrace second, joined by the literal
                    ' markers message> and <stacktrace>. Text read from the box or from the
                    ' exception can be split on those markers.
                    MsgBox(clause & "  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    ' The text is built a second time rather than reused, but from identical
                    ' pieces, so the exception's Message equals what the message box showed. The
                    ' new exception's own stack trace starts at this Throw.
                    Throw New System.ApplicationException(clause & "  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

End Class
