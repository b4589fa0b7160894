' Turns one raw deduction-schedule record string into an M_DED_SCHEDULE value, choosing between
' two source layouts by a format name. The string is first split into fields by a layout helper:
' sQDBIInt for the QDBI layout, and sHPInt for every other value. Each parsed field is then
' converted with a QSSHPNET routine and copied into a newly built record, which is returned. Both
' branches fill the same target members in the same order, but they decode numbers, dates, the
' year and the division number with different routines, so the two layouts must be edited in step.
' Option Strict is off, so the converter results are assigned to the record's members without
' explicit casts. Any failure is shown in a message box and then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure M_DED_SCHEDULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new record built from str; DataFormatString only selects the decoding branch
        ''' and is not stored anywhere. The helper's own FromString does the splitting, so str must
        ''' match the layout that helper expects. Any error raised by the helper or a converter
        ''' reaches the Catch below. Because the parsed fields are kept in sQDBIInt or sHPInt rather
        ''' than in a local, each call replaces whatever that member held before.
        ''' </summary>
        Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_DED_SCHEDULE
            ' Everything below, including the array writes at indexes 0 to 12, runs inside this
            ' Try. An exception from any step therefore ends the method in the Catch instead of
            ' returning a partly filled record.
            Try
                ' The writes below reach index 12 of MdsPayroll, MdsPayrollFlag, MdsEmprFactor,
                ' MdsEmpeFactor and MdsUserField. The record this constructor returns must
                ' therefore hold arrays of at least 13 elements. A shorter or unallocated array
                ' makes the first such write throw, and the Catch turns that into an
                ' ApplicationException.
                Dim DedSchedMasterfileRec As New M_DED_SCHEDULE(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " and
                ' "QDBI" both take the QDBI branch. Every other value, including an empty string
                ' or a misspelling, takes the HP branch without raising an error.
                Select Case Trim(UCase(DataFormatString))

                    ' In the QDBI layout, factors come through QDBISignedNumToVar and the audit
                    ' stamp through the HPUnsignedNum routines, unlike the COMP-based decoding
                    ' used by the HP branch.
                    Case "QDBI"   'QDBI (teltanor database integer) format
                        ' The parse must run before any mapping line, since every assignment below
                        ' reads from sQDBIInt; the result replaces the member's previous contents.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Only the QDBI branch passes the division number through DeflateString,
                        ' with 2, "0" and True as its other arguments. The HP branch uses plain
                        ' HPStrToVBStr for the same field, so any change to how MdsDiNo is shaped
                        ' has to be made in both branches.
                        DedSchedMasterfileRec.MdsDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.MdsDiNo,
                                                                                                2, "0", True)
                        ' The year is decoded by QDBIYearToVBStr with "XX" as its second argument,
                        ' whereas the HP branch copies MdsYrNo as text with HPStrToVBStr.
                        DedSchedMasterfileRec.MdsYrNo =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.MdsYrNo, "XX")
                        ' Plain text fields go through HPStrToVBStr in both branches, so these
                        ' lines match their HP-branch counterparts except for the source helper
                        ' they read from.
                        DedSchedMasterfileRec.MdsDedSched = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsDedSched)
                        DedSchedMasterfileRec.MdsSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsSeqNo)
                        DedSchedMasterfileRec.MdsDedSchedDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsDedSchedDesc)
                        DedSchedMasterfileRec.MdsClass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsClass)
                        ' Source fields are numbered from 1 but the record's arrays from 0, so
                        ' each _n field lands at index n - 1. For example, MdsPayroll_7 is written
                        ' to MdsPayroll(6) and MdsPayroll_13 to MdsPayroll(12).
                        DedSchedMasterfileRec.MdsPayroll(0) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_1)
                        DedSchedMasterfileRec.MdsPayroll(1) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_2)
                        DedSchedMasterfileRec.MdsPayroll(2) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_3)
                        DedSchedMasterfileRec.MdsPayroll(3) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_4)
                        DedSchedMasterfileRec.MdsPayroll(4) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_5)
                        DedSchedMasterfileRec.MdsPayroll(5) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_6)
                        DedSchedMasterfileRec.MdsPayroll(6) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_7)
                        DedSchedMasterfileRec.MdsPayroll(7) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_8)
                        DedSchedMasterfileRec.MdsPayroll(8) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_9)
                        DedSchedMasterfileRec.MdsPayroll(9) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_10)
                        DedSchedMasterfileRec.MdsPayroll(10) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_11)
                        DedSchedMasterfileRec.MdsPayroll(11) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_12)
                        ' Index 12 is the last element written. A fourteenth entry would need a
                        ' matching line here and in the HP branch, plus room for index 13 in the
                        ' record's array.
                        DedSchedMasterfileRec.MdsPayroll(12) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayroll_13)
                        ' Payroll flags follow the same 1-to-0 index shift as the payroll entries,
                        ' so MdsPayrollFlag_n shares index n - 1 with MdsPayroll_n.
                        DedSchedMasterfileRec.MdsPayrollFlag(0) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_1)
                        DedSchedMasterfileRec.MdsPayrollFlag(1) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_2)
                        DedSchedMasterfileRec.MdsPayrollFlag(2) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_3)
                        DedSchedMasterfileRec.MdsPayrollFlag(3) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_4)
                        DedSchedMasterfileRec.MdsPayrollFlag(4) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_5)
                        DedSchedMasterfileRec.MdsPayrollFlag(5) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_6)
                        DedSchedMasterfileRec.MdsPayrollFlag(6) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_7)
                        DedSchedMasterfileRec.MdsPayrollFlag(7) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_8)
                        DedSchedMasterfileRec.MdsPayrollFlag(8) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_9)
                        DedSchedMasterfileRec.MdsPayrollFlag(9) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_10)
                        DedSchedMasterfileRec.MdsPayrollFlag(10) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_11)
                        DedSchedMasterfileRec.MdsPayrollFlag(11) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_12)
                        DedSchedMasterfileRec.MdsPayrollFlag(12) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsPayrollFlag_13)
                        ' Employer factors are decoded as signed numbers, and each of the thirteen
                        ' lines passes the same 2 as the second argument. A layout change for this
                        ' field therefore means editing every one of them.
                        DedSchedMasterfileRec.MdsEmprFactor(0) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_1, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(1) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_2, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(2) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_3, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(3) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_4, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(4) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(5) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_6, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(6) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_7, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(7) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_8, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(8) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_9, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(9) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_10, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(10) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_11, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(11) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_12, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(12) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmprFactor_13, 2)
                        ' Employee factors mirror the employer block line for line:
                        ' MdsEmpeFactor_n goes to MdsEmpeFactor(n - 1) through the same
                        ' signed-number routine and argument.
                        DedSchedMasterfileRec.MdsEmpeFactor(0) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_1, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(1) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_2, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(2) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_3, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(3) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_4, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(4) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(5) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_6, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(6) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_7, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(7) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_8, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(8) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_9, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(9) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_10, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(10) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_11, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(11) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_12, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(12) =
                            LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MdsEmpeFactor_13, 2)
                        ' Unlike the payroll entries and factors, the thirteen employer and
                        ' thirteen employee flags are separate scalar members rather than arrays.
                        ' They keep their 1-based names and are copied alternately, employer then
                        ' employee, with no index shift.
                        DedSchedMasterfileRec.MdsEmprFlag1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag1)
                        DedSchedMasterfileRec.MdsEmpeFlag1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag1)
                        DedSchedMasterfileRec.MdsEmprFlag2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag2)
                        DedSchedMasterfileRec.MdsEmpeFlag2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag2)
                        DedSchedMasterfileRec.MdsEmprFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag3)
                        DedSchedMasterfileRec.MdsEmpeFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag3)
                        DedSchedMasterfileRec.MdsEmprFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag4)
                        DedSchedMasterfileRec.MdsEmpeFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag4)
                        DedSchedMasterfileRec.MdsEmprFlag5 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag5)
                        DedSchedMasterfileRec.MdsEmpeFlag5 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag5)
                        DedSchedMasterfileRec.MdsEmprFlag6 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag6)
                        DedSchedMasterfileRec.MdsEmpeFlag6 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag6)
                        DedSchedMasterfileRec.MdsEmprFlag7 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag7)
                        DedSchedMasterfileRec.MdsEmpeFlag7 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag7)
                        DedSchedMasterfileRec.MdsEmprFlag8 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag8)
                        DedSchedMasterfileRec.MdsEmpeFlag8 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag8)
                        DedSchedMasterfileRec.MdsEmprFlag9 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag9)
                        DedSchedMasterfileRec.MdsEmpeFlag9 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag9)
                        DedSchedMasterfileRec.MdsEmprFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag10)
                        DedSchedMasterfileRec.MdsEmpeFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag10)
                        DedSchedMasterfileRec.MdsEmprFlag11 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag11)
                        DedSchedMasterfileRec.MdsEmpeFlag11 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag11)
                        DedSchedMasterfileRec.MdsEmprFlag12 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag12)
                        DedSchedMasterfileRec.MdsEmpeFlag12 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag12)
                        DedSchedMasterfileRec.MdsEmprFlag13 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmprFlag13)
                        DedSchedMasterfileRec.MdsEmpeFlag13 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsEmpeFlag13)
                        ' User fields return to the array form, running from MdsUserField_1 at
                        ' MdsUserField(0) to MdsUserField_13 at MdsUserField(12).
                        DedSchedMasterfileRec.MdsUserField(0) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_1)
                        DedSchedMasterfileRec.MdsUserField(1) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_2)
                        DedSchedMasterfileRec.MdsUserField(2) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_3)
                        DedSchedMasterfileRec.MdsUserField(3) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_4)
                        DedSchedMasterfileRec.MdsUserField(4) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_5)
                        DedSchedMasterfileRec.MdsUserField(5) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_6)
                        DedSchedMasterfileRec.MdsUserField(6) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_7)
                        DedSchedMasterfileRec.MdsUserField(7) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_8)
                        DedSchedMasterfileRec.MdsUserField(8) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_9)
                        DedSchedMasterfileRec.MdsUserField(9) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_10)
                        DedSchedMasterfileRec.MdsUserField(10) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_11)
                        DedSchedMasterfileRec.MdsUserField(11) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_12)
                        DedSchedMasterfileRec.MdsUserField(12) =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsUserField_13)
                        ' MdsRfu is copied as text like the other string fields; its content is
                        ' not inspected or validated here.
                        DedSchedMasterfileRec.MdsRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsRfu)
                        ' The audit id is copied as text; only the audit date and time that follow
                        ' use numeric decoders.
                        DedSchedMasterfileRec.MdsAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdsAuditId)
                        ' The audit date is read as an unsigned number and turned into a date by
                        ' HPUnsignedNumToVBDate. The HP branch reads the same member with
                        ' COMPToVBDate, so a change to date handling has to be made in both
                        ' places.
                        DedSchedMasterfileRec.MdsAuditDate =
                            LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MdsAuditDate)
                        ' The audit time is read as an unsigned number with 0 as the second
                        ' argument; the HP branch passes the same 0 to COMPToVar.
                        DedSchedMasterfileRec.MdsAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.MdsAuditTime, 0)

                    ' In the HP layout, factors are decoded by COMP3ToVar and the audit date and
                    ' time by COMPToVBDate and COMPToVar. Text fields use the same HPStrToVBStr
                    ' conversion as the QDBI branch.
                    Case Else   'HP format
                        'Parse out the fields from the filestring
                        sHPInt = sHPInt.FromString(str)

                        'Map all the fields into the structure
                        DedSchedMasterfileRec.MdsDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsDiNo)
                        ' Both the division number just above and this year are copied as plain
                        ' text, without the DeflateString or QDBIYearToVBStr handling that the
                        ' QDBI branch applies.
                        DedSchedMasterfileRec.MdsYrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsYrNo)
                        DedSchedMasterfileRec.MdsDedSched = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsDedSched)
                        DedSchedMasterfileRec.MdsSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsSeqNo)
                        DedSchedMasterfileRec.MdsDedSchedDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsDedSchedDesc)
                        DedSchedMasterfileRec.MdsClass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsClass)
                        ' The array lines must keep the same index mapping as the QDBI branch,
                        ' because callers receive one record type regardless of layout. A
                        ' mismatched index here would put a value in a different slot depending
                        ' only on the format name.
                        DedSchedMasterfileRec.MdsPayroll(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_1)
                        DedSchedMasterfileRec.MdsPayroll(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_2)
                        DedSchedMasterfileRec.MdsPayroll(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_3)
                        DedSchedMasterfileRec.MdsPayroll(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_4)
                        DedSchedMasterfileRec.MdsPayroll(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_5)
                        DedSchedMasterfileRec.MdsPayroll(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_6)
                        DedSchedMasterfileRec.MdsPayroll(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_7)
                        DedSchedMasterfileRec.MdsPayroll(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_8)
                        DedSchedMasterfileRec.MdsPayroll(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_9)
                        DedSchedMasterfileRec.MdsPayroll(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_10)
                        DedSchedMasterfileRec.MdsPayroll(10) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_11)
                        DedSchedMasterfileRec.MdsPayroll(11) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_12)
                        DedSchedMasterfileRec.MdsPayroll(12) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayroll_13)
                        ' Flags again shift from 1-based source names to 0-based indexes, so
                        ' MdsPayrollFlag_13 ends up in MdsPayrollFlag(12).
                        DedSchedMasterfileRec.MdsPayrollFlag(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_1)
                        DedSchedMasterfileRec.MdsPayrollFlag(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_2)
                        DedSchedMasterfileRec.MdsPayrollFlag(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_3)
                        DedSchedMasterfileRec.MdsPayrollFlag(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_4)
                        DedSchedMasterfileRec.MdsPayrollFlag(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_5)
                        DedSchedMasterfileRec.MdsPayrollFlag(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_6)
                        DedSchedMasterfileRec.MdsPayrollFlag(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_7)
                        DedSchedMasterfileRec.MdsPayrollFlag(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_8)
                        DedSchedMasterfileRec.MdsPayrollFlag(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_9)
                        DedSchedMasterfileRec.MdsPayrollFlag(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_10)
                        DedSchedMasterfileRec.MdsPayrollFlag(10) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_11)
                        DedSchedMasterfileRec.MdsPayrollFlag(11) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_12)
                        DedSchedMasterfileRec.MdsPayrollFlag(12) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsPayrollFlag_13)
                        ' Factors here are decoded by COMP3ToVar with 5 and 2 as its extra
                        ' arguments. These arguments are identical on all 26 employer and employee
                        ' factor lines, so a change to the factor layout means editing each one.
                        DedSchedMasterfileRec.MdsEmprFactor(0) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_1, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(1) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_2, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(2) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_3, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(3) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_4, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(4) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_5, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(5) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_6, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(6) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_7, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(7) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_8, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(8) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_9, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(9) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_10, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(10) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_11, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(11) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_12, 5, 2)
                        DedSchedMasterfileRec.MdsEmprFactor(12) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmprFactor_13, 5, 2)
                        ' Employee factors use exactly the same COMP3ToVar arguments as the
                        ' employer factors above, with MdsEmpeFactor_n going to index n - 1.
                        DedSchedMasterfileRec.MdsEmpeFactor(0) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_1, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(1) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_2, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(2) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_3, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(3) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_4, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(4) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_5, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(5) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_6, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(6) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_7, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(7) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_8, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(8) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_9, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(9) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_10, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(10) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_11, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(11) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_12, 5, 2)
                        DedSchedMasterfileRec.MdsEmpeFactor(12) = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MdsEmpeFactor_13, 5, 2)
                        ' Flags are copied in the same alternating employer/employee order as the
                        ' QDBI branch. The assignments are independent, so the order does not
                        ' change the result, but keeping it identical lets the two branches be
                        ' compared line by line.
                        DedSchedMasterfileRec.MdsEmprFlag1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag1)
                        DedSchedMasterfileRec.MdsEmpeFlag1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag1)
                        DedSchedMasterfileRec.MdsEmprFlag2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag2)
                        DedSchedMasterfileRec.MdsEmpeFlag2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag2)
                        DedSchedMasterfileRec.MdsEmprFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag3)
                        DedSchedMasterfileRec.MdsEmpeFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag3)
                        DedSchedMasterfileRec.MdsEmprFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag4)
                        DedSchedMasterfileRec.MdsEmpeFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag4)
                        DedSchedMasterfileRec.MdsEmprFlag5 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag5)
                        DedSchedMasterfileRec.MdsEmpeFlag5 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag5)
                        DedSchedMasterfileRec.MdsEmprFlag6 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag6)
                        DedSchedMasterfileRec.MdsEmpeFlag6 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag6)
                        DedSchedMasterfileRec.MdsEmprFlag7 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag7)
                        DedSchedMasterfileRec.MdsEmpeFlag7 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag7)
                        DedSchedMasterfileRec.MdsEmprFlag8 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag8)
                        DedSchedMasterfileRec.MdsEmpeFlag8 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag8)
                        DedSchedMasterfileRec.MdsEmprFlag9 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag9)
                        DedSchedMasterfileRec.MdsEmpeFlag9 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag9)
                        DedSchedMasterfileRec.MdsEmprFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag10)
                        DedSchedMasterfileRec.MdsEmpeFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag10)
                        DedSchedMasterfileRec.MdsEmprFlag11 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag11)
                        DedSchedMasterfileRec.MdsEmpeFlag11 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag11)
                        DedSchedMasterfileRec.MdsEmprFlag12 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag12)
                        DedSchedMasterfileRec.MdsEmpeFlag12 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag12)
                        DedSchedMasterfileRec.MdsEmprFlag13 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmprFlag13)
                        DedSchedMasterfileRec.MdsEmpeFlag13 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsEmpeFlag13)
                        ' User fields use the same _n to index n - 1 mapping as in the QDBI
                        ' branch.
                        DedSchedMasterfileRec.MdsUserField(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_1)
                        DedSchedMasterfileRec.MdsUserField(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_2)
                        DedSchedMasterfileRec.MdsUserField(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_3)
                        DedSchedMasterfileRec.MdsUserField(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_4)
                        DedSchedMasterfileRec.MdsUserField(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_5)
                        DedSchedMasterfileRec.MdsUserField(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_6)
                        DedSchedMasterfileRec.MdsUserField(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_7)
                        DedSchedMasterfileRec.MdsUserField(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_8)
                        DedSchedMasterfileRec.MdsUserField(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_9)
                        DedSchedMasterfileRec.MdsUserField(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_10)
                        DedSchedMasterfileRec.MdsUserField(10) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_11)
                        DedSchedMasterfileRec.MdsUserField(11) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_12)
                        DedSchedMasterfileRec.MdsUserField(12) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsUserField_13)
                        ' MdsRfu and the audit id are copied as text, exactly as in the QDBI
                        ' branch.
                        DedSchedMasterfileRec.MdsRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsRfu)
                        DedSchedMasterfileRec.MdsAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MdsAuditId)
                        ' The audit date is decoded by COMPToVBDate here, not by the
                        ' HPUnsignedNumToVBDate used for the QDBI layout.
                        DedSchedMasterfileRec.MdsAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.MdsAuditDate)
                        ' The audit time passes 0 as the second argument, the same value the QDBI
                        ' branch gives HPUnsignedNumToVar.
                        DedSchedMasterfileRec.MdsAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.MdsAuditTime, 0)
                End Select

                ' This line is reached only after every member has been assigned. A conversion
                ' failure part way through skips it, so a partial record is never returned.
                Return DedSchedMasterfileRec

            Catch ex As Exception
                ' MsgBox is modal, so the rethrow below waits until the message is dismissed. The
                ' text names the class and structure and includes the original message and stack
                ' trace.
                MsgBox(
                    "Error in Public FromString.  Class>PERPAY and structure>M_DED_SCHEDULE.  " _
                    & "message>" & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                ' The rethrown ApplicationException carries the original message and stack trace
                ' only as text and is built without an inner exception. Callers therefore see
                ' ApplicationException rather than the original exception type and cannot catch
                ' that type directly.
                Throw New ApplicationException(
                    "Error in Public FromString.  Class>PERPAY and structure>M_DED_SCHEDULE.  " _
                    & "message>" & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

    End Structure

End Class
