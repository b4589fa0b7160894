Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Structure M_PAY_SCHEDULE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-width text of this pay schedule in one of two record layouts, chosen by
        ''' DataFormatString. The argument is upper-cased and trimmed before the compare, so " qdbi
        ''' " and "QDBI" both select the sQDBIInt layout. Every other value falls to Case Else and
        ''' builds the sHPInt layout. The function either returns the text from the chosen buffer's
        ''' AsString or throws. The Catch always throws, so the Nothing that Value starts with is
        ''' never returned.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Value is set only at the end of a branch that completes. Every failure path throws
            ' instead of returning it.
            Dim Value As String = Nothing
            ' The argument is upper-cased first and then trimmed, and the result is compared as
            ' text against the one Case below. Both steps are needed for the loose match: "qdbi"
            ' needs the UCase and " QDBI" needs the Trim. A Nothing argument does not match
            ' "QDBI", so it takes the sHPInt layout in Case Else instead of stopping the method.
            Select Case Trim(UCase(DataFormatString))
                ' Only the exact text QDBI, after trimming and upper-casing, selects this branch.
                ' Inner spaces and extra characters are kept, so "Q DBI" or "QDBI1" go to Case
                ' Else and get the sHPInt layout with no error or warning.
                Case "QDBI"
                    ' This Try covers every conversion in the QDBI layout and the final
                    ' sQDBIInt.AsString call. A failure in any single member, including an array
                    ' index read, therefore ends in the one Catch below.
                    Try

                        ' Inside this With block, each assignment that starts with a dot writes a
                        ' member of sQDBIInt. The plain names on the right read the schedule's own
                        ' members, which have the same names. When editing, mixing the two up
                        ' reads from or writes to the wrong side.
                        With sQDBIInt
                            ' The district number differs between the layouts. Here it is padded
                            ' to 3 characters and passed to InflateString with a "0" argument. The
                            ' other layout pads it to 2 characters and uses VBStrToHPStr. Keep the
                            ' width here in step with the member it fills when changing either
                            ' layout.
                            If MpsDiNo IsNot Nothing Then .MpsDiNo = TELTANORNetBase.QSSHPNET.InflateString(MpsDiNo.PadRight(3), 3, "0", False) Else .MpsDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' The year also differs between the layouts. Here 4 characters go
                            ' through VBStrToQDBIYear with "XXXX". The other layout sends only 2
                            ' characters as plain text, with no year conversion.
                            If MpsYrNo IsNot Nothing Then .MpsYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(MpsYrNo.PadRight(4), "XXXX") Else .MpsYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            ' Every string member follows the same pattern. A present value is
                            ' right-padded with spaces to the field width, and a Nothing value is
                            ' replaced by that many spaces, so the converter never receives
                            ' Nothing. For example, "AB".PadRight(6) gives "AB" followed by four
                            ' spaces. An empty string and Nothing both give six spaces, so the two
                            ' are written identically. PadRight never shortens a string, so a
                            ' value longer than the width reaches the converter at its full
                            ' length, and only the width argument tells the converter the field
                            ' size.
                            If MpsPaySched IsNot Nothing Then .MpsPaySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPaySched.PadRight(6), 6) Else .MpsPaySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            ' The sequence number is 2 characters wide. For example, "7" reaches
                            ' the converter as "7" followed by one space, "07" fills the field
                            ' exactly, and Nothing becomes two spaces.
                            If MpsSeqNo IsNot Nothing Then .MpsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsSeqNo.PadRight(2), 2) Else .MpsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The description is the widest text field, at 30 characters. A
                            ' 12-character description reaches VBStrToHPStr with 18 trailing
                            ' spaces. A 40-character one arrives at its full 40 characters, with
                            ' 30 still passed as the width.
                            If MpsPaySchedDesc IsNot Nothing Then .MpsPaySchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPaySchedDesc.PadRight(30), 30) Else .MpsPaySchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' The pay cycle uses the same 2-character rule. A Nothing cycle and an
                            ' empty-string cycle both become two spaces, so the converted text is
                            ' the same for both.
                            If MpsPayCycle IsNot Nothing Then .MpsPayCycle = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayCycle.PadRight(2), 2) Else .MpsPayCycle = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The class is 2 wide and filled with blanks when missing. The Case
                            ' Else branch sets the same member at the same width, so a width
                            ' change here must be made there too.
                            If MpsClass IsNot Nothing Then .MpsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsClass.PadRight(2), 2) Else .MpsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)

                            ' Each per-period array maps its indexes 0 to 12 onto members _1 to
                            ' _13, thirteen slots in all. This applies to MpsPayroll, MpsPayDefer,
                            ' MpsDateStart, MpsDateEnd, MpsDatePaid, MpsPayDays, MpsPayHours,
                            ' MpsPayWeeks and MpsUserField. Each of these arrays must hold at
                            ' least 13 elements. A shorter array, or an array that is Nothing,
                            ' throws inside the Try and reaches the caller as
                            ' ApplicationException. Elements past index 12 are never read. The
                            ' IsNot Nothing test guards each element, not the array that holds it.
                            If MpsPayroll(0) IsNot Nothing Then .MpsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(0).PadRight(2), 2) Else .MpsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' MpsPayroll(1) fills member _2, and each payroll line pairs index i
                            ' with suffix i plus 1. An element holding "5" is written as "5"
                            ' followed by one space.
                            If MpsPayroll(1) IsNot Nothing Then .MpsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(1).PadRight(2), 2) Else .MpsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(2) IsNot Nothing Then .MpsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(2).PadRight(2), 2) Else .MpsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(3) IsNot Nothing Then .MpsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(3).PadRight(2), 2) Else .MpsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(4) IsNot Nothing Then .MpsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(4).PadRight(2), 2) Else .MpsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Each element has its own Nothing test. A Nothing MpsPayroll(5)
                            ' blanks only slot _6, and the slots on either side keep their
                            ' converted values.
                            If MpsPayroll(5) IsNot Nothing Then .MpsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(5).PadRight(2), 2) Else .MpsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(6) IsNot Nothing Then .MpsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(6).PadRight(2), 2) Else .MpsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(7) IsNot Nothing Then .MpsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(7).PadRight(2), 2) Else .MpsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(8) IsNot Nothing Then .MpsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(8).PadRight(2), 2) Else .MpsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(9) IsNot Nothing Then .MpsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(9).PadRight(2), 2) Else .MpsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(10) IsNot Nothing Then .MpsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(10).PadRight(2), 2) Else .MpsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(11) IsNot Nothing Then .MpsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(11).PadRight(2), 2) Else .MpsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Index 12 is the highest payroll index read. A VB array declared with
                            ' upper bound 12, as in Dim a(12), has exactly the 13 elements needed.
                            ' With upper bound 11, this line fails after _1 to _12 are already
                            ' written into sQDBIInt.
                            If MpsPayroll(12) IsNot Nothing Then .MpsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(12).PadRight(2), 2) Else .MpsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)


                            ' The pay-defer flags are 1 character per period in both layouts. A
                            ' longer element is passed at its full length, since PadRight(1) does
                            ' not cut it.
                            If MpsPayDefer(0) IsNot Nothing Then .MpsPayDefer_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(0).PadRight(1), 1) Else .MpsPayDefer_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' A defer element of "Y" goes in as "Y". Nothing and "" both become a
                            ' single space, so the two cannot be told apart in the output.
                            If MpsPayDefer(1) IsNot Nothing Then .MpsPayDefer_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(1).PadRight(1), 1) Else .MpsPayDefer_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(2) IsNot Nothing Then .MpsPayDefer_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(2).PadRight(1), 1) Else .MpsPayDefer_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(3) IsNot Nothing Then .MpsPayDefer_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(3).PadRight(1), 1) Else .MpsPayDefer_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(4) IsNot Nothing Then .MpsPayDefer_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(4).PadRight(1), 1) Else .MpsPayDefer_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(5) IsNot Nothing Then .MpsPayDefer_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(5).PadRight(1), 1) Else .MpsPayDefer_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(6) IsNot Nothing Then .MpsPayDefer_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(6).PadRight(1), 1) Else .MpsPayDefer_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' MpsPayDefer(7) fills _8. Like the payroll lines, each flag is tested
                            ' and padded on its own, so one missing period does not affect the
                            ' others.
                            If MpsPayDefer(7) IsNot Nothing Then .MpsPayDefer_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(7).PadRight(1), 1) Else .MpsPayDefer_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(8) IsNot Nothing Then .MpsPayDefer_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(8).PadRight(1), 1) Else .MpsPayDefer_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(9) IsNot Nothing Then .MpsPayDefer_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(9).PadRight(1), 1) Else .MpsPayDefer_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(10) IsNot Nothing Then .MpsPayDefer_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(10).PadRight(1), 1) Else .MpsPayDefer_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(11) IsNot Nothing Then .MpsPayDefer_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(11).PadRight(1), 1) Else .MpsPayDefer_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' MpsPayDefer(12) is the last defer element read, so this array also
                            ' needs at least 13 elements. A shorter one fails here with every
                            ' earlier defer slot already set.
                            If MpsPayDefer(12) IsNot Nothing Then .MpsPayDefer_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(12).PadRight(1), 1) Else .MpsPayDefer_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)

                            ' This is one flag, not a per-period array. It has no index, so it
                            ' cannot fail on array length, and a Nothing value is written as one
                            ' space.
                            If MpsUseCycleForTax IsNot Nothing Then .MpsUseCycleForTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUseCycleForTax.PadRight(1), 1) Else .MpsUseCycleForTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)

                            ' Dates have no Nothing test and no blank substitute. Each element
                            ' goes straight to the converter. This layout uses
                            ' VBDateToHPUnsignedNum, and the other uses VBDateToCOMP.
                            .MpsDateStart_1 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(0))
                            ' Each start-date element is passed to VBDateToHPUnsignedNum exactly
                            ' as stored. Whether an unset or default element converts or throws
                            ' depends only on that converter, and a throw here reaches the caller
                            ' as ApplicationException.
                            .MpsDateStart_2 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(1))
                            .MpsDateStart_3 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(2))
                            .MpsDateStart_4 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(3))
                            .MpsDateStart_5 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(4))
                            ' MpsDateStart(4) fills _5. The index-to-suffix offset of one is the
                            ' same as in the text arrays above.
                            .MpsDateStart_6 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(5))
                            .MpsDateStart_7 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(6))
                            .MpsDateStart_8 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(7))
                            .MpsDateStart_9 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(8))
                            .MpsDateStart_10 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(9))
                            .MpsDateStart_11 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(10))
                            .MpsDateStart_12 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(11))
                            ' MpsDateStart(12) fills _13, the last start-date slot. A start-date
                            ' array of 12 elements stops the method here, after all text fields
                            ' and the first twelve start dates are written.
                            .MpsDateStart_13 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateStart(12))

                            ' End dates use the start-date mapping: MpsDateEnd(0) goes to _1 and
                            ' MpsDateEnd(12) to _13. Start and end arrays are converted
                            ' separately, and no value from one is used in converting the other.
                            .MpsDateEnd_1 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(0))
                            .MpsDateEnd_2 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(1))
                            .MpsDateEnd_3 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(2))
                            .MpsDateEnd_4 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(3))
                            .MpsDateEnd_5 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(4))
                            ' MpsDateEnd(5) fills _6 through the same unsigned converter used for
                            ' the start dates.
                            .MpsDateEnd_6 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(5))
                            .MpsDateEnd_7 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(6))
                            .MpsDateEnd_8 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(7))
                            .MpsDateEnd_9 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(8))
                            .MpsDateEnd_10 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(9))
                            .MpsDateEnd_11 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(10))
                            .MpsDateEnd_12 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(11))
                            ' This is the last end-date slot. If MpsDateEnd has only 12 elements
                            ' but MpsDateStart has 13, all 13 start dates and 12 end dates are
                            ' written before the failure here.
                            .MpsDateEnd_13 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDateEnd(12))

                            ' Paid dates are the third date array, with the same converter and
                            ' mapping. If MpsDatePaid is short while the start and end arrays are
                            ' full, all 26 start and end slots are written before the failure in
                            ' this block.
                            .MpsDatePaid_1 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(0))
                            .MpsDatePaid_2 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(1))
                            .MpsDatePaid_3 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(2))
                            .MpsDatePaid_4 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(3))
                            .MpsDatePaid_5 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(4))
                            ' MpsDatePaid(5) fills _6.
                            .MpsDatePaid_6 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(5))
                            .MpsDatePaid_7 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(6))
                            .MpsDatePaid_8 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(7))
                            .MpsDatePaid_9 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(8))
                            .MpsDatePaid_10 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(9))
                            .MpsDatePaid_11 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(10))
                            .MpsDatePaid_12 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(11))
                            ' MpsDatePaid(12) fills _13 and ends the date arrays. The next reads
                            ' are the numeric arrays.
                            .MpsDatePaid_13 = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsDatePaid(12))

                            ' Days, hours and weeks use this layout's signed converter,
                            ' VarToQDBISignedNum, while dates and audit time use unsigned
                            ' converters. The other layout uses VarToCOMP3 for these three. Both
                            ' layouts pass the same 5, 2 arguments, so keep them in step when
                            ' changing either side.
                            .MpsPayDays_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(0), 5, 2)
                            ' Numeric elements are passed as stored, with no Nothing test and no
                            ' padding. The handling of an empty or non-numeric element is left to
                            ' VarToQDBISignedNum, and any error it raises comes out as
                            ' ApplicationException.
                            .MpsPayDays_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(1), 5, 2)
                            .MpsPayDays_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(2), 5, 2)
                            .MpsPayDays_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(3), 5, 2)
                            .MpsPayDays_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(4), 5, 2)
                            ' MpsPayDays(4) fills _5. All thirteen days slots get the same 5, 2
                            ' argument pair.
                            .MpsPayDays_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(5), 5, 2)
                            .MpsPayDays_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(6), 5, 2)
                            .MpsPayDays_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(7), 5, 2)
                            .MpsPayDays_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(8), 5, 2)
                            .MpsPayDays_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(9), 5, 2)
                            .MpsPayDays_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(10), 5, 2)
                            .MpsPayDays_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(11), 5, 2)
                            ' MpsPayDays(12) fills _13, the last days slot. The days array also
                            ' needs at least 13 elements.
                            .MpsPayDays_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayDays(12), 5, 2)

                            ' Hours repeat the days pattern. MpsPayHours(i) fills member i plus 1
                            ' through the signed converter with 5, 2.
                            .MpsPayHours_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(0), 5, 2)
                            .MpsPayHours_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(1), 5, 2)
                            .MpsPayHours_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(2), 5, 2)
                            .MpsPayHours_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(3), 5, 2)
                            .MpsPayHours_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(4), 5, 2)
                            ' MpsPayHours(5) fills _6.
                            .MpsPayHours_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(5), 5, 2)
                            .MpsPayHours_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(6), 5, 2)
                            .MpsPayHours_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(7), 5, 2)
                            .MpsPayHours_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(8), 5, 2)
                            .MpsPayHours_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(9), 5, 2)
                            .MpsPayHours_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(10), 5, 2)
                            .MpsPayHours_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(11), 5, 2)
                            ' MpsPayHours(12) fills the last hours slot. A 12-element hours array
                            ' fails here, after all 13 days slots are written.
                            .MpsPayHours_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayHours(12), 5, 2)

                            ' Weeks are the last of the three numeric arrays. If days and hours
                            ' both have 13 elements but MpsPayWeeks has 12, the method fails on
                            ' _13 below, after 38 numeric slots are written.
                            .MpsPayWeeks_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(0), 5, 2)
                            .MpsPayWeeks_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(1), 5, 2)
                            .MpsPayWeeks_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(2), 5, 2)
                            .MpsPayWeeks_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(3), 5, 2)
                            .MpsPayWeeks_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(4), 5, 2)
                            ' MpsPayWeeks(5) fills _6.
                            .MpsPayWeeks_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(5), 5, 2)
                            .MpsPayWeeks_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(6), 5, 2)
                            .MpsPayWeeks_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(7), 5, 2)
                            .MpsPayWeeks_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(8), 5, 2)
                            .MpsPayWeeks_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(9), 5, 2)
                            .MpsPayWeeks_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(10), 5, 2)
                            .MpsPayWeeks_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(11), 5, 2)
                            ' This is the last numeric array read in this layout. Past it, only
                            ' the user fields remain as a per-period array.
                            .MpsPayWeeks_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MpsPayWeeks(12), 5, 2)

                            ' The user fields are 8 characters per period in both layouts, with
                            ' each Nothing element written as 8 spaces.
                            If MpsUserField(0) IsNot Nothing Then .MpsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(0).PadRight(8), 8) Else .MpsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' For example, a user field of "ABC" reaches the converter as "ABC"
                            ' followed by five spaces. A 10-character value arrives at 10
                            ' characters, with 8 still passed as the width.
                            If MpsUserField(1) IsNot Nothing Then .MpsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(1).PadRight(8), 8) Else .MpsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(2) IsNot Nothing Then .MpsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(2).PadRight(8), 8) Else .MpsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(3) IsNot Nothing Then .MpsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(3).PadRight(8), 8) Else .MpsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(4) IsNot Nothing Then .MpsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(4).PadRight(8), 8) Else .MpsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(5) IsNot Nothing Then .MpsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(5).PadRight(8), 8) Else .MpsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' MpsUserField(6) fills _7, and each element is tested and padded on
                            ' its own.
                            If MpsUserField(6) IsNot Nothing Then .MpsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(6).PadRight(8), 8) Else .MpsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(7) IsNot Nothing Then .MpsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(7).PadRight(8), 8) Else .MpsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(8) IsNot Nothing Then .MpsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(8).PadRight(8), 8) Else .MpsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(9) IsNot Nothing Then .MpsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(9).PadRight(8), 8) Else .MpsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(10) IsNot Nothing Then .MpsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(10).PadRight(8), 8) Else .MpsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(11) IsNot Nothing Then .MpsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(11).PadRight(8), 8) Else .MpsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' MpsUserField(12) is the last array element read in this branch.
                            ' Every member set after it is a single value, so no later line in
                            ' this branch reads an array index.
                            If MpsUserField(12) IsNot Nothing Then .MpsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(12).PadRight(8), 8) Else .MpsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)

                            ' The audit id is 8 characters wide in this layout but only 4 in the
                            ' other. An id of 5 to 8 characters fills this field exactly, but
                            ' PadRight does not cut it down for the 4-wide field in the other
                            ' layout.
                            If MpsAuditId IsNot Nothing Then .MpsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsAuditId.PadRight(8), 8) Else .MpsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)

                            ' The audit date is one value. It goes through the same unsigned date
                            ' converter as the period dates, with no Nothing test.
                            .MpsAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MpsAuditDate)
                            ' Audit time uses VarToHPUnsignedNum with 8, 0 here, and VarToCOMP
                            ' with the same 8, 0 in the other layout. That is not the converter
                            ' used there for days, hours and weeks.
                            .MpsAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MpsAuditTime, 8, 0)

                            ' MpsVdNo1, MpsVdNo2 and MpsSTRSPayPeriod are 4 characters wide in
                            ' both layouts.
                            If MpsVdNo1 IsNot Nothing Then .MpsVdNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsVdNo1.PadRight(4), 4) Else .MpsVdNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' MpsVdNo2 follows MpsVdNo1's 4-character rule. For example, "12" goes
                            ' in as "12" followed by two spaces.
                            If MpsVdNo2 IsNot Nothing Then .MpsVdNo2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsVdNo2.PadRight(4), 4) Else .MpsVdNo2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' A 3-character STRS pay period gets one trailing space. This is the
                            ' last member set before sQDBIInt is turned into text.
                            If MpsSTRSPayPeriod IsNot Nothing Then .MpsSTRSPayPeriod = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsSTRSPayPeriod.PadRight(4), 4) Else .MpsSTRSPayPeriod = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)

                            ' The buffer is turned into text only after every member has been
                            ' written. If a conversion above throws, the members already written
                            ' keep their new values in sQDBIInt, and no text is returned for this
                            ' call. Each statement writes a different member, so their order here
                            ' does not change the values stored.
                            Value = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' MsgBox is modal, so the calling thread waits until the dialog is
                        ' dismissed before the exception below is raised.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The ApplicationException carries the original message and stack trace
                        ' only as text inside its own message. The original exception is not
                        ' attached as InnerException, so callers cannot catch or test by the
                        ' original exception type. They get ApplicationException for every
                        ' failure, whether it came from a converter, a missing array or an index
                        ' out of range.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Any format name other than QDBI, including an empty string, lands here.
                Case Else

                    ' This Try guards the sHPInt layout in the same way. An exception from a
                    ' converter, an array index or sHPInt.AsString is caught below and raised
                    ' again as ApplicationException.
                    Try

                        ' This branch keeps the same member order, the same Nothing handling and
                        ' the same 0 to 12 array mapping as the QDBI branch. Only the district,
                        ' year and audit id widths and the date, number and audit time converters
                        ' differ. All other widths match between the layouts: schedule 6, sequence
                        ' 2, description 30, cycle 2, class 2, payroll 2, defer 1, tax flag 1,
                        ' user fields 8, and the last three fields 4 each.
                        With sHPInt
                            ' The district number is 2 characters wide here, plain text, with no
                            ' InflateString step.
                            If MpsDiNo IsNot Nothing Then .MpsDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsDiNo.PadRight(2), 2) Else .MpsDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The year is kept as 2 characters of plain text. A 4-character year
                            ' is passed at full length, because PadRight does not shorten it.
                            If MpsYrNo IsNot Nothing Then .MpsYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsYrNo.PadRight(2), 2) Else .MpsYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The schedule keeps its 6-character width in this layout. For
                            ' example, "ABCD" reaches the converter as "ABCD" followed by two
                            ' spaces.
                            If MpsPaySched IsNot Nothing Then .MpsPaySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPaySched.PadRight(6), 6) Else .MpsPaySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If MpsSeqNo IsNot Nothing Then .MpsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsSeqNo.PadRight(2), 2) Else .MpsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The description is 30 wide here as in the QDBI branch, so the same
                            ' description text reaches VBStrToHPStr in both layouts.
                            If MpsPaySchedDesc IsNot Nothing Then .MpsPaySchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPaySchedDesc.PadRight(30), 30) Else .MpsPaySchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If MpsPayCycle IsNot Nothing Then .MpsPayCycle = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayCycle.PadRight(2), 2) Else .MpsPayCycle = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsClass IsNot Nothing Then .MpsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsClass.PadRight(2), 2) Else .MpsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)

                            ' The arrays are read in the same order as in the QDBI branch. An
                            ' array shorter than 13 elements therefore fails at the same index in
                            ' either layout, and only the buffer that is partly written differs.
                            If MpsPayroll(0) IsNot Nothing Then .MpsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(0).PadRight(2), 2) Else .MpsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(1) IsNot Nothing Then .MpsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(1).PadRight(2), 2) Else .MpsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(2) IsNot Nothing Then .MpsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(2).PadRight(2), 2) Else .MpsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(3) IsNot Nothing Then .MpsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(3).PadRight(2), 2) Else .MpsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(4) IsNot Nothing Then .MpsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(4).PadRight(2), 2) Else .MpsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(5) IsNot Nothing Then .MpsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(5).PadRight(2), 2) Else .MpsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(6) IsNot Nothing Then .MpsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(6).PadRight(2), 2) Else .MpsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(7) IsNot Nothing Then .MpsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(7).PadRight(2), 2) Else .MpsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(8) IsNot Nothing Then .MpsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(8).PadRight(2), 2) Else .MpsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(9) IsNot Nothing Then .MpsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(9).PadRight(2), 2) Else .MpsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(10) IsNot Nothing Then .MpsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(10).PadRight(2), 2) Else .MpsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If MpsPayroll(11) IsNot Nothing Then .MpsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(11).PadRight(2), 2) Else .MpsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' MpsPayroll(12) fills _13 of sHPInt, the last payroll slot.
                            If MpsPayroll(12) IsNot Nothing Then .MpsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayroll(12).PadRight(2), 2) Else .MpsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)


                            ' The defer flags are 1 wide here too. An element of "N" goes in as
                            ' "N", and Nothing becomes one space.
                            If MpsPayDefer(0) IsNot Nothing Then .MpsPayDefer_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(0).PadRight(1), 1) Else .MpsPayDefer_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(1) IsNot Nothing Then .MpsPayDefer_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(1).PadRight(1), 1) Else .MpsPayDefer_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(2) IsNot Nothing Then .MpsPayDefer_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(2).PadRight(1), 1) Else .MpsPayDefer_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(3) IsNot Nothing Then .MpsPayDefer_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(3).PadRight(1), 1) Else .MpsPayDefer_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(4) IsNot Nothing Then .MpsPayDefer_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(4).PadRight(1), 1) Else .MpsPayDefer_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(5) IsNot Nothing Then .MpsPayDefer_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(5).PadRight(1), 1) Else .MpsPayDefer_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(6) IsNot Nothing Then .MpsPayDefer_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(6).PadRight(1), 1) Else .MpsPayDefer_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(7) IsNot Nothing Then .MpsPayDefer_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(7).PadRight(1), 1) Else .MpsPayDefer_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(8) IsNot Nothing Then .MpsPayDefer_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(8).PadRight(1), 1) Else .MpsPayDefer_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(9) IsNot Nothing Then .MpsPayDefer_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(9).PadRight(1), 1) Else .MpsPayDefer_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(10) IsNot Nothing Then .MpsPayDefer_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(10).PadRight(1), 1) Else .MpsPayDefer_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If MpsPayDefer(11) IsNot Nothing Then .MpsPayDefer_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(11).PadRight(1), 1) Else .MpsPayDefer_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' This is the last defer flag, so MpsPayDefer needs at least 13
                            ' elements in this layout as well.
                            If MpsPayDefer(12) IsNot Nothing Then .MpsPayDefer_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsPayDefer(12).PadRight(1), 1) Else .MpsPayDefer_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)

                            ' This is the single tax flag. It is 1 wide, with a blank for Nothing,
                            ' the same as in the QDBI branch.
                            If MpsUseCycleForTax IsNot Nothing Then .MpsUseCycleForTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUseCycleForTax.PadRight(1), 1) Else .MpsUseCycleForTax = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)

                            ' Dates in this layout go through VBDateToCOMP, with no Nothing test.
                            .MpsDateStart_1 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(0))
                            ' Each date in this layout goes to VBDateToCOMP with one argument. The
                            ' date members of sHPInt get what that converter returns, not the
                            ' unsigned form stored in sQDBIInt.
                            .MpsDateStart_2 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(1))
                            .MpsDateStart_3 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(2))
                            .MpsDateStart_4 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(3))
                            .MpsDateStart_5 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(4))
                            .MpsDateStart_6 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(5))
                            .MpsDateStart_7 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(6))
                            .MpsDateStart_8 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(7))
                            .MpsDateStart_9 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(8))
                            .MpsDateStart_10 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(9))
                            .MpsDateStart_11 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(10))
                            .MpsDateStart_12 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(11))
                            ' MpsDateStart(12) fills _13, the last start-date slot of sHPInt.
                            .MpsDateStart_13 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateStart(12))

                            ' End dates use the same converter and mapping as the start dates
                            ' above, from MpsDateEnd(0) into _1 through MpsDateEnd(12) into _13.
                            .MpsDateEnd_1 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(0))
                            .MpsDateEnd_2 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(1))
                            .MpsDateEnd_3 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(2))
                            .MpsDateEnd_4 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(3))
                            .MpsDateEnd_5 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(4))
                            .MpsDateEnd_6 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(5))
                            .MpsDateEnd_7 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(6))
                            .MpsDateEnd_8 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(7))
                            .MpsDateEnd_9 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(8))
                            .MpsDateEnd_10 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(9))
                            .MpsDateEnd_11 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(10))
                            .MpsDateEnd_12 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(11))
                            .MpsDateEnd_13 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDateEnd(12))

                            ' Paid dates complete the three date arrays of this layout, again
                            ' thirteen slots through VBDateToCOMP.
                            .MpsDatePaid_1 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(0))
                            .MpsDatePaid_2 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(1))
                            .MpsDatePaid_3 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(2))
                            .MpsDatePaid_4 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(3))
                            .MpsDatePaid_5 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(4))
                            .MpsDatePaid_6 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(5))
                            .MpsDatePaid_7 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(6))
                            .MpsDatePaid_8 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(7))
                            .MpsDatePaid_9 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(8))
                            .MpsDatePaid_10 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(9))
                            .MpsDatePaid_11 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(10))
                            .MpsDatePaid_12 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(11))
                            ' This is the last paid-date slot. A 12-element MpsDatePaid fails
                            ' here, after the start and end dates are written into sHPInt.
                            .MpsDatePaid_13 = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsDatePaid(12))

                            ' This uses VarToCOMP3 with the same 5, 2 arguments that the QDBI
                            ' layout passes to VarToQDBISignedNum.
                            .MpsPayDays_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(0), 5, 2)
                            ' The elements are passed with no Nothing test. Any handling of an
                            ' empty or non-numeric element is left to VarToCOMP3.
                            .MpsPayDays_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(1), 5, 2)
                            .MpsPayDays_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(2), 5, 2)
                            .MpsPayDays_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(3), 5, 2)
                            .MpsPayDays_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(4), 5, 2)
                            .MpsPayDays_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(5), 5, 2)
                            .MpsPayDays_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(6), 5, 2)
                            .MpsPayDays_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(7), 5, 2)
                            .MpsPayDays_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(8), 5, 2)
                            .MpsPayDays_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(9), 5, 2)
                            .MpsPayDays_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(10), 5, 2)
                            .MpsPayDays_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(11), 5, 2)
                            ' MpsPayDays(12) fills _13, the last days slot in this layout.
                            .MpsPayDays_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayDays(12), 5, 2)

                            ' Hours in this layout repeat the days pattern: VarToCOMP3 with 5, 2,
                            ' with index i going to member i plus 1.
                            .MpsPayHours_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(0), 5, 2)
                            .MpsPayHours_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(1), 5, 2)
                            .MpsPayHours_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(2), 5, 2)
                            .MpsPayHours_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(3), 5, 2)
                            .MpsPayHours_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(4), 5, 2)
                            .MpsPayHours_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(5), 5, 2)
                            .MpsPayHours_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(6), 5, 2)
                            .MpsPayHours_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(7), 5, 2)
                            .MpsPayHours_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(8), 5, 2)
                            .MpsPayHours_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(9), 5, 2)
                            .MpsPayHours_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(10), 5, 2)
                            .MpsPayHours_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(11), 5, 2)
                            ' This is the last hours slot of sHPInt.
                            .MpsPayHours_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayHours(12), 5, 2)

                            ' Weeks use the same converter and arguments as days and hours in this
                            ' branch. MpsPayWeeks(0) fills _1.
                            .MpsPayWeeks_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(0), 5, 2)
                            .MpsPayWeeks_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(1), 5, 2)
                            .MpsPayWeeks_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(2), 5, 2)
                            .MpsPayWeeks_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(3), 5, 2)
                            .MpsPayWeeks_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(4), 5, 2)
                            .MpsPayWeeks_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(5), 5, 2)
                            .MpsPayWeeks_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(6), 5, 2)
                            .MpsPayWeeks_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(7), 5, 2)
                            .MpsPayWeeks_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(8), 5, 2)
                            .MpsPayWeeks_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(9), 5, 2)
                            .MpsPayWeeks_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(10), 5, 2)
                            .MpsPayWeeks_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(11), 5, 2)
                            ' This is the last numeric array element read in the Case Else branch.
                            .MpsPayWeeks_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MpsPayWeeks(12), 5, 2)

                            ' The user fields are 8 wide here as in the QDBI branch. For example,
                            ' a Nothing element becomes eight spaces and "AB" becomes "AB"
                            ' followed by six spaces.
                            If MpsUserField(0) IsNot Nothing Then .MpsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(0).PadRight(8), 8) Else .MpsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(1) IsNot Nothing Then .MpsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(1).PadRight(8), 8) Else .MpsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(2) IsNot Nothing Then .MpsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(2).PadRight(8), 8) Else .MpsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(3) IsNot Nothing Then .MpsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(3).PadRight(8), 8) Else .MpsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(4) IsNot Nothing Then .MpsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(4).PadRight(8), 8) Else .MpsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(5) IsNot Nothing Then .MpsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(5).PadRight(8), 8) Else .MpsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(6) IsNot Nothing Then .MpsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(6).PadRight(8), 8) Else .MpsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(7) IsNot Nothing Then .MpsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(7).PadRight(8), 8) Else .MpsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(8) IsNot Nothing Then .MpsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(8).PadRight(8), 8) Else .MpsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(9) IsNot Nothing Then .MpsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(9).PadRight(8), 8) Else .MpsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(10) IsNot Nothing Then .MpsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(10).PadRight(8), 8) Else .MpsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If MpsUserField(11) IsNot Nothing Then .MpsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(11).PadRight(8), 8) Else .MpsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' MpsUserField(12) is the last array element read in this branch.
                            ' Every later member is a single value.
                            If MpsUserField(12) IsNot Nothing Then .MpsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsUserField(12).PadRight(8), 8) Else .MpsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)

                            ' The audit id is 4 characters wide here, against 8 in the QDBI
                            ' layout.
                            If MpsAuditId IsNot Nothing Then .MpsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsAuditId.PadRight(4), 4) Else .MpsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)

                            ' The audit date is one value and uses VBDateToCOMP, the same
                            ' converter as the period dates in this layout.
                            .MpsAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MpsAuditDate)
                            ' This uses VarToCOMP, not VarToCOMP3 as used for days, hours and
                            ' weeks in this layout.
                            .MpsAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(MpsAuditTime, 8, 0)

                            ' The district VD fields keep their 4-character width. For example,
                            ' Nothing becomes four spaces.
                            If MpsVdNo1 IsNot Nothing Then .MpsVdNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsVdNo1.PadRight(4), 4) Else .MpsVdNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If MpsVdNo2 IsNot Nothing Then .MpsVdNo2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsVdNo2.PadRight(4), 4) Else .MpsVdNo2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' This is the last member set before sHPInt is turned into text. For
                            ' example, a 2-character value gets two trailing spaces.
                            If MpsSTRSPayPeriod IsNot Nothing Then .MpsSTRSPayPeriod = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MpsSTRSPayPeriod.PadRight(4), 4) Else .MpsSTRSPayPeriod = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)

                            ' As in the QDBI branch, text is produced only after all members are
                            ' set. A failure above leaves sHPInt partly updated and returns
                            ' nothing.
                            Value = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The dialog shows the same text as the exception raised next. If MsgBox
                        ' itself throws, for example in a process not running in user-interactive
                        ' mode, that exception leaves the Catch in place of the
                        ' ApplicationException below.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' This message text is the same as the one in the QDBI branch. Nothing in
                        ' the message tells a caller which layout was being built when the failure
                        ' happened.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' Both Case branches fall through to this single exit, and neither has its own Return.
            ' The text returned comes from the chosen buffer's AsString, so its length and layout
            ' are set by that buffer and not by anything computed in this method.
            Return Value
        End Function

    End Structure


End Class
