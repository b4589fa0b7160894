' Turns one raw deduction-history record string into a D_DED_HISTORY value, reading it in one of
' two layouts chosen by DataFormatString. The raw text is first parsed into an intermediate,
' sQDBIInt or sHPInt depending on the layout. Each member of that intermediate is then converted
' by a helper suited to that layout and copied into a fresh structure. Six-slot repeated groups
' arrive as members suffixed _1 to _6 and land at array indexes 0 to 5. Each call overwrites the
' intermediate it uses, and any failure is shown in a message box and rethrown as an
' ApplicationException. With Option Strict Off, narrowing from a helper's return type to a field's
' type happens implicitly at run time, so a type mismatch surfaces as an exception inside the Try
' rather than as a compile error.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.MasterfileDBI
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared

'''
''' Class containing the "PERPAY" masterfile information.
'''
Partial Public Class PERPAY

#Region " Structure declarations... "

    Partial Public Structure D_DED_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds structure from string.
        ''' </summary>
        ''' <param name="str">String to get structure information from.</param>
        ''' <param name="DataFormatString">Should be either "HP3000" or "QDBI" indicating format of string.</param>
        ''' <returns>Returns structure composed from data in string passed.</returns>
        ''' <remarks>When QDBI is specified with this function the selected masterfile to retrieve is returned.</remarks>
        Public Function FromString(str As String, DataFormatString As String) As D_DED_HISTORY
            ' The Try covers the intermediate parse as well as every conversion. A failure in any
            ' helper, or an array index past the end, lands in the same Catch, so no partly filled
            ' structure is ever returned.
            Try
                ' The result is built in a new local, and apart from the intermediate parse below
                ' nothing else is written. Every array below is written at indexes 0 to 5, so each
                ' must come out of this constructor with at least six elements; a shorter one
                ' throws and is reported through the Catch.
                Dim tmpDEDHist As D_DED_HISTORY = New D_DED_HISTORY(Nothing)
                ' Matching ignores case and surrounding spaces: " qdbi" becomes "QDBI" and takes
                ' the first branch. "HP3000", a misspelling such as "QBDI", or any other value
                ' falls to Case Else, so an unknown format raises no error and is read as the HP
                ' layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record replaces sQDBIInt, so the previous parse held there is
                        ' lost on every call. The repeated groups come back as separate members
                        ' suffixed _1 to _6 rather than as arrays.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only this branch passes PdhDiSsn through DeflateString with 2, "0" and
                        ' True, while the HP branch uses plain HPStrToVBStr. The two formats
                        ' therefore handle this field differently, and a change to its handling
                        ' must be weighed for each branch separately.
                        tmpDEDHist.PdhDiSsn = DeflateString(sQDBIInt.PdhDiSsn, 2, "0", True)
                        ' PdhSsn0 is never assigned in this branch, so a QDBI result keeps
                        ' whatever value the constructor gave it; only Case Else fills it.
                        tmpDEDHist.PdhSsn = HPUnsignedNumToVar(sQDBIInt.PdhSsn, 0)
                        tmpDEDHist.PdhWrNo = HPUnsignedNumToVar(sQDBIInt.PdhWrNo, 0)
                        ' The four dates use HPUnsignedNumToVBDate here but COMPToVBDate in the HP
                        ' branch, so any change to how a date field is read must be made in both
                        ' branches.
                        tmpDEDHist.PdhDatePaid = HPUnsignedNumToVBDate(sQDBIInt.PdhDatePaid)
                        tmpDEDHist.PdhDatePerStart = HPUnsignedNumToVBDate(sQDBIInt.PdhDatePerStart)
                        tmpDEDHist.PdhDatePerEnd = HPUnsignedNumToVBDate(sQDBIInt.PdhDatePerEnd)
                        tmpDEDHist.PdhDateChanged = HPUnsignedNumToVBDate(sQDBIInt.PdhDateChanged)
                        ' The audit time uses HPUnsignedNumToVar with 0 here, where the HP branch
                        ' uses COMPToVar with the same 0.
                        tmpDEDHist.PdhAuditTime = HPUnsignedNumToVar(sQDBIInt.PdhAuditTime, 0)
                        tmpDEDHist.PdhOperId = HPStrToVBStr(sQDBIInt.PdhOperId)
                        tmpDEDHist.PdhSeq = HPStrToVBStr(sQDBIInt.PdhSeq)
                        ' Each repeated group maps suffix n to index n minus 1: _1 becomes element
                        ' 0 and _6 becomes element 5. Adding a seventh slot would need a new
                        ' intermediate member, a larger array and an extra line in both branches.
                        tmpDEDHist.PdhDedSched(0) = HPStrToVBStr(sQDBIInt.PdhDedSched_1)
                        tmpDEDHist.PdhDedSched(1) = HPStrToVBStr(sQDBIInt.PdhDedSched_2)
                        tmpDEDHist.PdhDedSched(2) = HPStrToVBStr(sQDBIInt.PdhDedSched_3)
                        tmpDEDHist.PdhDedSched(3) = HPStrToVBStr(sQDBIInt.PdhDedSched_4)
                        tmpDEDHist.PdhDedSched(4) = HPStrToVBStr(sQDBIInt.PdhDedSched_5)
                        tmpDEDHist.PdhDedSched(5) = HPStrToVBStr(sQDBIInt.PdhDedSched_6)
                        tmpDEDHist.PdhDedCode(0) = HPUnsignedNumToVar(sQDBIInt.PdhDedCode_1, 0)
                        tmpDEDHist.PdhDedCode(1) = HPUnsignedNumToVar(sQDBIInt.PdhDedCode_2, 0)
                        tmpDEDHist.PdhDedCode(2) = HPUnsignedNumToVar(sQDBIInt.PdhDedCode_3, 0)
                        tmpDEDHist.PdhDedCode(3) = HPUnsignedNumToVar(sQDBIInt.PdhDedCode_4, 0)
                        tmpDEDHist.PdhDedCode(4) = HPUnsignedNumToVar(sQDBIInt.PdhDedCode_5, 0)
                        tmpDEDHist.PdhDedCode(5) = HPUnsignedNumToVar(sQDBIInt.PdhDedCode_6, 0)
                        ' Amount groups (employee, employer and balance) pass 2 to
                        ' QDBISignedNumToVar, and percentage groups pass 4. The HP branch passes
                        ' the same 2 and 4 as the last argument to COMP3ToVar, so keep these last
                        ' arguments equal between the branches when changing either.
                        tmpDEDHist.PdhEmpeAmt(0) = QDBISignedNumToVar(sQDBIInt.PdhEmpeAmt_1, 2)
                        tmpDEDHist.PdhEmpeAmt(1) = QDBISignedNumToVar(sQDBIInt.PdhEmpeAmt_2, 2)
                        tmpDEDHist.PdhEmpeAmt(2) = QDBISignedNumToVar(sQDBIInt.PdhEmpeAmt_3, 2)
                        tmpDEDHist.PdhEmpeAmt(3) = QDBISignedNumToVar(sQDBIInt.PdhEmpeAmt_4, 2)
                        tmpDEDHist.PdhEmpeAmt(4) = QDBISignedNumToVar(sQDBIInt.PdhEmpeAmt_5, 2)
                        tmpDEDHist.PdhEmpeAmt(5) = QDBISignedNumToVar(sQDBIInt.PdhEmpeAmt_6, 2)
                        tmpDEDHist.PdhEmprAmt(0) = QDBISignedNumToVar(sQDBIInt.PdhEmprAmt_1, 2)
                        tmpDEDHist.PdhEmprAmt(1) = QDBISignedNumToVar(sQDBIInt.PdhEmprAmt_2, 2)
                        tmpDEDHist.PdhEmprAmt(2) = QDBISignedNumToVar(sQDBIInt.PdhEmprAmt_3, 2)
                        tmpDEDHist.PdhEmprAmt(3) = QDBISignedNumToVar(sQDBIInt.PdhEmprAmt_4, 2)
                        tmpDEDHist.PdhEmprAmt(4) = QDBISignedNumToVar(sQDBIInt.PdhEmprAmt_5, 2)
                        tmpDEDHist.PdhEmprAmt(5) = QDBISignedNumToVar(sQDBIInt.PdhEmprAmt_6, 2)
                        ' The Rule, DecBal and FlagRfu fields come as six numbered scalar triples
                        ' rather than arrays, numbered 1 to 6 like the array suffixes. All are
                        ' copied as text through HPStrToVBStr, identically in both branches.
                        tmpDEDHist.PdhRule1 = HPStrToVBStr(sQDBIInt.PdhRule1)
                        tmpDEDHist.PdhDecBal1 = HPStrToVBStr(sQDBIInt.PdhDecBal1)
                        tmpDEDHist.PdhFlagRfu1 = HPStrToVBStr(sQDBIInt.PdhFlagRfu1)
                        tmpDEDHist.PdhRule2 = HPStrToVBStr(sQDBIInt.PdhRule2)
                        tmpDEDHist.PdhDecBal2 = HPStrToVBStr(sQDBIInt.PdhDecBal2)
                        tmpDEDHist.PdhFlagRfu2 = HPStrToVBStr(sQDBIInt.PdhFlagRfu2)
                        tmpDEDHist.PdhRule3 = HPStrToVBStr(sQDBIInt.PdhRule3)
                        tmpDEDHist.PdhDecBal3 = HPStrToVBStr(sQDBIInt.PdhDecBal3)
                        tmpDEDHist.PdhFlagRfu3 = HPStrToVBStr(sQDBIInt.PdhFlagRfu3)
                        tmpDEDHist.PdhRule4 = HPStrToVBStr(sQDBIInt.PdhRule4)
                        tmpDEDHist.PdhDecBal4 = HPStrToVBStr(sQDBIInt.PdhDecBal4)
                        tmpDEDHist.PdhFlagRfu4 = HPStrToVBStr(sQDBIInt.PdhFlagRfu4)
                        tmpDEDHist.PdhRule5 = HPStrToVBStr(sQDBIInt.PdhRule5)
                        tmpDEDHist.PdhDecBal5 = HPStrToVBStr(sQDBIInt.PdhDecBal5)
                        tmpDEDHist.PdhFlagRfu5 = HPStrToVBStr(sQDBIInt.PdhFlagRfu5)
                        tmpDEDHist.PdhRule6 = HPStrToVBStr(sQDBIInt.PdhRule6)
                        tmpDEDHist.PdhDecBal6 = HPStrToVBStr(sQDBIInt.PdhDecBal6)
                        tmpDEDHist.PdhFlagRfu6 = HPStrToVBStr(sQDBIInt.PdhFlagRfu6)
                        ' PdhSubj, like PdhDedCode, PdhSsn and PdhWrNo, goes through
                        ' HPUnsignedNumToVar with 0 in both branches. This differs from the
                        ' amounts and dates, which switch helpers between formats.
                        tmpDEDHist.PdhSubj(0) = HPUnsignedNumToVar(sQDBIInt.PdhSubj_1, 0)
                        tmpDEDHist.PdhSubj(1) = HPUnsignedNumToVar(sQDBIInt.PdhSubj_2, 0)
                        tmpDEDHist.PdhSubj(2) = HPUnsignedNumToVar(sQDBIInt.PdhSubj_3, 0)
                        tmpDEDHist.PdhSubj(3) = HPUnsignedNumToVar(sQDBIInt.PdhSubj_4, 0)
                        tmpDEDHist.PdhSubj(4) = HPUnsignedNumToVar(sQDBIInt.PdhSubj_5, 0)
                        tmpDEDHist.PdhSubj(5) = HPUnsignedNumToVar(sQDBIInt.PdhSubj_6, 0)
                        tmpDEDHist.PdhType(0) = HPStrToVBStr(sQDBIInt.PdhType_1)
                        tmpDEDHist.PdhType(1) = HPStrToVBStr(sQDBIInt.PdhType_2)
                        tmpDEDHist.PdhType(2) = HPStrToVBStr(sQDBIInt.PdhType_3)
                        tmpDEDHist.PdhType(3) = HPStrToVBStr(sQDBIInt.PdhType_4)
                        tmpDEDHist.PdhType(4) = HPStrToVBStr(sQDBIInt.PdhType_5)
                        tmpDEDHist.PdhType(5) = HPStrToVBStr(sQDBIInt.PdhType_6)
                        ' Balances follow the same amount rule as the employee and employer
                        ' amounts, with 2 as the last argument.
                        tmpDEDHist.PdhBalAmt(0) = QDBISignedNumToVar(sQDBIInt.PdhBalAmt_1, 2)
                        tmpDEDHist.PdhBalAmt(1) = QDBISignedNumToVar(sQDBIInt.PdhBalAmt_2, 2)
                        tmpDEDHist.PdhBalAmt(2) = QDBISignedNumToVar(sQDBIInt.PdhBalAmt_3, 2)
                        tmpDEDHist.PdhBalAmt(3) = QDBISignedNumToVar(sQDBIInt.PdhBalAmt_4, 2)
                        tmpDEDHist.PdhBalAmt(4) = QDBISignedNumToVar(sQDBIInt.PdhBalAmt_5, 2)
                        tmpDEDHist.PdhBalAmt(5) = QDBISignedNumToVar(sQDBIInt.PdhBalAmt_6, 2)
                        ' All twelve percentage slots, employee and employer alike, pass 4 here,
                        ' against 2 for the amounts.
                        tmpDEDHist.PdhEmpePct(0) = QDBISignedNumToVar(sQDBIInt.PdhEmpePct_1, 4)
                        tmpDEDHist.PdhEmpePct(1) = QDBISignedNumToVar(sQDBIInt.PdhEmpePct_2, 4)
                        tmpDEDHist.PdhEmpePct(2) = QDBISignedNumToVar(sQDBIInt.PdhEmpePct_3, 4)
                        tmpDEDHist.PdhEmpePct(3) = QDBISignedNumToVar(sQDBIInt.PdhEmpePct_4, 4)
                        tmpDEDHist.PdhEmpePct(4) = QDBISignedNumToVar(sQDBIInt.PdhEmpePct_5, 4)
                        tmpDEDHist.PdhEmpePct(5) = QDBISignedNumToVar(sQDBIInt.PdhEmpePct_6, 4)
                        tmpDEDHist.PdhEmprPct(0) = QDBISignedNumToVar(sQDBIInt.PdhEmprPct_1, 4)
                        tmpDEDHist.PdhEmprPct(1) = QDBISignedNumToVar(sQDBIInt.PdhEmprPct_2, 4)
                        tmpDEDHist.PdhEmprPct(2) = QDBISignedNumToVar(sQDBIInt.PdhEmprPct_3, 4)
                        tmpDEDHist.PdhEmprPct(3) = QDBISignedNumToVar(sQDBIInt.PdhEmprPct_4, 4)
                        tmpDEDHist.PdhEmprPct(4) = QDBISignedNumToVar(sQDBIInt.PdhEmprPct_5, 4)
                        tmpDEDHist.PdhEmprPct(5) = QDBISignedNumToVar(sQDBIInt.PdhEmprPct_6, 4)

                    ' The fallback branch handles "HP3000" and every other string by parsing
                    ' through sHPInt instead. It sets the same fields as the QDBI branch plus
                    ' PdhSsn0.
                    Case Else
                        ' As with the QDBI parse, the result replaces sHPInt on each call, so only
                        ' the latest record's intermediate remains.
                        sHPInt = sHPInt.FromString(str)
                        ' Here PdhDiSsn is copied through HPStrToVBStr without the DeflateString
                        ' step the QDBI branch applies.
                        tmpDEDHist.PdhDiSsn = HPStrToVBStr(sHPInt.PdhDiSsn)
                        tmpDEDHist.PdhSsn0 = HPUnsignedNumToVar(sHPInt.PdhSsn0, 0)
                        tmpDEDHist.PdhSsn = HPUnsignedNumToVar(sHPInt.PdhSsn, 0)
                        tmpDEDHist.PdhWrNo = HPUnsignedNumToVar(sHPInt.PdhWrNo, 0)
                        ' Dates go through COMPToVBDate and, below, the audit time through
                        ' COMPToVar, where the QDBI branch uses the HPUnsigned helpers for the
                        ' same fields.
                        tmpDEDHist.PdhDatePaid = COMPToVBDate(sHPInt.PdhDatePaid)
                        tmpDEDHist.PdhDatePerStart = COMPToVBDate(sHPInt.PdhDatePerStart)
                        tmpDEDHist.PdhDatePerEnd = COMPToVBDate(sHPInt.PdhDatePerEnd)
                        tmpDEDHist.PdhDateChanged = COMPToVBDate(sHPInt.PdhDateChanged)
                        tmpDEDHist.PdhAuditTime = COMPToVar(sHPInt.PdhAuditTime, 0)
                        tmpDEDHist.PdhOperId = HPStrToVBStr(sHPInt.PdhOperId)
                        tmpDEDHist.PdhSeq = HPStrToVBStr(sHPInt.PdhSeq)
                        tmpDEDHist.PdhDedSched(0) = HPStrToVBStr(sHPInt.PdhDedSched_1)
                        tmpDEDHist.PdhDedSched(1) = HPStrToVBStr(sHPInt.PdhDedSched_2)
                        tmpDEDHist.PdhDedSched(2) = HPStrToVBStr(sHPInt.PdhDedSched_3)
                        tmpDEDHist.PdhDedSched(3) = HPStrToVBStr(sHPInt.PdhDedSched_4)
                        tmpDEDHist.PdhDedSched(4) = HPStrToVBStr(sHPInt.PdhDedSched_5)
                        tmpDEDHist.PdhDedSched(5) = HPStrToVBStr(sHPInt.PdhDedSched_6)
                        tmpDEDHist.PdhDedCode(0) = HPUnsignedNumToVar(sHPInt.PdhDedCode_1, 0)
                        tmpDEDHist.PdhDedCode(1) = HPUnsignedNumToVar(sHPInt.PdhDedCode_2, 0)
                        tmpDEDHist.PdhDedCode(2) = HPUnsignedNumToVar(sHPInt.PdhDedCode_3, 0)
                        tmpDEDHist.PdhDedCode(3) = HPUnsignedNumToVar(sHPInt.PdhDedCode_4, 0)
                        tmpDEDHist.PdhDedCode(4) = HPUnsignedNumToVar(sHPInt.PdhDedCode_5, 0)
                        tmpDEDHist.PdhDedCode(5) = HPUnsignedNumToVar(sHPInt.PdhDedCode_6, 0)
                        ' COMP3ToVar takes two numbers: 5 then 2 for the amounts here and at the
                        ' balances, and 3 then 4 for the percentages. The QDBI helper takes only
                        ' the second of each pair, so the first number exists only in this
                        ' layout's conversion.
                        tmpDEDHist.PdhEmpeAmt(0) = COMP3ToVar(sHPInt.PdhEmpeAmt_1, 5, 2)
                        tmpDEDHist.PdhEmpeAmt(1) = COMP3ToVar(sHPInt.PdhEmpeAmt_2, 5, 2)
                        tmpDEDHist.PdhEmpeAmt(2) = COMP3ToVar(sHPInt.PdhEmpeAmt_3, 5, 2)
                        tmpDEDHist.PdhEmpeAmt(3) = COMP3ToVar(sHPInt.PdhEmpeAmt_4, 5, 2)
                        tmpDEDHist.PdhEmpeAmt(4) = COMP3ToVar(sHPInt.PdhEmpeAmt_5, 5, 2)
                        tmpDEDHist.PdhEmpeAmt(5) = COMP3ToVar(sHPInt.PdhEmpeAmt_6, 5, 2)
                        tmpDEDHist.PdhEmprAmt(0) = COMP3ToVar(sHPInt.PdhEmprAmt_1, 5, 2)
                        tmpDEDHist.PdhEmprAmt(1) = COMP3ToVar(sHPInt.PdhEmprAmt_2, 5, 2)
                        tmpDEDHist.PdhEmprAmt(2) = COMP3ToVar(sHPInt.PdhEmprAmt_3, 5, 2)
                        tmpDEDHist.PdhEmprAmt(3) = COMP3ToVar(sHPInt.PdhEmprAmt_4, 5, 2)
                        tmpDEDHist.PdhEmprAmt(4) = COMP3ToVar(sHPInt.PdhEmprAmt_5, 5, 2)
                        tmpDEDHist.PdhEmprAmt(5) = COMP3ToVar(sHPInt.PdhEmprAmt_6, 5, 2)
                        tmpDEDHist.PdhRule1 = HPStrToVBStr(sHPInt.PdhRule1)
                        tmpDEDHist.PdhDecBal1 = HPStrToVBStr(sHPInt.PdhDecBal1)
                        tmpDEDHist.PdhFlagRfu1 = HPStrToVBStr(sHPInt.PdhFlagRfu1)
                        tmpDEDHist.PdhRule2 = HPStrToVBStr(sHPInt.PdhRule2)
                        tmpDEDHist.PdhDecBal2 = HPStrToVBStr(sHPInt.PdhDecBal2)
                        tmpDEDHist.PdhFlagRfu2 = HPStrToVBStr(sHPInt.PdhFlagRfu2)
                        tmpDEDHist.PdhRule3 = HPStrToVBStr(sHPInt.PdhRule3)
                        tmpDEDHist.PdhDecBal3 = HPStrToVBStr(sHPInt.PdhDecBal3)
                        tmpDEDHist.PdhFlagRfu3 = HPStrToVBStr(sHPInt.PdhFlagRfu3)
                        tmpDEDHist.PdhRule4 = HPStrToVBStr(sHPInt.PdhRule4)
                        tmpDEDHist.PdhDecBal4 = HPStrToVBStr(sHPInt.PdhDecBal4)
                        tmpDEDHist.PdhFlagRfu4 = HPStrToVBStr(sHPInt.PdhFlagRfu4)
                        tmpDEDHist.PdhRule5 = HPStrToVBStr(sHPInt.PdhRule5)
                        tmpDEDHist.PdhDecBal5 = HPStrToVBStr(sHPInt.PdhDecBal5)
                        tmpDEDHist.PdhFlagRfu5 = HPStrToVBStr(sHPInt.PdhFlagRfu5)
                        tmpDEDHist.PdhRule6 = HPStrToVBStr(sHPInt.PdhRule6)
                        tmpDEDHist.PdhDecBal6 = HPStrToVBStr(sHPInt.PdhDecBal6)
                        tmpDEDHist.PdhFlagRfu6 = HPStrToVBStr(sHPInt.PdhFlagRfu6)
                        tmpDEDHist.PdhSubj(0) = HPUnsignedNumToVar(sHPInt.PdhSubj_1, 0)
                        tmpDEDHist.PdhSubj(1) = HPUnsignedNumToVar(sHPInt.PdhSubj_2, 0)
                        tmpDEDHist.PdhSubj(2) = HPUnsignedNumToVar(sHPInt.PdhSubj_3, 0)
                        tmpDEDHist.PdhSubj(3) = HPUnsignedNumToVar(sHPInt.PdhSubj_4, 0)
                        tmpDEDHist.PdhSubj(4) = HPUnsignedNumToVar(sHPInt.PdhSubj_5, 0)
                        tmpDEDHist.PdhSubj(5) = HPUnsignedNumToVar(sHPInt.PdhSubj_6, 0)
                        tmpDEDHist.PdhType(0) = HPStrToVBStr(sHPInt.PdhType_1)
                        tmpDEDHist.PdhType(1) = HPStrToVBStr(sHPInt.PdhType_2)
                        tmpDEDHist.PdhType(2) = HPStrToVBStr(sHPInt.PdhType_3)
                        tmpDEDHist.PdhType(3) = HPStrToVBStr(sHPInt.PdhType_4)
                        tmpDEDHist.PdhType(4) = HPStrToVBStr(sHPInt.PdhType_5)
                        tmpDEDHist.PdhType(5) = HPStrToVBStr(sHPInt.PdhType_6)
                        tmpDEDHist.PdhBalAmt(0) = COMP3ToVar(sHPInt.PdhBalAmt_1, 5, 2)
                        tmpDEDHist.PdhBalAmt(1) = COMP3ToVar(sHPInt.PdhBalAmt_2, 5, 2)
                        tmpDEDHist.PdhBalAmt(2) = COMP3ToVar(sHPInt.PdhBalAmt_3, 5, 2)
                        tmpDEDHist.PdhBalAmt(3) = COMP3ToVar(sHPInt.PdhBalAmt_4, 5, 2)
                        tmpDEDHist.PdhBalAmt(4) = COMP3ToVar(sHPInt.PdhBalAmt_5, 5, 2)
                        tmpDEDHist.PdhBalAmt(5) = COMP3ToVar(sHPInt.PdhBalAmt_6, 5, 2)
                        ' All twelve percentage slots use 3 and 4, while the amount and balance
                        ' slots above use 5 and 2. Editing one slot's numbers without the others
                        ' would read that slot differently from its siblings.
                        tmpDEDHist.PdhEmpePct(0) = COMP3ToVar(sHPInt.PdhEmpePct_1, 3, 4)
                        tmpDEDHist.PdhEmpePct(1) = COMP3ToVar(sHPInt.PdhEmpePct_2, 3, 4)
                        tmpDEDHist.PdhEmpePct(2) = COMP3ToVar(sHPInt.PdhEmpePct_3, 3, 4)
                        tmpDEDHist.PdhEmpePct(3) = COMP3ToVar(sHPInt.PdhEmpePct_4, 3, 4)
                        tmpDEDHist.PdhEmpePct(4) = COMP3ToVar(sHPInt.PdhEmpePct_5, 3, 4)
                        tmpDEDHist.PdhEmpePct(5) = COMP3ToVar(sHPInt.PdhEmpePct_6, 3, 4)
                        tmpDEDHist.PdhEmprPct(0) = COMP3ToVar(sHPInt.PdhEmprPct_1, 3, 4)
                        tmpDEDHist.PdhEmprPct(1) = COMP3ToVar(sHPInt.PdhEmprPct_2, 3, 4)
                        tmpDEDHist.PdhEmprPct(2) = COMP3ToVar(sHPInt.PdhEmprPct_3, 3, 4)
                        tmpDEDHist.PdhEmprPct(3) = COMP3ToVar(sHPInt.PdhEmprPct_4, 3, 4)
                        tmpDEDHist.PdhEmprPct(4) = COMP3ToVar(sHPInt.PdhEmprPct_5, 3, 4)
                        tmpDEDHist.PdhEmprPct(5) = COMP3ToVar(sHPInt.PdhEmprPct_6, 3, 4)
                End Select
                ' Assigning to the function name sets the return value. This line is reached only
                ' if the parse and every conversion above succeeded.
                FromString = tmpDEDHist

            Catch ex As Exception
                ' The message box blocks until it is dismissed, so the caller receives the
                ' rethrown exception only afterwards. Its text names the class and structure and
                ' adds the original message and stack trace, so the source of the failure is
                ' visible.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original exception is not attached as InnerException, so its message and
                ' stack trace survive only as text in the new message. A caller handling any
                ' failure from this method must catch ApplicationException.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function

    End Structure

#End Region

End Class
