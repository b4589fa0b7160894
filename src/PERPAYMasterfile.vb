Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports Microsoft.VisualBasic
Imports System

Partial Public Class PERPAY
    Partial Public Structure TXSIT05
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-width record text for this tax table entry in one of two layouts. Both
        ''' branches read the same members but differ in the audit Id width (8 here, 4 in the HP
        ''' layout) and in the converter used for dates, rates and amounts. The arrays Txsit05MStat,
        ''' Txsit05Over, Txsit05NotOver, Txsit05TaxBase and Txsit05TaxPct must each exist and hold
        ''' at least 30 elements, because indexes 0 through 29 are read with no length check.
        ''' Elements after index 29 are never written out. Any exception raised while filling or
        ''' serialising a layout is shown in a message box and then rethrown as an
        ''' ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trim and UCase make the selector ignore case and surrounding spaces, so " qdbi "
            ' picks the QDBI layout just as "QDBI" does. A Nothing selector compares as an empty
            ' string, which never equals "QDBI".
            Dim sTxt As String = Trim(UCase(DataFormatString))
            ' Only the word QDBI, after trimming and upper-casing, selects the QDBI layout. Every
            ' other value, including "", "HP", Nothing or a misspelling such as "QDB1", falls
            ' through to the HP layout without any error. A wrong selector therefore yields a
            ' record in the other layout rather than a failure.
            If sTxt = "QDBI" Then
                ' The selector is worked out before this Try, so only errors raised while filling
                ' sQDBIInt or while calling its AsString reach the handler below. If a failure
                ' happens partway through, every field assigned before it already holds its new
                ' value in sQDBIInt, while the fields after it keep whatever an earlier call
                ' stored there, and no record text is returned.
                Try
                    ' Every field assigned below is written into sQDBIInt, and a call overwrites
                    ' each of them. The layout then serialises itself at the end of the block.
                    With sQDBIInt
                        ' In this layout both dates go through VBDateToHPUnsignedNum. The HP
                        ' branch uses VBDateToCOMP instead, so the two date lines are specific to
                        ' their layouts.
                        .Txsit05EffDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Txsit05EffDate)
                        ' Both dates use the same converter, and each line writes only its own
                        ' field, so swapping the two lines leaves the output unchanged. If the
                        ' effective date conversion throws, however, the audit date is not
                        ' converted on this call and keeps its earlier value in sQDBIInt.
                        .Txsit05AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Txsit05AuditDate)
                        ' String members are null-checked because PadRight on Nothing would throw
                        ' NullReferenceException. A missing Id is written as 8 spaces instead, so
                        ' the field keeps its width.
                        If Not Txsit05AuditId Is Nothing Then
                            ' PadRight only lengthens. "AB" becomes "AB" followed by six spaces,
                            ' but an Id longer than 8 characters is passed on at full length. What
                            ' is kept of a longer Id depends on VBStrToHPStr and its width
                            ' argument.
                            .Txsit05AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05AuditId.PadRight(8), 8)
                        Else
                            ' Space(8) gives exactly eight spaces, the same count as the width
                            ' argument. Whenever the Id is missing or has eight characters or
                            ' fewer, the converter receives eight characters. Changing this width
                            ' means editing all four eights in this If, and the HP branch keeps
                            ' its own width of 4.
                            .Txsit05AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The comment field is 30 characters wide in both layouts. A value such as
                        ' "Rev" is padded with 27 spaces, and a null comment becomes 30 spaces.
                        If Not Txsit05Comment Is Nothing Then
                            ' An empty comment is not Nothing, so it takes this path, and
                            ' PadRight(30) turns it into 30 spaces, the same text the Else branch
                            ' builds. A comment of 31 or more characters is passed on uncut, as
                            ' the audit Id is, and the width argument of 30 decides what happens
                            ' to the extra characters.
                            .Txsit05Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05Comment.PadRight(30), 30)
                        Else
                            ' This line runs only when Txsit05Comment is Nothing. The HP branch
                            ' builds its comment with the same Space(30) and width 30, so a change
                            ' to the comment width belongs in both layouts at once.
                            .Txsit05Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The supplementary rate and the bracket percentages go through the
                        ' unsigned converter with the arguments 0, 4. The money amounts use the
                        ' signed converter instead. Each argument pair is repeated in the HP
                        ' branch for the same field, so change both places together.
                        .Txsit05SupRate = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05SupRate, 0, 4)
                        ' The low-income thresholds, estimated deduction, standard deductions and
                        ' tax credit all use the argument pair 5, 2. The S, M1, M2 and H members
                        ' are converted independently, and each one needs its own line.
                        .Txsit05LowIncS = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05LowIncS, 5, 2)
                        ' M1 uses the same VarToQDBISignedNum call with 5, 2 as S. Each line reads
                        ' its own source member, so an unset value in one member does not affect
                        ' any other field. The HP branch converts this member with VarToCOMP3 and
                        ' the same pair.
                        .Txsit05LowIncM1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05LowIncM1, 5, 2)
                        ' M2 is converted on its own line, separately from M1. If a line is copied
                        ' and only the target or only the source member is renamed, one member's
                        ' amount is written into another field without any error.
                        .Txsit05LowIncM2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05LowIncM2, 5, 2)
                        ' H closes the low-income group. Option Strict Off lets implicit narrowing
                        ' conversions compile, so a member whose value cannot be converted to the
                        ' converter's parameter type fails only at run time. That failure happens
                        ' inside this Try and is reported by its handler.
                        .Txsit05LowIncH = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05LowIncH, 5, 2)
                        ' The estimated deduction uses the same signed converter and pair as the
                        ' amounts around it. Like every numeric member in this block, it is passed
                        ' on as it stands, with no Nothing check.
                        .Txsit05EstDed = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05EstDed, 5, 2)
                        ' The standard deduction group mirrors the low-income group. It has the
                        ' same four suffixes, S, M1, M2 and H, each converted on its own line with
                        ' the pair 5, 2.
                        .Txsit05StdDedS = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05StdDedS, 5, 2)
                        ' The HP twin of this line uses VarToCOMP3 with 5, 2. If the pair is
                        ' changed on one side only, the two layouts encode the M1 standard
                        ' deduction with different arguments.
                        .Txsit05StdDedM1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05StdDedM1, 5, 2)
                        ' Each assignment overwrites its target field with no condition. Once the
                        ' call completes, no value from a previous call survives in this field.
                        .Txsit05StdDedM2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05StdDedM2, 5, 2)
                        ' This is the last standard deduction. An exception here leaves the tax
                        ' credit and every array-fed field still holding the values from an
                        ' earlier call.
                        .Txsit05StdDedH = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05StdDedH, 5, 2)
                        ' The tax credit is the last scalar amount. Every field after it comes
                        ' from one of the five arrays, so each source from here on must have
                        ' indexes 0 through 29 available.
                        .Txsit05TaxCredit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxCredit, 5, 2)
                        ' Txsit05MStat is read from index 0 to 29, and each value goes to the
                        ' one-based field of the next number. Txsit05MStat(0) fills Txsit05MStat_1
                        ' and Txsit05MStat(29) fills Txsit05MStat_30. If the array itself is
                        ' Nothing, this first access throws NullReferenceException, which the
                        ' Catch below reports.
                        If Not Txsit05MStat(0) Is Nothing Then
                            ' PadRight(1) turns an empty string into a single space and leaves "S"
                            ' as "S". A longer value such as "MJ" is passed on unchanged, and the
                            ' width argument of 1 decides the rest.
                            .Txsit05MStat_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(0).PadRight(1), 1)
                        Else
                            ' A Nothing element becomes one space, so an array with gaps still
                            ' fills all 30 status positions.
                            .Txsit05MStat_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 1 fills field 2. A value of "S" passes through PadRight(1)
                        ' unchanged, while an empty string becomes a single space.
                        If Not Txsit05MStat(1) Is Nothing Then
                            .Txsit05MStat_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(1).PadRight(1), 1)
                        Else
                            ' This line runs only when element 1 is Nothing. An empty element
                            ' takes the Then path instead but ends as the same single space, so
                            ' the output cannot tell the two cases apart.
                            .Txsit05MStat_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Each element is read twice, once by the Nothing test and once for
                        ' PadRight. Element 2 goes to field 3, so a value of "M" is written as "M"
                        ' into Txsit05MStat_3.
                        If Not Txsit05MStat(2) Is Nothing Then
                            .Txsit05MStat_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(2).PadRight(1), 1)
                        Else
                            .Txsit05MStat_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 3 fills field 4. An element that already holds a single space is
                        ' not Nothing, so it goes through PadRight(1) unchanged and gives the same
                        ' text as a missing element.
                        If Not Txsit05MStat(3) Is Nothing Then
                            .Txsit05MStat_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(3).PadRight(1), 1)
                        Else
                            .Txsit05MStat_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 4 fills field 5. The field number is always the source index
                        ' plus one. When editing a block, check both numbers, because a mismatch
                        ' still compiles and writes a status into the wrong position without any
                        ' error.
                        If Not Txsit05MStat(4) Is Nothing Then
                            .Txsit05MStat_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(4).PadRight(1), 1)
                        Else
                            .Txsit05MStat_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 5 fills field 6. Every status position is written on each call,
                        ' so setting an element to Nothing writes a space rather than leaving the
                        ' previous letter in the layout.
                        If Not Txsit05MStat(5) Is Nothing Then
                            .Txsit05MStat_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(5).PadRight(1), 1)
                        Else
                            .Txsit05MStat_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(6) Is Nothing Then
                            .Txsit05MStat_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(6).PadRight(1), 1)
                        Else
                            .Txsit05MStat_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 7 fills field 8. A two-character value such as "MJ" reaches the
                        ' converter unchanged because PadRight(1) never shortens, so only the
                        ' width argument of 1 can limit it.
                        If Not Txsit05MStat(7) Is Nothing Then
                            .Txsit05MStat_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(7).PadRight(1), 1)
                        Else
                            .Txsit05MStat_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(8) Is Nothing Then
                            .Txsit05MStat_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(8).PadRight(1), 1)
                        Else
                            .Txsit05MStat_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(9) Is Nothing Then
                            .Txsit05MStat_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(9).PadRight(1), 1)
                        Else
                            .Txsit05MStat_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 10 fills field 11, the first of the second ten positions. The
                        ' pattern of index plus one does not change at the tens boundary.
                        If Not Txsit05MStat(10) Is Nothing Then
                            .Txsit05MStat_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(10).PadRight(1), 1)
                        Else
                            .Txsit05MStat_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(11) Is Nothing Then
                            .Txsit05MStat_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(11).PadRight(1), 1)
                        Else
                            .Txsit05MStat_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 12 fills field 13. Is Nothing is a reference test, not a string
                        ' comparison, so an element that holds only spaces counts as present and
                        ' takes the Then path.
                        If Not Txsit05MStat(12) Is Nothing Then
                            .Txsit05MStat_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(12).PadRight(1), 1)
                        Else
                            .Txsit05MStat_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(13) Is Nothing Then
                            .Txsit05MStat_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(13).PadRight(1), 1)
                        Else
                            .Txsit05MStat_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 14 fills field 15, halfway through the 30 positions. All blocks
                        ' before this one have already written their fields by the time it runs.
                        If Not Txsit05MStat(14) Is Nothing Then
                            .Txsit05MStat_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(14).PadRight(1), 1)
                        Else
                            .Txsit05MStat_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(15) Is Nothing Then
                            .Txsit05MStat_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(15).PadRight(1), 1)
                        Else
                            .Txsit05MStat_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 16 fills field 17. For an array of exactly 16 elements (indexes
                        ' 0 to 15), this is the first read that throws IndexOutOfRangeException,
                        ' and fields 1 to 16 have already been set by then.
                        If Not Txsit05MStat(16) Is Nothing Then
                            .Txsit05MStat_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(16).PadRight(1), 1)
                        Else
                            .Txsit05MStat_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(17) Is Nothing Then
                            .Txsit05MStat_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(17).PadRight(1), 1)
                        Else
                            .Txsit05MStat_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 18 fills field 19. The blocks run in index order, so the index
                        ' of the first failing element decides how many status fields were
                        ' overwritten before the handler runs.
                        If Not Txsit05MStat(18) Is Nothing Then
                            .Txsit05MStat_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(18).PadRight(1), 1)
                        Else
                            .Txsit05MStat_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(19) Is Nothing Then
                            .Txsit05MStat_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(19).PadRight(1), 1)
                        Else
                            .Txsit05MStat_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 20 fills field 21, the first of the last ten positions. The
                        ' Nothing test and the padding width stay the same as in every earlier
                        ' block.
                        If Not Txsit05MStat(20) Is Nothing Then
                            .Txsit05MStat_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(20).PadRight(1), 1)
                        Else
                            .Txsit05MStat_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(21) Is Nothing Then
                            .Txsit05MStat_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(21).PadRight(1), 1)
                        Else
                            .Txsit05MStat_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 22 fills field 23. As in every block, the Then and Else paths
                        ' both pass a width of 1, so the status field receives the same width
                        ' argument whichever path is taken.
                        If Not Txsit05MStat(22) Is Nothing Then
                            .Txsit05MStat_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(22).PadRight(1), 1)
                        Else
                            .Txsit05MStat_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(23) Is Nothing Then
                            .Txsit05MStat_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(23).PadRight(1), 1)
                        Else
                            .Txsit05MStat_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 24 fills field 25. An array of 24 or 25 elements fails at the
                        ' first missing index, after the scalars and all earlier statuses have
                        ' been written into sQDBIInt.
                        If Not Txsit05MStat(24) Is Nothing Then
                            .Txsit05MStat_25 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(24).PadRight(1), 1)
                        Else
                            .Txsit05MStat_25 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(25) Is Nothing Then
                            .Txsit05MStat_26 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(25).PadRight(1), 1)
                        Else
                            .Txsit05MStat_26 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 26 fills field 27. Only four status blocks remain before the
                        ' bracket bounds are converted.
                        If Not Txsit05MStat(26) Is Nothing Then
                            .Txsit05MStat_27 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(26).PadRight(1), 1)
                        Else
                            .Txsit05MStat_27 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(27) Is Nothing Then
                            .Txsit05MStat_28 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(27).PadRight(1), 1)
                        Else
                            .Txsit05MStat_28 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 28 fills field 29, the second to last status position.
                        If Not Txsit05MStat(28) Is Nothing Then
                            .Txsit05MStat_29 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(28).PadRight(1), 1)
                        Else
                            .Txsit05MStat_29 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 29 is the last status element read. An array with fewer than 30
                        ' elements throws IndexOutOfRangeException at its first missing index, so
                        ' no record text is returned for it.
                        If Not Txsit05MStat(29) Is Nothing Then
                            ' Element 29 writes the final status field, Txsit05MStat_30. Once this
                            ' block finishes, all 30 positions are filled, each from a value or
                            ' from a space.
                            .Txsit05MStat_30 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(29).PadRight(1), 1)
                        Else
                            ' Field 30 is the last one that gets a space for Nothing. Elements at
                            ' index 30 and above are never read, so extra entries in the array
                            ' have no effect on the record.
                            .Txsit05MStat_30 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The bracket bounds use the argument pair 6, 2, where the tax bases use
                        ' 5, 2. Unlike the string fields, these elements reach the converter
                        ' without a null check. Txsit05Over(0) fills Txsit05Over_1, and so on
                        ' through Txsit05Over(29) into Txsit05Over_30.
                        .Txsit05Over_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(0), 6, 2)
                        ' Element 1 fills Over_2. Every Over line uses the same converter and the
                        ' pair 6, 2, and only the index and the field number change from one line
                        ' to the next.
                        .Txsit05Over_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(1), 6, 2)
                        .Txsit05Over_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(2), 6, 2)
                        .Txsit05Over_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(3), 6, 2)
                        .Txsit05Over_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(4), 6, 2)
                        .Txsit05Over_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(5), 6, 2)
                        .Txsit05Over_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(6), 6, 2)
                        .Txsit05Over_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(7), 6, 2)
                        .Txsit05Over_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(8), 6, 2)
                        ' Element 9 fills Over_10. Because these lines have no Nothing check,
                        ' whatever the converter does with a Nothing element decides this field.
                        .Txsit05Over_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(9), 6, 2)
                        .Txsit05Over_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(10), 6, 2)
                        .Txsit05Over_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(11), 6, 2)
                        .Txsit05Over_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(12), 6, 2)
                        .Txsit05Over_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(13), 6, 2)
                        .Txsit05Over_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(14), 6, 2)
                        .Txsit05Over_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(15), 6, 2)
                        .Txsit05Over_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(16), 6, 2)
                        .Txsit05Over_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(17), 6, 2)
                        .Txsit05Over_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(18), 6, 2)
                        ' Element 19 fills Over_20. An Over array of 20 elements throws at the
                        ' next line, after Over_1 through Over_20 and all 30 status fields have
                        ' been written.
                        .Txsit05Over_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(19), 6, 2)
                        .Txsit05Over_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(20), 6, 2)
                        .Txsit05Over_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(21), 6, 2)
                        .Txsit05Over_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(22), 6, 2)
                        .Txsit05Over_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(23), 6, 2)
                        .Txsit05Over_25 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(24), 6, 2)
                        .Txsit05Over_26 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(25), 6, 2)
                        .Txsit05Over_27 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(26), 6, 2)
                        .Txsit05Over_28 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(27), 6, 2)
                        .Txsit05Over_29 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(28), 6, 2)
                        ' This is the last Over element. NotOver is read only after this line, so
                        ' a short Over array stops the call before NotOver, TaxBase or TaxPct is
                        ' touched.
                        .Txsit05Over_30 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05Over(29), 6, 2)
                        ' NotOver uses the same 6, 2 pair as Over, with the same index shift.
                        ' Txsit05NotOver(4) fills Txsit05NotOver_5.
                        .Txsit05NotOver_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(0), 6, 2)
                        ' Element 1 fills NotOver_2. Over and NotOver are separate arrays read at
                        ' the same indexes, and neither is checked against the other. Each only
                        ' has to provide indexes 0 through 29.
                        .Txsit05NotOver_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(1), 6, 2)
                        .Txsit05NotOver_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(2), 6, 2)
                        .Txsit05NotOver_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(3), 6, 2)
                        .Txsit05NotOver_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(4), 6, 2)
                        .Txsit05NotOver_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(5), 6, 2)
                        .Txsit05NotOver_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(6), 6, 2)
                        .Txsit05NotOver_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(7), 6, 2)
                        .Txsit05NotOver_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(8), 6, 2)
                        .Txsit05NotOver_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(9), 6, 2)
                        .Txsit05NotOver_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(10), 6, 2)
                        ' Element 11 fills NotOver_12. If the 5, 2 pair of the tax bases is copied
                        ' onto a line in this group by mistake, it still compiles, so keep the 6,
                        ' 2 pair when editing.
                        .Txsit05NotOver_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(11), 6, 2)
                        .Txsit05NotOver_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(12), 6, 2)
                        .Txsit05NotOver_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(13), 6, 2)
                        .Txsit05NotOver_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(14), 6, 2)
                        .Txsit05NotOver_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(15), 6, 2)
                        .Txsit05NotOver_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(16), 6, 2)
                        .Txsit05NotOver_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(17), 6, 2)
                        .Txsit05NotOver_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(18), 6, 2)
                        .Txsit05NotOver_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(19), 6, 2)
                        .Txsit05NotOver_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(20), 6, 2)
                        .Txsit05NotOver_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(21), 6, 2)
                        .Txsit05NotOver_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(22), 6, 2)
                        .Txsit05NotOver_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(23), 6, 2)
                        .Txsit05NotOver_25 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(24), 6, 2)
                        .Txsit05NotOver_26 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(25), 6, 2)
                        .Txsit05NotOver_27 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(26), 6, 2)
                        .Txsit05NotOver_28 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(27), 6, 2)
                        .Txsit05NotOver_29 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(28), 6, 2)
                        ' This is the final NotOver element. The tax bases that follow switch to
                        ' 5, 2, so a line copied from this group needs its pair changed.
                        .Txsit05NotOver_30 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05NotOver(29), 6, 2)
                        ' Tax bases use 5, 2, not the 6, 2 of the bracket bounds above. A line
                        ' copied between the two groups must keep its own pair.
                        .Txsit05TaxBase_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(0), 5, 2)
                        ' Element 1 fills TaxBase_2. The tax bases use the same signed converter
                        ' as the bounds but a different first argument.
                        .Txsit05TaxBase_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(1), 5, 2)
                        .Txsit05TaxBase_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(2), 5, 2)
                        .Txsit05TaxBase_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(3), 5, 2)
                        .Txsit05TaxBase_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(4), 5, 2)
                        .Txsit05TaxBase_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(5), 5, 2)
                        .Txsit05TaxBase_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(6), 5, 2)
                        .Txsit05TaxBase_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(7), 5, 2)
                        .Txsit05TaxBase_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(8), 5, 2)
                        .Txsit05TaxBase_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(9), 5, 2)
                        .Txsit05TaxBase_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(10), 5, 2)
                        .Txsit05TaxBase_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(11), 5, 2)
                        .Txsit05TaxBase_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(12), 5, 2)
                        .Txsit05TaxBase_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(13), 5, 2)
                        ' Element 14 fills TaxBase_15. A TaxBase array shorter than 30 fails only
                        ' after every Over and NotOver field has been set.
                        .Txsit05TaxBase_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(14), 5, 2)
                        .Txsit05TaxBase_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(15), 5, 2)
                        .Txsit05TaxBase_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(16), 5, 2)
                        .Txsit05TaxBase_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(17), 5, 2)
                        .Txsit05TaxBase_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(18), 5, 2)
                        .Txsit05TaxBase_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(19), 5, 2)
                        .Txsit05TaxBase_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(20), 5, 2)
                        .Txsit05TaxBase_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(21), 5, 2)
                        .Txsit05TaxBase_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(22), 5, 2)
                        .Txsit05TaxBase_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(23), 5, 2)
                        .Txsit05TaxBase_25 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(24), 5, 2)
                        .Txsit05TaxBase_26 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(25), 5, 2)
                        .Txsit05TaxBase_27 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(26), 5, 2)
                        .Txsit05TaxBase_28 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(27), 5, 2)
                        .Txsit05TaxBase_29 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(28), 5, 2)
                        ' This is the last tax base. After this line only the percentages remain,
                        ' and they switch to the unsigned converter.
                        .Txsit05TaxBase_30 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit05TaxBase(29), 5, 2)
                        ' TaxPct is the last array read. A TaxPct array shorter than 30 therefore
                        ' fails only after every other field of sQDBIInt has been written, leaving
                        ' the percentages from that index on unchanged.
                        .Txsit05TaxPct_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(0), 0, 4)
                        .Txsit05TaxPct_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(1), 0, 4)
                        .Txsit05TaxPct_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(2), 0, 4)
                        .Txsit05TaxPct_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(3), 0, 4)
                        .Txsit05TaxPct_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(4), 0, 4)
                        .Txsit05TaxPct_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(5), 0, 4)
                        .Txsit05TaxPct_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(6), 0, 4)
                        .Txsit05TaxPct_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(7), 0, 4)
                        .Txsit05TaxPct_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(8), 0, 4)
                        .Txsit05TaxPct_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(9), 0, 4)
                        .Txsit05TaxPct_11 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(10), 0, 4)
                        .Txsit05TaxPct_12 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(11), 0, 4)
                        .Txsit05TaxPct_13 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(12), 0, 4)
                        .Txsit05TaxPct_14 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(13), 0, 4)
                        ' Element 14 fills TaxPct_15. Like the bracket lines, the percentages
                        ' reach the converter without a Nothing check.
                        .Txsit05TaxPct_15 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(14), 0, 4)
                        .Txsit05TaxPct_16 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(15), 0, 4)
                        .Txsit05TaxPct_17 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(16), 0, 4)
                        .Txsit05TaxPct_18 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(17), 0, 4)
                        .Txsit05TaxPct_19 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(18), 0, 4)
                        .Txsit05TaxPct_20 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(19), 0, 4)
                        .Txsit05TaxPct_21 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(20), 0, 4)
                        .Txsit05TaxPct_22 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(21), 0, 4)
                        .Txsit05TaxPct_23 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(22), 0, 4)
                        .Txsit05TaxPct_24 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(23), 0, 4)
                        .Txsit05TaxPct_25 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(24), 0, 4)
                        .Txsit05TaxPct_26 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(25), 0, 4)
                        .Txsit05TaxPct_27 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(26), 0, 4)
                        .Txsit05TaxPct_28 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(27), 0, 4)
                        .Txsit05TaxPct_29 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(28), 0, 4)
                        ' This is the last field set before serialisation. The Return below is
                        ' reached only when all 30 percentages convert without an exception.
                        .Txsit05TaxPct_30 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit05TaxPct(29), 0, 4)
                        ' The record text comes from the layout's own AsString after every field
                        ' above is set. Because the return sits inside the Try, a failure during
                        ' that serialisation is reported by the same handler.
                        Return .AsString
                    End With
                Catch ex As Exception
                    ' MsgBox is modal, so the exception on the next line is raised only after
                    ' someone closes the box.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Only the text of the original exception survives. Its message and stack
                    ' trace are joined into the new message, and the original is not attached as
                    ' InnerException. Callers always receive an ApplicationException, so they
                    ' cannot catch by the original exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Any selector other than QDBI lands here, including blank, Nothing and
                ' unrecognised values.
                Try
                    ' This branch fills sHPInt only. sQDBIInt keeps whatever the last QDBI call
                    ' wrote into it, and the reverse holds in the QDBI branch.
                    With sHPInt
                        ' Dates use VBDateToCOMP here, in place of the unsigned date converter of
                        ' the QDBI branch.
                        .Txsit05EffDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Txsit05EffDate)
                        ' The audit date also uses VBDateToCOMP. A change of date converter in
                        ' this layout needs both date lines, and it leaves the QDBI date lines
                        ' untouched.
                        .Txsit05AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Txsit05AuditDate)
                        ' The audit Id is 4 characters wide in this layout, half the QDBI width.
                        ' "AB" becomes "AB" plus two spaces, and a null Id becomes four spaces.
                        If Not Txsit05AuditId Is Nothing Then
                            ' PadRight does not cut. An Id of 5 to 8 characters, which fits the
                            ' QDBI width, arrives here longer than the 4 requested.
                            .Txsit05AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05AuditId.PadRight(4), 4)
                        Else
                            ' Space(4) matches the width argument of 4. A missing Id therefore
                            ' becomes four spaces here and eight in the QDBI branch, so the same
                            ' empty Id is sent to the converter with a different number of spaces
                            ' in each layout.
                            .Txsit05AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Comment handling is the same as in the QDBI branch: 30 characters, with
                        ' null written as spaces.
                        If Not Txsit05Comment Is Nothing Then
                            ' Apart from the target, sHPInt, this matches the QDBI comment line.
                            ' An empty comment takes this path and becomes 30 spaces.
                            .Txsit05Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05Comment.PadRight(30), 30)
                        Else
                            ' A null comment becomes 30 spaces here as well, so both layouts treat
                            ' a missing comment in the same way.
                            .Txsit05Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' In this layout rates use VarToCOMP and money amounts use VarToCOMP3. The
                        ' argument pairs are the same as for the matching fields in the QDBI
                        ' branch.
                        .Txsit05SupRate = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05SupRate, 0, 4)
                        ' SupRate is the only scalar in this layout converted with VarToCOMP. The
                        ' amounts below all use VarToCOMP3, which mirrors the split between the
                        ' unsigned and signed converters in the QDBI branch.
                        .Txsit05LowIncS = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05LowIncS, 5, 2)
                        ' This is M1 of the low-income group, converted with VarToCOMP3 and 5, 2
                        ' like the lines around it. Each line reads its own source member.
                        .Txsit05LowIncM1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05LowIncM1, 5, 2)
                        .Txsit05LowIncM2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05LowIncM2, 5, 2)
                        .Txsit05LowIncH = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05LowIncH, 5, 2)
                        ' The estimated deduction uses the same converter and pair as the amounts
                        ' around it, as it does in the QDBI branch.
                        .Txsit05EstDed = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05EstDed, 5, 2)
                        .Txsit05StdDedS = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05StdDedS, 5, 2)
                        .Txsit05StdDedM1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05StdDedM1, 5, 2)
                        .Txsit05StdDedM2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05StdDedM2, 5, 2)
                        .Txsit05StdDedH = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05StdDedH, 5, 2)
                        ' This is the last scalar in this layout. From here on, sHPInt is filled
                        ' from the five arrays at indexes 0 through 29.
                        .Txsit05TaxCredit = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxCredit, 5, 2)
                        ' The index mapping is the same as in the QDBI branch. Element 0 goes to
                        ' Txsit05MStat_1 and element 29 to Txsit05MStat_30, each one character
                        ' wide, with Nothing written as a space. A Nothing array throws here.
                        If Not Txsit05MStat(0) Is Nothing Then
                            ' Element 0 fills field 1. This is the first array access in this
                            ' branch, so an empty status array fails here with
                            ' IndexOutOfRangeException, after the scalars are set but before any
                            ' status field is.
                            .Txsit05MStat_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(0).PadRight(1), 1)
                        Else
                            ' This line runs only for a Nothing element. An empty string takes the
                            ' Then path instead and also ends as one space.
                            .Txsit05MStat_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(1) Is Nothing Then
                            .Txsit05MStat_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(1).PadRight(1), 1)
                        Else
                            .Txsit05MStat_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(2) Is Nothing Then
                            .Txsit05MStat_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(2).PadRight(1), 1)
                        Else
                            .Txsit05MStat_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(3) Is Nothing Then
                            ' Element 3 fills field 4. These blocks copy the QDBI ones with sHPInt
                            ' as the target, so a change to how statuses are written must be made
                            ' in both sets of 30.
                            .Txsit05MStat_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(3).PadRight(1), 1)
                        Else
                            .Txsit05MStat_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(4) Is Nothing Then
                            .Txsit05MStat_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(4).PadRight(1), 1)
                        Else
                            .Txsit05MStat_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(5) Is Nothing Then
                            .Txsit05MStat_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(5).PadRight(1), 1)
                        Else
                            .Txsit05MStat_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(6) Is Nothing Then
                            .Txsit05MStat_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(6).PadRight(1), 1)
                        Else
                            .Txsit05MStat_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(7) Is Nothing Then
                            ' Element 7 fills field 8. Statuses go through VBStrToHPStr in both
                            ' layouts, while the numeric fields use different converters in each
                            ' layout.
                            .Txsit05MStat_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(7).PadRight(1), 1)
                        Else
                            .Txsit05MStat_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(8) Is Nothing Then
                            .Txsit05MStat_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(8).PadRight(1), 1)
                        Else
                            .Txsit05MStat_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(9) Is Nothing Then
                            .Txsit05MStat_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(9).PadRight(1), 1)
                        Else
                            .Txsit05MStat_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(10) Is Nothing Then
                            .Txsit05MStat_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(10).PadRight(1), 1)
                        Else
                            .Txsit05MStat_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(11) Is Nothing Then
                            ' Element 11 fills field 12. As in the QDBI branch, a value of two or
                            ' more characters reaches the converter uncut.
                            .Txsit05MStat_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(11).PadRight(1), 1)
                        Else
                            .Txsit05MStat_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(12) Is Nothing Then
                            .Txsit05MStat_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(12).PadRight(1), 1)
                        Else
                            .Txsit05MStat_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(13) Is Nothing Then
                            .Txsit05MStat_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(13).PadRight(1), 1)
                        Else
                            .Txsit05MStat_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(14) Is Nothing Then
                            .Txsit05MStat_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(14).PadRight(1), 1)
                        Else
                            .Txsit05MStat_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(15) Is Nothing Then
                            ' Element 15 fills field 16. An array of exactly 15 elements throws
                            ' here, after fields 1 to 15 of sHPInt have already been set.
                            .Txsit05MStat_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(15).PadRight(1), 1)
                        Else
                            .Txsit05MStat_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(16) Is Nothing Then
                            .Txsit05MStat_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(16).PadRight(1), 1)
                        Else
                            .Txsit05MStat_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(17) Is Nothing Then
                            .Txsit05MStat_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(17).PadRight(1), 1)
                        Else
                            .Txsit05MStat_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(18) Is Nothing Then
                            .Txsit05MStat_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(18).PadRight(1), 1)
                        Else
                            .Txsit05MStat_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(19) Is Nothing Then
                            ' Element 19 fills field 20. Twenty status fields are written by the
                            ' time this block ends.
                            .Txsit05MStat_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(19).PadRight(1), 1)
                        Else
                            .Txsit05MStat_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(20) Is Nothing Then
                            .Txsit05MStat_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(20).PadRight(1), 1)
                        Else
                            .Txsit05MStat_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(21) Is Nothing Then
                            .Txsit05MStat_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(21).PadRight(1), 1)
                        Else
                            .Txsit05MStat_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(22) Is Nothing Then
                            .Txsit05MStat_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(22).PadRight(1), 1)
                        Else
                            .Txsit05MStat_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(23) Is Nothing Then
                            ' Element 23 fills field 24. The Nothing test here, as in every block,
                            ' looks only at this one element.
                            .Txsit05MStat_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(23).PadRight(1), 1)
                        Else
                            .Txsit05MStat_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(24) Is Nothing Then
                            .Txsit05MStat_25 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(24).PadRight(1), 1)
                        Else
                            .Txsit05MStat_25 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(25) Is Nothing Then
                            .Txsit05MStat_26 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(25).PadRight(1), 1)
                        Else
                            .Txsit05MStat_26 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(26) Is Nothing Then
                            .Txsit05MStat_27 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(26).PadRight(1), 1)
                        Else
                            .Txsit05MStat_27 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(27) Is Nothing Then
                            .Txsit05MStat_28 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(27).PadRight(1), 1)
                        Else
                            .Txsit05MStat_28 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Txsit05MStat(28) Is Nothing Then
                            ' Element 28 fills field 29, the second to last status position in
                            ' this layout.
                            .Txsit05MStat_29 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(28).PadRight(1), 1)
                        Else
                            .Txsit05MStat_29 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' This is the last status element read. An array with fewer than 30
                        ' elements raises an exception that is caught below.
                        If Not Txsit05MStat(29) Is Nothing Then
                            ' Element 29 fills the last status field of sHPInt. Indexes above 29
                            ' are never read in this layout either.
                            .Txsit05MStat_30 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit05MStat(29).PadRight(1), 1)
                        Else
                            ' This is the final space fallback. After it, the bracket arrays are
                            ' converted with VarToCOMP3.
                            .Txsit05MStat_30 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Element 0 fills Over_1 through VarToCOMP3 with 6, 2, the same pair the
                        ' QDBI branch passes to VarToQDBISignedNum. Elements are passed on as they
                        ' are, with no Nothing check.
                        .Txsit05Over_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(0), 6, 2)
                        .Txsit05Over_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(1), 6, 2)
                        .Txsit05Over_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(2), 6, 2)
                        .Txsit05Over_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(3), 6, 2)
                        .Txsit05Over_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(4), 6, 2)
                        .Txsit05Over_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(5), 6, 2)
                        .Txsit05Over_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(6), 6, 2)
                        .Txsit05Over_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(7), 6, 2)
                        .Txsit05Over_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(8), 6, 2)
                        .Txsit05Over_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(9), 6, 2)
                        .Txsit05Over_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(10), 6, 2)
                        .Txsit05Over_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(11), 6, 2)
                        .Txsit05Over_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(12), 6, 2)
                        .Txsit05Over_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(13), 6, 2)
                        .Txsit05Over_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(14), 6, 2)
                        ' Element 15 fills Over_16. An Over array shorter than 30 stops the call
                        ' at its first missing index.
                        .Txsit05Over_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(15), 6, 2)
                        .Txsit05Over_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(16), 6, 2)
                        .Txsit05Over_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(17), 6, 2)
                        .Txsit05Over_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(18), 6, 2)
                        .Txsit05Over_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(19), 6, 2)
                        .Txsit05Over_21 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(20), 6, 2)
                        .Txsit05Over_22 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(21), 6, 2)
                        .Txsit05Over_23 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(22), 6, 2)
                        .Txsit05Over_24 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(23), 6, 2)
                        .Txsit05Over_25 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(24), 6, 2)
                        .Txsit05Over_26 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(25), 6, 2)
                        .Txsit05Over_27 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(26), 6, 2)
                        .Txsit05Over_28 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(27), 6, 2)
                        .Txsit05Over_29 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(28), 6, 2)
                        ' This is the last Over field. A short NotOver array fails only after all
                        ' 30 Over fields of sHPInt have been set.
                        .Txsit05Over_30 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05Over(29), 6, 2)
                        ' NotOver uses the same converter and pair as Over, with index n filling
                        ' field n + 1.
                        .Txsit05NotOver_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(0), 6, 2)
                        ' Element 1 fills NotOver_2, with the same converter and pair as the Over
                        ' line of the same index.
                        .Txsit05NotOver_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(1), 6, 2)
                        .Txsit05NotOver_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(2), 6, 2)
                        .Txsit05NotOver_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(3), 6, 2)
                        .Txsit05NotOver_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(4), 6, 2)
                        .Txsit05NotOver_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(5), 6, 2)
                        .Txsit05NotOver_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(6), 6, 2)
                        .Txsit05NotOver_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(7), 6, 2)
                        .Txsit05NotOver_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(8), 6, 2)
                        .Txsit05NotOver_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(9), 6, 2)
                        .Txsit05NotOver_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(10), 6, 2)
                        .Txsit05NotOver_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(11), 6, 2)
                        .Txsit05NotOver_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(12), 6, 2)
                        .Txsit05NotOver_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(13), 6, 2)
                        .Txsit05NotOver_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(14), 6, 2)
                        .Txsit05NotOver_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(15), 6, 2)
                        .Txsit05NotOver_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(16), 6, 2)
                        .Txsit05NotOver_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(17), 6, 2)
                        .Txsit05NotOver_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(18), 6, 2)
                        .Txsit05NotOver_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(19), 6, 2)
                        .Txsit05NotOver_21 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(20), 6, 2)
                        .Txsit05NotOver_22 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(21), 6, 2)
                        .Txsit05NotOver_23 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(22), 6, 2)
                        .Txsit05NotOver_24 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(23), 6, 2)
                        .Txsit05NotOver_25 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(24), 6, 2)
                        .Txsit05NotOver_26 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(25), 6, 2)
                        .Txsit05NotOver_27 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(26), 6, 2)
                        .Txsit05NotOver_28 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(27), 6, 2)
                        .Txsit05NotOver_29 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(28), 6, 2)
                        ' This is the last NotOver field. The tax bases next use 5, 2, one less in
                        ' the first argument than the bracket bounds, in both layouts.
                        .Txsit05NotOver_30 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05NotOver(29), 6, 2)
                        ' Element 0 fills TaxBase_1 through VarToCOMP3 with 5, 2. Apart from the
                        ' converter, this matches the QDBI tax base lines.
                        .Txsit05TaxBase_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(0), 5, 2)
                        .Txsit05TaxBase_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(1), 5, 2)
                        .Txsit05TaxBase_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(2), 5, 2)
                        .Txsit05TaxBase_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(3), 5, 2)
                        .Txsit05TaxBase_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(4), 5, 2)
                        .Txsit05TaxBase_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(5), 5, 2)
                        .Txsit05TaxBase_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(6), 5, 2)
                        .Txsit05TaxBase_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(7), 5, 2)
                        .Txsit05TaxBase_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(8), 5, 2)
                        .Txsit05TaxBase_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(9), 5, 2)
                        .Txsit05TaxBase_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(10), 5, 2)
                        .Txsit05TaxBase_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(11), 5, 2)
                        .Txsit05TaxBase_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(12), 5, 2)
                        .Txsit05TaxBase_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(13), 5, 2)
                        ' Element 14 fills TaxBase_15. Every bracket bound is set before any tax
                        ' base is converted.
                        .Txsit05TaxBase_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(14), 5, 2)
                        .Txsit05TaxBase_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(15), 5, 2)
                        .Txsit05TaxBase_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(16), 5, 2)
                        .Txsit05TaxBase_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(17), 5, 2)
                        .Txsit05TaxBase_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(18), 5, 2)
                        .Txsit05TaxBase_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(19), 5, 2)
                        .Txsit05TaxBase_21 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(20), 5, 2)
                        .Txsit05TaxBase_22 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(21), 5, 2)
                        .Txsit05TaxBase_23 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(22), 5, 2)
                        .Txsit05TaxBase_24 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(23), 5, 2)
                        .Txsit05TaxBase_25 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(24), 5, 2)
                        .Txsit05TaxBase_26 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(25), 5, 2)
                        .Txsit05TaxBase_27 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(26), 5, 2)
                        .Txsit05TaxBase_28 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(27), 5, 2)
                        .Txsit05TaxBase_29 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(28), 5, 2)
                        ' This is the last tax base. Only the percentages remain before
                        ' serialisation.
                        .Txsit05TaxBase_30 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit05TaxBase(29), 5, 2)
                        ' The percentages switch to VarToCOMP with 0, 4, the same converter and
                        ' pair that SupRate uses in this layout.
                        .Txsit05TaxPct_1 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(0), 0, 4)
                        .Txsit05TaxPct_2 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(1), 0, 4)
                        .Txsit05TaxPct_3 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(2), 0, 4)
                        .Txsit05TaxPct_4 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(3), 0, 4)
                        .Txsit05TaxPct_5 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(4), 0, 4)
                        .Txsit05TaxPct_6 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(5), 0, 4)
                        .Txsit05TaxPct_7 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(6), 0, 4)
                        .Txsit05TaxPct_8 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(7), 0, 4)
                        .Txsit05TaxPct_9 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(8), 0, 4)
                        .Txsit05TaxPct_10 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(9), 0, 4)
                        .Txsit05TaxPct_11 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(10), 0, 4)
                        .Txsit05TaxPct_12 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(11), 0, 4)
                        .Txsit05TaxPct_13 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(12), 0, 4)
                        .Txsit05TaxPct_14 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(13), 0, 4)
                        .Txsit05TaxPct_15 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(14), 0, 4)
                        ' Element 15 fills TaxPct_16. A TaxPct array shorter than 30 fails only
                        ' after every other field of sHPInt has been written.
                        .Txsit05TaxPct_16 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(15), 0, 4)
                        .Txsit05TaxPct_17 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(16), 0, 4)
                        .Txsit05TaxPct_18 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(17), 0, 4)
                        .Txsit05TaxPct_19 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(18), 0, 4)
                        .Txsit05TaxPct_20 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(19), 0, 4)
                        .Txsit05TaxPct_21 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(20), 0, 4)
                        .Txsit05TaxPct_22 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(21), 0, 4)
                        .Txsit05TaxPct_23 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(22), 0, 4)
                        .Txsit05TaxPct_24 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(23), 0, 4)
                        .Txsit05TaxPct_25 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(24), 0, 4)
                        .Txsit05TaxPct_26 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(25), 0, 4)
                        .Txsit05TaxPct_27 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(26), 0, 4)
                        .Txsit05TaxPct_28 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(27), 0, 4)
                        .Txsit05TaxPct_29 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(28), 0, 4)
                        ' This is the last field of sHPInt set in this call. The Return below
                        ' follows only if all 30 percentages convert without an exception.
                        .Txsit05TaxPct_30 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit05TaxPct(29), 0, 4)
                        ' This is the HP record text, built from the sHPInt fields that were just
                        ' set. A failure here is caught by the handler below.
                        Return .AsString
                    End With
                Catch ex As Exception
                    ' The text is the same as in the QDBI handler, so the message does not show
                    ' which layout was being built. The exception is raised only after the message
                    ' box is closed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the QDBI branch, the original exception is not kept as InnerException;
                    ' only its message and stack trace text remain.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
