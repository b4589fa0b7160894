' Converts one pay-schedule record, given as a string in one of two layouts, into a new
' M_PAY_SCHEDULE value. FromString chooses the layout from DataFormatString. It parses the text
' into the matching intermediate field of this structure, sQDBIInt or sHPInt, and then copies each
' intermediate field into the result. Each copy goes through a QSSHPNET conversion helper picked
' by field kind and by layout: text, date, signed or packed number, or time. Repeating groups
' arrive as numbered source fields _1 to _13 and are stored in zero-based arrays of thirteen
' slots. Any failure shows a message box and is rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET.BaseClasses

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure M_PAY_SCHEDULE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The method reads nothing from the current instance, but it overwrites that instance's
        ''' sQDBIInt or sHPInt field with the parsed intermediate. Calling it on a variable
        ''' therefore changes that variable, while the schedule values come back in a different,
        ''' newly built instance. Callers must use the return value, because the instance's own
        ''' schedule fields are not filled by this method.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAY_SCHEDULE
            ' Every conversion sits inside this one Try, so the first field that throws aborts the
            ' whole record. A partly filled result is never returned; the caller gets either a
            ' complete value or an exception.
            Try
                ' The result starts from the constructor that takes Nothing. The indexed stores
                ' below need each repeating array to exist with indexes 0 through 12: MpsPayroll,
                ' MpsPayDefer, MpsDateStart, MpsDateEnd, MpsDatePaid, MpsPayDays, MpsPayHours,
                ' MpsPayWeeks and MpsUserField. If one is missing or shorter, the store throws and
                ' control goes to the Catch.
                Dim lvData As New M_PAY_SCHEDULE(Nothing)
                ' Case and surrounding spaces are ignored, so " qdbi " becomes "QDBI" and picks
                ' the first branch. Trim and UCase are the Visual Basic runtime string functions
                ' and return a string even for empty input, so this line does not fail on an empty
                ' format.
                Dim format As String = Trim(UCase(DataFormatString))

                ' Only the normalized value QDBI selects this layout. Every other value, including
                ' an empty string or an unknown name, falls through to the Else layout instead of
                ' raising an error. A mistyped format name therefore parses the text with the
                ' other layout without any warning.
                If format = "QDBI" Then
                    ' The parse result is stored in this instance's field before any field is
                    ' read. Each line that follows reads the freshly parsed sQDBIInt, so this
                    ' parse must stay first in the branch.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' MpsDiNo is the only text field in this layout that does not go through
                    ' HPStrToVBStr. It goes through DeflateString with the arguments 2, "0" and
                    ' True, whereas the Else branch converts the same field with HPStrToVBStr.
                    ' Keep this difference when editing either branch.
                    lvData.MpsDiNo = QSSHPNET.DeflateString(sQDBIInt.MpsDiNo, 2, "0", True)
                    ' The year goes through the QDBI-specific year routine with the extra argument
                    ' "XX". The Else branch converts the same year field as plain text with
                    ' HPStrToVBStr.
                    lvData.MpsYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.MpsYrNo, "XX")
                    ' Plain text fields go through HPStrToVBStr in both layouts. Because Option
                    ' Strict is Off, each helper result is converted implicitly to the target
                    ' field's type at assignment. A type mismatch therefore shows up only at run
                    ' time, inside the Try, and not at compile time.
                    lvData.MpsPaySched = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPaySched)
                    lvData.MpsSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsSeqNo)
                    lvData.MpsPaySchedDesc = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPaySchedDesc)
                    lvData.MpsPayCycle = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayCycle)
                    lvData.MpsClass = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsClass)
                    ' Numbered source fields map one index lower into the zero-based array:
                    ' MpsPayroll_1 goes to MpsPayroll(0) and MpsPayroll_13 to MpsPayroll(12). The
                    ' same shift applies to every repeating group in both branches, with thirteen
                    ' entries in each group.
                    lvData.MpsPayroll(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_1)
                    lvData.MpsPayroll(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_2)
                    lvData.MpsPayroll(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_3)
                    lvData.MpsPayroll(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_4)
                    lvData.MpsPayroll(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_5)
                    lvData.MpsPayroll(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_6)
                    lvData.MpsPayroll(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_7)
                    lvData.MpsPayroll(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_8)
                    lvData.MpsPayroll(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_9)
                    lvData.MpsPayroll(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_10)
                    lvData.MpsPayroll(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_11)
                    lvData.MpsPayroll(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_12)
                    lvData.MpsPayroll(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayroll_13)
                    ' The thirteen deferral entries are text and use the same index shift as
                    ' MpsPayroll, so MpsPayDefer_7 lands in MpsPayDefer(6).
                    lvData.MpsPayDefer(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_1)
                    lvData.MpsPayDefer(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_2)
                    lvData.MpsPayDefer(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_3)
                    lvData.MpsPayDefer(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_4)
                    lvData.MpsPayDefer(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_5)
                    lvData.MpsPayDefer(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_6)
                    lvData.MpsPayDefer(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_7)
                    lvData.MpsPayDefer(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_8)
                    lvData.MpsPayDefer(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_9)
                    lvData.MpsPayDefer(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_10)
                    lvData.MpsPayDefer(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_11)
                    lvData.MpsPayDefer(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_12)
                    lvData.MpsPayDefer(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsPayDefer_13)
                    ' This is a single text value, not a group, and it is converted the same way
                    ' in both layouts.
                    lvData.MpsUseCycleForTax = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUseCycleForTax)
                    ' In this layout the three date groups and the audit date use
                    ' HPUnsignedNumToVBDate. The Else branch uses COMPToVBDate for the same
                    ' fields, so the date decoder depends on the layout, not on the field.
                    lvData.MpsDateStart(0) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_1)
                    lvData.MpsDateStart(1) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_2)
                    lvData.MpsDateStart(2) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_3)
                    lvData.MpsDateStart(3) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_4)
                    lvData.MpsDateStart(4) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_5)
                    lvData.MpsDateStart(5) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_6)
                    lvData.MpsDateStart(6) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_7)
                    lvData.MpsDateStart(7) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_8)
                    lvData.MpsDateStart(8) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_9)
                    lvData.MpsDateStart(9) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_10)
                    lvData.MpsDateStart(10) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_11)
                    lvData.MpsDateStart(11) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_12)
                    lvData.MpsDateStart(12) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateStart_13)
                    ' End dates use the same decoder and index shift as start dates. Slot n of
                    ' MpsDateStart, MpsDateEnd and MpsDatePaid all come from source fields with
                    ' suffix n+1; for example, slot 3 comes from the _4 fields.
                    lvData.MpsDateEnd(0) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_1)
                    lvData.MpsDateEnd(1) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_2)
                    lvData.MpsDateEnd(2) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_3)
                    lvData.MpsDateEnd(3) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_4)
                    lvData.MpsDateEnd(4) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_5)
                    lvData.MpsDateEnd(5) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_6)
                    lvData.MpsDateEnd(6) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_7)
                    lvData.MpsDateEnd(7) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_8)
                    lvData.MpsDateEnd(8) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_9)
                    lvData.MpsDateEnd(9) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_10)
                    lvData.MpsDateEnd(10) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_11)
                    lvData.MpsDateEnd(11) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_12)
                    lvData.MpsDateEnd(12) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDateEnd_13)
                    ' Paid dates follow the same pattern as start and end dates: thirteen slots
                    ' filled from _1 through _13.
                    lvData.MpsDatePaid(0) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_1)
                    lvData.MpsDatePaid(1) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_2)
                    lvData.MpsDatePaid(2) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_3)
                    lvData.MpsDatePaid(3) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_4)
                    lvData.MpsDatePaid(4) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_5)
                    lvData.MpsDatePaid(5) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_6)
                    lvData.MpsDatePaid(6) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_7)
                    lvData.MpsDatePaid(7) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_8)
                    lvData.MpsDatePaid(8) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_9)
                    lvData.MpsDatePaid(9) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_10)
                    lvData.MpsDatePaid(10) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_11)
                    lvData.MpsDatePaid(11) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_12)
                    lvData.MpsDatePaid(12) = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsDatePaid_13)
                    ' Days, hours and weeks all use QDBISignedNumToVar with the same second
                    ' argument, 2, for all 39 entries, so the three groups are decoded alike. The
                    ' Else branch passes 5 and 2 to COMP3ToVar for the same fields. Giving one
                    ' group different arguments would make it decode differently from the other
                    ' two.
                    lvData.MpsPayDays(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_1, 2)
                    lvData.MpsPayDays(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_2, 2)
                    lvData.MpsPayDays(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_3, 2)
                    lvData.MpsPayDays(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_4, 2)
                    lvData.MpsPayDays(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_5, 2)
                    lvData.MpsPayDays(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_6, 2)
                    lvData.MpsPayDays(6) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_7, 2)
                    lvData.MpsPayDays(7) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_8, 2)
                    lvData.MpsPayDays(8) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_9, 2)
                    lvData.MpsPayDays(9) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_10, 2)
                    lvData.MpsPayDays(10) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_11, 2)
                    lvData.MpsPayDays(11) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_12, 2)
                    lvData.MpsPayDays(12) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayDays_13, 2)
                    ' Hours use the same signed decoder and argument as days, so MpsPayHours_13
                    ' lands in MpsPayHours(12).
                    lvData.MpsPayHours(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_1, 2)
                    lvData.MpsPayHours(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_2, 2)
                    lvData.MpsPayHours(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_3, 2)
                    lvData.MpsPayHours(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_4, 2)
                    lvData.MpsPayHours(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_5, 2)
                    lvData.MpsPayHours(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_6, 2)
                    lvData.MpsPayHours(6) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_7, 2)
                    lvData.MpsPayHours(7) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_8, 2)
                    lvData.MpsPayHours(8) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_9, 2)
                    lvData.MpsPayHours(9) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_10, 2)
                    lvData.MpsPayHours(10) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_11, 2)
                    lvData.MpsPayHours(11) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_12, 2)
                    lvData.MpsPayHours(12) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayHours_13, 2)
                    ' Weeks complete the three numeric groups and use the same call shape as days
                    ' and hours.
                    lvData.MpsPayWeeks(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_1, 2)
                    lvData.MpsPayWeeks(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_2, 2)
                    lvData.MpsPayWeeks(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_3, 2)
                    lvData.MpsPayWeeks(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_4, 2)
                    lvData.MpsPayWeeks(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_5, 2)
                    lvData.MpsPayWeeks(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_6, 2)
                    lvData.MpsPayWeeks(6) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_7, 2)
                    lvData.MpsPayWeeks(7) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_8, 2)
                    lvData.MpsPayWeeks(8) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_9, 2)
                    lvData.MpsPayWeeks(9) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_10, 2)
                    lvData.MpsPayWeeks(10) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_11, 2)
                    lvData.MpsPayWeeks(11) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_12, 2)
                    lvData.MpsPayWeeks(12) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MpsPayWeeks_13, 2)
                    ' The thirteen user fields are text and use the same index shift as the other
                    ' groups.
                    lvData.MpsUserField(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_1)
                    lvData.MpsUserField(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_2)
                    lvData.MpsUserField(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_3)
                    lvData.MpsUserField(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_4)
                    lvData.MpsUserField(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_5)
                    lvData.MpsUserField(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_6)
                    lvData.MpsUserField(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_7)
                    lvData.MpsUserField(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_8)
                    lvData.MpsUserField(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_9)
                    lvData.MpsUserField(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_10)
                    lvData.MpsUserField(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_11)
                    lvData.MpsUserField(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_12)
                    lvData.MpsUserField(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsUserField_13)
                    ' The audit identifier is a single text field and is converted the same way in
                    ' both branches.
                    lvData.MpsAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsAuditId)
                    ' The audit date uses the same unsigned date decoder as the schedule dates in
                    ' this layout.
                    lvData.MpsAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MpsAuditDate)
                    ' Audit time is decoded as an unsigned number with argument 0. This differs
                    ' from the signed decoder with argument 2 that is used for days, hours and
                    ' weeks.
                    lvData.MpsAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.MpsAuditTime, 0)
                    ' MpsVdNo1 and MpsVdNo2 are two separate text fields, not an array, even
                    ' though their names end in digits. They are mapped by name, not by index.
                    lvData.MpsVdNo1 = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsVdNo1)
                    lvData.MpsVdNo2 = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsVdNo2)
                    ' This is the last field of this layout. Both branches fill the same set of
                    ' lvData members, so any new member needs a matching line in each branch, or
                    ' one layout will leave it unset.
                    lvData.MpsSTRSPayPeriod = QSSHPNET.HPStrToVBStr(sQDBIInt.MpsSTRSPayPeriod)
                Else
                    ' Any format other than QDBI lands here. The text is parsed into sHPInt, and
                    ' as in the first branch, this parse must run before the reads below.
                    sHPInt = sHPInt.FromString(str)
                    ' In this layout MpsDiNo is plain text, converted without the DeflateString
                    ' arguments used in the QDBI branch.
                    lvData.MpsDiNo = QSSHPNET.HPStrToVBStr(sHPInt.MpsDiNo)
                    ' The year is also plain text here, with no year-specific conversion or "XX"
                    ' argument.
                    lvData.MpsYrNo = QSSHPNET.HPStrToVBStr(sHPInt.MpsYrNo)
                    lvData.MpsPaySched = QSSHPNET.HPStrToVBStr(sHPInt.MpsPaySched)
                    lvData.MpsSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.MpsSeqNo)
                    lvData.MpsPaySchedDesc = QSSHPNET.HPStrToVBStr(sHPInt.MpsPaySchedDesc)
                    lvData.MpsPayCycle = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayCycle)
                    lvData.MpsClass = QSSHPNET.HPStrToVBStr(sHPInt.MpsClass)
                    ' The same index shift applies in this branch: MpsPayroll_5 goes to
                    ' MpsPayroll(4).
                    lvData.MpsPayroll(0) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_1)
                    lvData.MpsPayroll(1) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_2)
                    lvData.MpsPayroll(2) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_3)
                    lvData.MpsPayroll(3) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_4)
                    lvData.MpsPayroll(4) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_5)
                    lvData.MpsPayroll(5) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_6)
                    lvData.MpsPayroll(6) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_7)
                    lvData.MpsPayroll(7) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_8)
                    lvData.MpsPayroll(8) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_9)
                    lvData.MpsPayroll(9) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_10)
                    lvData.MpsPayroll(10) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_11)
                    lvData.MpsPayroll(11) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_12)
                    lvData.MpsPayroll(12) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayroll_13)
                    lvData.MpsPayDefer(0) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_1)
                    lvData.MpsPayDefer(1) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_2)
                    lvData.MpsPayDefer(2) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_3)
                    lvData.MpsPayDefer(3) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_4)
                    lvData.MpsPayDefer(4) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_5)
                    lvData.MpsPayDefer(5) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_6)
                    lvData.MpsPayDefer(6) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_7)
                    lvData.MpsPayDefer(7) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_8)
                    lvData.MpsPayDefer(8) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_9)
                    lvData.MpsPayDefer(9) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_10)
                    lvData.MpsPayDefer(10) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_11)
                    lvData.MpsPayDefer(11) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_12)
                    lvData.MpsPayDefer(12) = QSSHPNET.HPStrToVBStr(sHPInt.MpsPayDefer_13)
                    lvData.MpsUseCycleForTax = QSSHPNET.HPStrToVBStr(sHPInt.MpsUseCycleForTax)
                    ' Dates in this layout go through COMPToVBDate, one call per slot, for start,
                    ' end and paid dates alike.
                    lvData.MpsDateStart(0) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_1)
                    lvData.MpsDateStart(1) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_2)
                    lvData.MpsDateStart(2) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_3)
                    lvData.MpsDateStart(3) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_4)
                    lvData.MpsDateStart(4) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_5)
                    lvData.MpsDateStart(5) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_6)
                    lvData.MpsDateStart(6) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_7)
                    lvData.MpsDateStart(7) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_8)
                    lvData.MpsDateStart(8) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_9)
                    lvData.MpsDateStart(9) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_10)
                    lvData.MpsDateStart(10) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_11)
                    lvData.MpsDateStart(11) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_12)
                    lvData.MpsDateStart(12) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateStart_13)
                    lvData.MpsDateEnd(0) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_1)
                    lvData.MpsDateEnd(1) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_2)
                    lvData.MpsDateEnd(2) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_3)
                    lvData.MpsDateEnd(3) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_4)
                    lvData.MpsDateEnd(4) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_5)
                    lvData.MpsDateEnd(5) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_6)
                    lvData.MpsDateEnd(6) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_7)
                    lvData.MpsDateEnd(7) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_8)
                    lvData.MpsDateEnd(8) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_9)
                    lvData.MpsDateEnd(9) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_10)
                    lvData.MpsDateEnd(10) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_11)
                    lvData.MpsDateEnd(11) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_12)
                    lvData.MpsDateEnd(12) = QSSHPNET.COMPToVBDate(sHPInt.MpsDateEnd_13)
                    lvData.MpsDatePaid(0) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_1)
                    lvData.MpsDatePaid(1) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_2)
                    lvData.MpsDatePaid(2) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_3)
                    lvData.MpsDatePaid(3) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_4)
                    lvData.MpsDatePaid(4) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_5)
                    lvData.MpsDatePaid(5) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_6)
                    lvData.MpsDatePaid(6) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_7)
                    lvData.MpsDatePaid(7) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_8)
                    lvData.MpsDatePaid(8) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_9)
                    lvData.MpsDatePaid(9) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_10)
                    lvData.MpsDatePaid(10) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_11)
                    lvData.MpsDatePaid(11) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_12)
                    lvData.MpsDatePaid(12) = QSSHPNET.COMPToVBDate(sHPInt.MpsDatePaid_13)
                    ' Days, hours and weeks use COMP3ToVar with the arguments 5 and 2 for every
                    ' one of the 39 entries. These calls correspond to the QDBISignedNumToVar
                    ' calls in the QDBI branch.
                    lvData.MpsPayDays(0) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_1, 5, 2)
                    lvData.MpsPayDays(1) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_2, 5, 2)
                    lvData.MpsPayDays(2) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_3, 5, 2)
                    lvData.MpsPayDays(3) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_4, 5, 2)
                    lvData.MpsPayDays(4) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_5, 5, 2)
                    lvData.MpsPayDays(5) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_6, 5, 2)
                    lvData.MpsPayDays(6) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_7, 5, 2)
                    lvData.MpsPayDays(7) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_8, 5, 2)
                    lvData.MpsPayDays(8) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_9, 5, 2)
                    lvData.MpsPayDays(9) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_10, 5, 2)
                    lvData.MpsPayDays(10) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_11, 5, 2)
                    lvData.MpsPayDays(11) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_12, 5, 2)
                    lvData.MpsPayDays(12) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayDays_13, 5, 2)
                    lvData.MpsPayHours(0) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_1, 5, 2)
                    lvData.MpsPayHours(1) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_2, 5, 2)
                    lvData.MpsPayHours(2) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_3, 5, 2)
                    lvData.MpsPayHours(3) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_4, 5, 2)
                    lvData.MpsPayHours(4) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_5, 5, 2)
                    lvData.MpsPayHours(5) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_6, 5, 2)
                    lvData.MpsPayHours(6) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_7, 5, 2)
                    lvData.MpsPayHours(7) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_8, 5, 2)
                    lvData.MpsPayHours(8) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_9, 5, 2)
                    lvData.MpsPayHours(9) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_10, 5, 2)
                    lvData.MpsPayHours(10) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_11, 5, 2)
                    lvData.MpsPayHours(11) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_12, 5, 2)
                    lvData.MpsPayHours(12) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayHours_13, 5, 2)
                    lvData.MpsPayWeeks(0) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_1, 5, 2)
                    lvData.MpsPayWeeks(1) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_2, 5, 2)
                    lvData.MpsPayWeeks(2) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_3, 5, 2)
                    lvData.MpsPayWeeks(3) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_4, 5, 2)
                    lvData.MpsPayWeeks(4) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_5, 5, 2)
                    lvData.MpsPayWeeks(5) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_6, 5, 2)
                    lvData.MpsPayWeeks(6) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_7, 5, 2)
                    lvData.MpsPayWeeks(7) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_8, 5, 2)
                    lvData.MpsPayWeeks(8) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_9, 5, 2)
                    lvData.MpsPayWeeks(9) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_10, 5, 2)
                    lvData.MpsPayWeeks(10) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_11, 5, 2)
                    lvData.MpsPayWeeks(11) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_12, 5, 2)
                    lvData.MpsPayWeeks(12) = QSSHPNET.COMP3ToVar(sHPInt.MpsPayWeeks_13, 5, 2)
                    ' The user fields are text and fill slots 0 through 12 from source fields _1
                    ' through _13, as in the QDBI branch.
                    lvData.MpsUserField(0) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_1)
                    lvData.MpsUserField(1) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_2)
                    lvData.MpsUserField(2) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_3)
                    lvData.MpsUserField(3) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_4)
                    lvData.MpsUserField(4) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_5)
                    lvData.MpsUserField(5) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_6)
                    lvData.MpsUserField(6) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_7)
                    lvData.MpsUserField(7) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_8)
                    lvData.MpsUserField(8) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_9)
                    lvData.MpsUserField(9) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_10)
                    lvData.MpsUserField(10) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_11)
                    lvData.MpsUserField(11) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_12)
                    lvData.MpsUserField(12) = QSSHPNET.HPStrToVBStr(sHPInt.MpsUserField_13)
                    lvData.MpsAuditId = QSSHPNET.HPStrToVBStr(sHPInt.MpsAuditId)
                    ' The audit date and time use COMPToVBDate and COMPToVar with argument 0. They
                    ' correspond to the unsigned decoders used in the QDBI branch.
                    lvData.MpsAuditDate = QSSHPNET.COMPToVBDate(sHPInt.MpsAuditDate)
                    lvData.MpsAuditTime = QSSHPNET.COMPToVar(sHPInt.MpsAuditTime, 0)
                    lvData.MpsVdNo1 = QSSHPNET.HPStrToVBStr(sHPInt.MpsVdNo1)
                    lvData.MpsVdNo2 = QSSHPNET.HPStrToVBStr(sHPInt.MpsVdNo2)
                    ' After this line the result is complete for this layout, and control goes
                    ' straight to the Return.
                    lvData.MpsSTRSPayPeriod = QSSHPNET.HPStrToVBStr(sHPInt.MpsSTRSPayPeriod)
                End If
                ' The Return is inside the Try, so it is reached only when every conversion in the
                ' chosen branch succeeded. lvData is a local structure value, separate from the
                ' instance this method was called on.
                Return lvData
            Catch ex As Exception
                ' A modal message box is shown before rethrowing, so in an interactive session the
                ' exception does not reach the caller until the user dismisses it. The text
                ' combines the class and structure names with the original message and stack
                ' trace.
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_PAY_SCHEDULE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The exception is rethrown as an ApplicationException built only from the same
                ' text, so callers catch ApplicationException whatever the underlying cause. The
                ' original exception type and details appear only inside the message string.
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_PAY_SCHEDULE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

End Class
