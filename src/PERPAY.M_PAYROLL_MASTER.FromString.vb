Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Structure M_PAYROLL_MASTER
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Builds a payroll master record from one stored record string for IMasterfileRetriever.
        ''' DataFormatString picks the layout: "QDBI" selects the compact format and anything else
        ''' selects the older layout. The instance's own record fields are not changed; the result
        ''' is a new record. On any failure it shows a message box and throws ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_PAYROLL_MASTER
            Try

                ' Every field below is assigned onto this fresh record. Any field a branch does
                ' not assign keeps whatever this constructor gives it. The compact branch never
                ' sets PpmSsn0, PpmMStat6, PpmExempt6 or PpmSpecRule6. The older branch never sets
                ' PpmCtdRfu2.
                Dim X As New M_PAYROLL_MASTER(Nothing)

                ' Case and surrounding spaces are ignored, so " qdbi " selects the compact format.
                ' Every other value, including an empty one or a misspelt name, silently falls to
                ' the older mainframe layout in Case Else rather than raising an error.
                Select Case Trim(UCase(DataFormatString))
                    ' The match is exact once spaces at both ends are removed and letters are
                    ' upper-cased. "QDBI", "qdbi" and " Qdbi " all land here, while "QDBI2", "Q
                    ' DBI" or "QDBI." keep their extra characters and go to Case Else. No other
                    ' format name is recognised by this Select.
                    Case "QDBI"
                        ' sQDBIInt is not declared in this method, so the parsed layout replaces
                        ' the member's previous contents and stays there after the call returns,
                        ' even though the record itself is built in X. The whole string is parsed
                        ' before any field is copied, so a parse failure goes straight to the
                        ' Catch.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' With over the local variable X writes into X itself, not into a
                        ' temporary copy, which matters because M_PAYROLL_MASTER is a structure.
                        ' Each source field below is first made into a String with New String
                        ' before a QSSHPNET reader converts it. No statement in this block
                        ' branches on a decoded value, so every listed field is converted on every
                        ' call, whatever the others contain.
                        With X
                            ' Only the compact format passes PpmDiSsn through DeflateString with
                            ' these arguments. The older branch copies it as plain text, so code
                            ' that compares this field across the two formats cannot assume both
                            ' give it the same form.
                            .PpmDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.PpmDiSsn), 2, "0", True)
                            ' There is no PpmSsn0 in the compact layout, so only PpmSsn is filled
                            ' here.
                            .PpmSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmSsn), 0)
                            ' Dates in the compact format are read with HPUnsignedNumToVBDate; the
                            ' older layout uses COMPToVBDate for the same fields. A date field
                            ' added to one branch needs the matching reader in the other.
                            .PpmAuditDate(0) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmAuditDate_1))
                            ' No single field has its own Try, so if the date reader throws for
                            ' any one of the five audit slots, the whole record is abandoned in
                            ' the Catch. That one date is not simply left unset.
                            .PpmAuditDate(1) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmAuditDate_2))
                            ' PpmAuditDate and PpmAuditTime are filled by separate statements that
                            ' share only their index. The date at index 2, from source field _3,
                            ' belongs with the time at index 2 purely by position.
                            .PpmAuditDate(2) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmAuditDate_3))
                            .PpmAuditDate(3) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmAuditDate_4))
                            ' Index 4 is the highest audit slot written, so PpmAuditDate needs at
                            ' least five entries; with fewer, this line raises an index error and
                            ' the call ends in the Catch.
                            .PpmAuditDate(4) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmAuditDate_5))
                            ' Only the first audit-id slot is filled, even though five audit dates
                            ' and five audit times are read.
                            .PpmAuditId(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAuditId_1))
                            ' PpmAtaxFlag has six slots, one more than the other per-tax arrays,
                            ' so index 5 is filled from the _6 field. Source fields are numbered
                            ' from 1 and the array from 0, so field _n always goes to index n-1.
                            .PpmAtaxFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxFlag_1))
                            ' The six tax flags are plain text copies with no check against
                            ' allowed values, so whatever HPStrToVBStr returns for a source flag
                            ' is what the record holds.
                            .PpmAtaxFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxFlag_2))
                            .PpmAtaxFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxFlag_3))
                            .PpmAtaxFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxFlag_4))
                            .PpmAtaxFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxFlag_5))
                            ' Index 5 has no partner in PpmAtaxAmt or PpmAtaxDs, which both stop
                            ' at index 4 in this method, so the sixth tax flag never gets a
                            ' matching amount or description from either layout.
                            .PpmAtaxFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxFlag_6))
                            ' PpmAccruePayrollFlag here and PpmAccruePayroll further down are
                            ' distinct fields, each copied as text from its own source field, so
                            ' changing how one is read leaves the other untouched.
                            .PpmAccruePayrollFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAccruePayrollFlag))
                            .PpmAccrueFinalCheck = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAccrueFinalCheck))
                            .PpmSecRsNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSecRsNo))
                            ' PpmPriUnitCode and PpmSecUnitCode are filled by the same call from
                            ' separate source fields; nothing here compares them or requires them
                            ' to differ.
                            .PpmPriUnitCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmPriUnitCode))
                            .PpmSecUnitCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSecUnitCode))
                            ' Audit times use HPUnsignedNumToVar with 0, the same reader and
                            ' argument as PpmSsn, PpmPcNo and the other whole-number fields of
                            ' this layout, not the signed reader used for amounts.
                            .PpmAuditTime(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmAuditTime_1), 0)
                            .PpmAuditTime(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmAuditTime_2), 0)
                            .PpmAuditTime(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmAuditTime_3), 0)
                            .PpmAuditTime(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmAuditTime_4), 0)
                            ' All five audit times are read on every call; no count or flag in the
                            ' record limits how many audit entries are decoded.
                            .PpmAuditTime(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmAuditTime_5), 0)
                            ' The compact layout carries five marital-status entries. The older
                            ' layout has a sixth, which is stored in the separate scalar
                            ' PpmMStat6, not in this array.
                            .PpmMStat(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmMStat_1))
                            ' The five status entries are text, so a blank status is stored as
                            ' HPStrToVBStr returns it rather than being replaced with a default.
                            .PpmMStat(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmMStat_2))
                            .PpmMStat(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmMStat_3))
                            .PpmMStat(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmMStat_4))
                            .PpmMStat(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmMStat_5))
                            .PpmExem(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExem_1), 0)
                            .PpmExem(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExem_2), 0)
                            .PpmExem(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExem_3), 0)
                            .PpmExem(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExem_4), 0)
                            .PpmExem(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExem_5), 0)
                            ' PpmExemA is a separate five-entry array, filled entry for entry by
                            ' the same call as PpmExem above; the method never combines or
                            ' compares the two.
                            .PpmExemA(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExemA_1), 0)
                            .PpmExemA(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExemA_2), 0)
                            .PpmExemA(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExemA_3), 0)
                            .PpmExemA(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExemA_4), 0)
                            .PpmExemA(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmExemA_5), 0)
                            ' Tax codes stay text, so a code made only of digits is still stored
                            ' as a string and not converted to a number.
                            .PpmTaxCc(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTaxCc_1))
                            .PpmTaxCc(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTaxCc_2))
                            .PpmTaxCc(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTaxCc_3))
                            .PpmTaxCc(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTaxCc_4))
                            .PpmTaxCc(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTaxCc_5))
                            ' PpmExempt holds text flags and is a different array from the numeric
                            ' PpmExem above, although the two names differ by only one letter.
                            .PpmExempt(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmExempt_1))
                            .PpmExempt(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmExempt_2))
                            .PpmExempt(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmExempt_3))
                            .PpmExempt(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmExempt_4))
                            .PpmExempt(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmExempt_5))
                            ' Rule n is filled from source field n+1, the same numbering
                            ' PpmSpecAmt uses just below, which is what keeps a special rule and
                            ' its amount at the same index.
                            .PpmSpecRule(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSpecRule_1))
                            .PpmSpecRule(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSpecRule_2))
                            .PpmSpecRule(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSpecRule_3))
                            .PpmSpecRule(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSpecRule_4))
                            .PpmSpecRule(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSpecRule_5))
                            ' Signed amounts in the compact format come through
                            ' QDBISignedNumToVar, while the older branch uses COMP3ToVar. The last
                            ' argument is the same for each field in both branches: 2 for amounts,
                            ' 6 for PpmRetRate, 0 for the whole-number fields. Keep the pair
                            ' matched when changing one, so a record gives the same value
                            ' whichever format it was stored in.
                            .PpmSpecAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmSpecAmt_1), 2)
                            ' All five special amounts share one call shape. An edit to the
                            ' arguments on one of these lines applies equally to the other four
                            ' and to their five partners in the older branch.
                            .PpmSpecAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmSpecAmt_2), 2)
                            .PpmSpecAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmSpecAmt_3), 2)
                            .PpmSpecAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmSpecAmt_4), 2)
                            .PpmSpecAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmSpecAmt_5), 2)
                            ' PpmAtaxAmt holds five entries read from source fields _1 to _5. Each
                            ' amount is converted on its own, with no check against its tax flag.
                            .PpmAtaxAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmAtaxAmt_1), 2)
                            .PpmAtaxAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmAtaxAmt_2), 2)
                            .PpmAtaxAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmAtaxAmt_3), 2)
                            .PpmAtaxAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmAtaxAmt_4), 2)
                            .PpmAtaxAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmAtaxAmt_5), 2)
                            ' PpmAtaxDs is copied as text and indexed like PpmAtaxAmt, so index n
                            ' of both arrays comes from source fields numbered n+1 of the same
                            ' layout.
                            .PpmAtaxDs(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxDs_1))
                            .PpmAtaxDs(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxDs_2))
                            .PpmAtaxDs(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxDs_3))
                            .PpmAtaxDs(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxDs_4))
                            .PpmAtaxDs(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAtaxDs_5))
                            ' Each single code or flag from PpmSubCode to PpmSmfStatus is one text
                            ' copy with no check against a list of known codes, so an unexpected
                            ' code is stored exactly as read. The older branch treats the same
                            ' fields identically.
                            .PpmSubCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSubCode))
                            .PpmSuiCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSuiCode))
                            .PpmDpoFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmDpoFlag))
                            .PpmPaySchedule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmPaySchedule))
                            .PpmStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmStaDedProfile))
                            .PpmBankHoldFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmBankHoldFlag))
                            .PpmBankRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmBankRfu))
                            .PpmPendRet = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmPendRet))
                            .PpmSmfStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmSmfStatus))
                            ' Bank routing and account numbers are read as text in both formats
                            ' and not as numbers, so leading zeros that come through HPStrToVBStr
                            ' are kept.
                            .PpmApdPrenoteDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmApdPrenoteDate))
                            ' PpmApdPrenoteDate just above is the one value in the bank group read
                            ' with a date reader. It is also the only one whose reader differs
                            ' between branches; the transaction type and the numbers from here
                            ' down are text in both.
                            .PpmBankTrType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmBankTrType))
                            .PpmBankAbaNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmBankAbaNo))
                            .PpmBankAcctNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmBankAcctNo))
                            .PpmCuAcctNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmCuAcctNo))
                            ' The two check sort keys are text, so any ordering built on them is
                            ' string order; for example "10" comes before "9".
                            .PpmCheckSort1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmCheckSort1))
                            .PpmCheckSort2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmCheckSort2))
                            ' PpmPcNo is read as an unsigned whole number with 0, through the
                            ' identical call in both branches.
                            .PpmPcNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmPcNo), 0)
                            .PpmEicMethod = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmEicMethod))
                            .PpmAccruePayroll = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmAccruePayroll))
                            .PpmControlGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmControlGroup))
                            ' PpmRetSystem is the only unsigned whole number among the retirement
                            ' fields from here to PpmRetMemberId. PpmRsAc, PpmRsGroup and
                            ' PpmRetMemberId stay text, and PpmRetRate is read as a signed number.
                            .PpmRetSystem = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmRetSystem), 0)
                            .PpmRsAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmRsAc))
                            .PpmRsGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmRsGroup))
                            ' The rate passes 6 where the amounts pass 2; the older branch passes
                            ' 6 for this field as well.
                            .PpmRetRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmRetRate), 6)
                            .PpmRetMemberId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmRetMemberId))
                            ' The five user-defined entries are text copies in both formats, one
                            ' source field per index, and their contents are not checked.
                            .PpmUserDefined(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmUserDefined_1))
                            .PpmUserDefined(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmUserDefined_2))
                            .PpmUserDefined(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmUserDefined_3))
                            .PpmUserDefined(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmUserDefined_4))
                            .PpmUserDefined(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmUserDefined_5))
                            ' The last-check date, number and amount take three different readers
                            ' here: the date reader, the unsigned whole-number reader with 0, and
                            ' the signed reader with 2. Each is paired with its own reader in the
                            ' older branch, so they are not interchangeable.
                            .PpmLastCheckDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpmLastCheckDate))
                            .PpmLastCheckNum = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpmLastCheckNum), 0)
                            .PpmLastCheckAmt = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmLastCheckAmt), 2)
                            ' Each retirement-system array holds three entries (indexes 0 to 2),
                            ' unlike the five-entry tax arrays.
                            .PpmMtdRetSGross(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdRetSGross_1), 2)
                            ' In this branch all six retirement arrays from here to PpmFtdRetSPaid
                            ' use the same signed call with 2. In the older branch, only the three
                            ' PpmFtdRetSGross entries differ from the rest in their middle
                            ' argument.
                            .PpmMtdRetSGross(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdRetSGross_2), 2)
                            .PpmMtdRetSGross(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdRetSGross_3), 2)
                            ' For each period the gross array is read before the paid array, in
                            ' the order PpmMtd, PpmQtd, PpmFtd. The older branch keeps that order,
                            ' so the two blocks line up when compared side by side.
                            .PpmMtdRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdRetSPaid_1), 2)
                            .PpmMtdRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdRetSPaid_2), 2)
                            .PpmMtdRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdRetSPaid_3), 2)
                            .PpmQtdRetSGross(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmQtdRetSGross_1), 2)
                            .PpmQtdRetSGross(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmQtdRetSGross_2), 2)
                            .PpmQtdRetSGross(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmQtdRetSGross_3), 2)
                            .PpmQtdRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmQtdRetSPaid_1), 2)
                            .PpmQtdRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmQtdRetSPaid_2), 2)
                            .PpmQtdRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmQtdRetSPaid_3), 2)
                            .PpmFtdRetSGross(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdRetSGross_1), 2)
                            .PpmFtdRetSGross(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdRetSGross_2), 2)
                            .PpmFtdRetSGross(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdRetSGross_3), 2)
                            .PpmFtdRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdRetSPaid_1), 2)
                            .PpmFtdRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdRetSPaid_2), 2)
                            .PpmFtdRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdRetSPaid_3), 2)
                            ' PpmMtdHours and PpmMtdDays go through the same signed reader and
                            ' last argument 2 as the money totals. The older branch also passes 2
                            ' for them, so hours and days carry the same last argument as amounts
                            ' in both formats.
                            .PpmMtdHours = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdHours), 2)
                            .PpmMtdDays = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdDays), 2)
                            .PpmMtdGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmMtdGross), 2)
                            ' The three PpmFtd values here are read exactly like the PpmMtd trio
                            ' above; their different middle argument exists only in the older
                            ' branch.
                            .PpmFtdHours = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdHours), 2)
                            .PpmFtdDays = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdDays), 2)
                            .PpmFtdGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdGross), 2)
                            .PpmFtdSalReserve = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmFtdSalReserve), 2)
                            .PpmDueSalReserve = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmDueSalReserve), 2)
                            ' All five PpmOtherTotalsRfu entries are decoded as signed amounts
                            ' like the totals around them, so a record from either format carries
                            ' values for them.
                            .PpmOtherTotalsRfu(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmOtherTotalsRfu_1), 2)
                            .PpmOtherTotalsRfu(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmOtherTotalsRfu_2), 2)
                            .PpmOtherTotalsRfu(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmOtherTotalsRfu_3), 2)
                            .PpmOtherTotalsRfu(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmOtherTotalsRfu_4), 2)
                            .PpmOtherTotalsRfu(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmOtherTotalsRfu_5), 2)
                            ' PpmCtdGross and PpmCtdCarGross are decoded by an identical call
                            ' here; the difference between them shows up only in the older
                            ' branch's middle argument.
                            .PpmCtdGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdGross), 2)
                            .PpmCtdCarGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdCarGross), 2)
                            ' The five-entry arrays PpmCtdImputedGross, PpmCtdTaiGross, PpmCtdTsa,
                            ' PpmCtdNtxGross and PpmCtdTaiTax are each filled from source fields
                            ' _1 to _5 into indexes 0 to 4.
                            .PpmCtdImputedGross(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdImputedGross_1), 2)
                            .PpmCtdImputedGross(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdImputedGross_2), 2)
                            .PpmCtdImputedGross(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdImputedGross_3), 2)
                            .PpmCtdImputedGross(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdImputedGross_4), 2)
                            .PpmCtdImputedGross(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdImputedGross_5), 2)
                            ' PpmCtdTaiGross and PpmCtdTaiTax share index numbering, so entry n of
                            ' each comes from source field n+1 of the same layout; the two are
                            ' tied only by position.
                            .PpmCtdTaiGross(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiGross_1), 2)
                            .PpmCtdTaiGross(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiGross_2), 2)
                            .PpmCtdTaiGross(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiGross_3), 2)
                            .PpmCtdTaiGross(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiGross_4), 2)
                            .PpmCtdTaiGross(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiGross_5), 2)
                            .PpmCtdTsa(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTsa_1), 2)
                            .PpmCtdTsa(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTsa_2), 2)
                            .PpmCtdTsa(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTsa_3), 2)
                            .PpmCtdTsa(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTsa_4), 2)
                            .PpmCtdTsa(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTsa_5), 2)
                            ' PpmCtdDefComp is a single value between the PpmCtdTsa and
                            ' PpmCtdNtxGross arrays. The older branch reads it at the same point,
                            ' differing only in its reader.
                            .PpmCtdDefComp = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdDefComp), 2)
                            .PpmCtdNtxGross(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdNtxGross_1), 2)
                            .PpmCtdNtxGross(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdNtxGross_2), 2)
                            .PpmCtdNtxGross(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdNtxGross_3), 2)
                            .PpmCtdNtxGross(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdNtxGross_4), 2)
                            .PpmCtdNtxGross(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdNtxGross_5), 2)
                            .PpmCtdTaiTax(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiTax_1), 2)
                            .PpmCtdTaiTax(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiTax_2), 2)
                            .PpmCtdTaiTax(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiTax_3), 2)
                            .PpmCtdTaiTax(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiTax_4), 2)
                            .PpmCtdTaiTax(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdTaiTax_5), 2)
                            ' FICA, Medicare, SDI and SUI each come as a gross total followed by
                            ' the withheld total, and in this branch all eight go through the same
                            ' signed call with 2.
                            .PpmCtdFicaGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdFicaGross), 2)
                            .PpmCtdFica = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdFica), 2)
                            .PpmCtdMedicareGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdMedicareGross), 2)
                            .PpmCtdMedicare = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdMedicare), 2)
                            ' In this branch PpmCtdSurvBen is read with the same call as its
                            ' neighbours, so nothing here sets it apart from the gross and
                            ' withheld totals around it.
                            .PpmCtdSurvBen = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdSurvBen), 2)
                            .PpmCtdSdiGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdSdiGross), 2)
                            .PpmCtdSdi = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdSdi), 2)
                            .PpmCtdSuiGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdSuiGross), 2)
                            .PpmCtdSui = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdSui), 2)
                            ' PpmCtdRetSPaid, and PpmCtdRetSTs and PpmCtdRetSEmpr below, are
                            ' three-entry arrays read in the same way, so index n in each refers
                            ' to source field n+1.
                            .PpmCtdRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSPaid_1), 2)
                            .PpmCtdRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSPaid_2), 2)
                            .PpmCtdRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSPaid_3), 2)
                            ' PpmCtdDed, PpmCtdEic and PpmCtdNetPay are converted independently.
                            ' The method does not check that net pay agrees with gross, deductions
                            ' or taxes, so inconsistent stored totals come through unchanged.
                            .PpmCtdDed = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdDed), 2)
                            .PpmCtdEic = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdEic), 2)
                            .PpmCtdNetPay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdNetPay), 2)
                            .PpmCtdRetSTs(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSTs_1), 2)
                            .PpmCtdRetSTs(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSTs_2), 2)
                            .PpmCtdRetSTs(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSTs_3), 2)
                            .PpmCtdRetSEmpr(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSEmpr_1), 2)
                            .PpmCtdRetSEmpr(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSEmpr_2), 2)
                            .PpmCtdRetSEmpr(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRetSEmpr_3), 2)
                            ' The employer FICA and Medicare totals take the same call as every
                            ' other amount in this branch; their different treatment exists only
                            ' in the older branch.
                            .PpmCtdFicaEmpr = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdFicaEmpr), 2)
                            .PpmCtdMediEmpr = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdMediEmpr), 2)
                            ' PpmCtdRfu fills three entries here, the same three that the older
                            ' branch fills.
                            .PpmCtdRfu(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRfu_1), 2)
                            .PpmCtdRfu(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRfu_2), 2)
                            .PpmCtdRfu(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRfu_3), 2)
                            ' PpmCtdRfu2 has two entries and is read only from the compact format.
                            .PpmCtdRfu2(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRfu2_1), 2)
                            ' Worked example: PpmCtdRfu2_2 fills index 1. A record read through
                            ' the older layout never reaches this line, so PpmCtdRfu2 carries
                            ' decoded values only after a compact read.
                            .PpmCtdRfu2(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpmCtdRfu2_2), 2)
                            ' The Tai2020 flags and the three five-entry amount arrays that follow
                            ' appear in both layouts, with the same array sizes.
                            .PpmTai2020Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTai2020Flag))
                            ' PpmTai20202Jobs and PpmTai2020RFUFlags are text, like
                            ' PpmTai2020Flag. None of the three flags is consulted before the
                            ' amounts below are read, so all fifteen Tai2020 amounts are decoded
                            ' whatever the flags hold.
                            .PpmTai20202Jobs = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTai20202Jobs))
                            .PpmTai2020RFUFlags = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpmTai2020RFUFlags))
                            ' Ppm2020RTaxAmt_1 to _5 fill indexes 0 to 4, and the two wage arrays
                            ' that follow use the same numbering, so entry n of the three arrays
                            ' comes from source fields sharing the suffix n+1.
                            .Ppm2020RTaxAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RTaxAmt_1), 2)
                            .Ppm2020RTaxAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RTaxAmt_2), 2)
                            .Ppm2020RTaxAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RTaxAmt_3), 2)
                            .Ppm2020RTaxAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RTaxAmt_4), 2)
                            ' Ppm2020AWageAmt and Ppm2020RWageAmt are decoded like the tax array
                            ' above, each with the signed reader and 2, the same last argument the
                            ' older branch passes for them.
                            .Ppm2020RTaxAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RTaxAmt_5), 2)
                            .Ppm2020AWageAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020AWageAmt_1), 2)
                            .Ppm2020AWageAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020AWageAmt_2), 2)
                            .Ppm2020AWageAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020AWageAmt_3), 2)
                            .Ppm2020AWageAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020AWageAmt_4), 2)
                            .Ppm2020AWageAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020AWageAmt_5), 2)
                            .Ppm2020RWageAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RWageAmt_1), 2)
                            .Ppm2020RWageAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RWageAmt_2), 2)
                            .Ppm2020RWageAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RWageAmt_3), 2)
                            .Ppm2020RWageAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RWageAmt_4), 2)
                            ' This is the last assignment of the compact branch. Nothing after the
                            ' Select Case touches X, so the returned record is exactly what this
                            ' block and the constructor left in it.
                            .Ppm2020RWageAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ppm2020RWageAmt_5), 2)
                        End With
                    ' Case Else receives every other value, for example "HP", "" or "QDBI2". Its
                    ' With block assigns the same target fields as the compact branch in the same
                    ' order, with the older layout's extra scalars inserted beside their arrays,
                    ' so the two blocks can be compared line for line.
                    Case Else
                        ' As above, sHPInt is overwritten on the enclosing instance and keeps the
                        ' last parsed record after the call returns.
                        sHPInt = sHPInt.FromString(str)
                        ' Only one Case runs per call, so X never mixes fields from both layouts.
                        ' sHPInt was replaced from str just above, so every value copied here
                        ' comes from this call's input rather than from an earlier one.
                        With X
                            ' Plain copy here, unlike the DeflateString call used for the same
                            ' field in the compact branch.
                            .PpmDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmDiSsn))
                            ' PpmSsn0 exists only in this older layout; records read through the
                            ' compact branch leave it as the constructor set it.
                            .PpmSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmSsn0), 0)
                            ' PpmSsn0 and PpmSsn use the same unsigned whole-number call with 0
                            ' that the compact branch uses for PpmSsn, so PpmSsn decodes
                            ' identically in both formats.
                            .PpmSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmSsn), 0)
                            ' Audit dates and times, the prenote date and the last check date use
                            ' the COMP readers in this layout, while the compact branch uses the
                            ' HP unsigned-number readers.
                            .PpmAuditDate(0) = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmAuditDate_1))
                            ' Slot _2 fills index 1. COMPToVBDate takes only the string, like the
                            ' compact date reader, so there is no second argument to keep matched
                            ' for dates.
                            .PpmAuditDate(1) = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmAuditDate_2))
                            .PpmAuditDate(2) = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmAuditDate_3))
                            .PpmAuditDate(3) = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmAuditDate_4))
                            .PpmAuditDate(4) = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmAuditDate_5))
                            ' As in the compact branch, only index 0 of PpmAuditId is written, so
                            ' in both formats any later audit-id slots keep what the constructor
                            ' gave them.
                            .PpmAuditId(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAuditId_1))
                            ' All six tax flags are read here as well, _1 to _6 into indexes 0 to
                            ' 5, the same span as the compact branch.
                            .PpmAtaxFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxFlag_1))
                            .PpmAtaxFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxFlag_2))
                            .PpmAtaxFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxFlag_3))
                            .PpmAtaxFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxFlag_4))
                            .PpmAtaxFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxFlag_5))
                            .PpmAtaxFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxFlag_6))
                            ' Every field from here through PpmSecUnitCode is a text copy with the
                            ' same reader as in the compact branch.
                            .PpmAccruePayrollFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAccruePayrollFlag))
                            .PpmAccrueFinalCheck = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAccrueFinalCheck))
                            .PpmSecRsNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSecRsNo))
                            .PpmPriUnitCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmPriUnitCode))
                            .PpmSecUnitCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSecUnitCode))
                            ' The audit times pass 0 to COMPToVar just as the compact branch
                            ' passes 0 to HPUnsignedNumToVar; only the reader changes between
                            ' formats, not the argument.
                            .PpmAuditTime(0) = QSSHPNET.COMPToVar(New String(sHPInt.PpmAuditTime_1), 0)
                            .PpmAuditTime(1) = QSSHPNET.COMPToVar(New String(sHPInt.PpmAuditTime_2), 0)
                            .PpmAuditTime(2) = QSSHPNET.COMPToVar(New String(sHPInt.PpmAuditTime_3), 0)
                            .PpmAuditTime(3) = QSSHPNET.COMPToVar(New String(sHPInt.PpmAuditTime_4), 0)
                            .PpmAuditTime(4) = QSSHPNET.COMPToVar(New String(sHPInt.PpmAuditTime_5), 0)
                            .PpmMStat(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmMStat_1))
                            .PpmMStat(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmMStat_2))
                            .PpmMStat(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmMStat_3))
                            .PpmMStat(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmMStat_4))
                            .PpmMStat(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmMStat_5))
                            ' The sixth entry is kept outside the PpmMStat array, which still
                            ' holds five items. Code that loops over PpmMStat will not see it.
                            .PpmMStat6 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmMStat6))
                            ' PpmExem and PpmExemA keep the compact branch's reader here too.
                            ' Among numeric fields, only these two arrays, PpmSsn, PpmPcNo,
                            ' PpmRetSystem and PpmLastCheckNum are read by the same call in both
                            ' branches.
                            .PpmExem(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExem_1), 0)
                            .PpmExem(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExem_2), 0)
                            .PpmExem(2) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExem_3), 0)
                            .PpmExem(3) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExem_4), 0)
                            .PpmExem(4) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExem_5), 0)
                            .PpmExemA(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExemA_1), 0)
                            .PpmExemA(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExemA_2), 0)
                            .PpmExemA(2) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExemA_3), 0)
                            .PpmExemA(3) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExemA_4), 0)
                            .PpmExemA(4) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmExemA_5), 0)
                            .PpmTaxCc(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTaxCc_1))
                            .PpmTaxCc(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTaxCc_2))
                            .PpmTaxCc(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTaxCc_3))
                            .PpmTaxCc(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTaxCc_4))
                            .PpmTaxCc(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTaxCc_5))
                            .PpmExempt(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmExempt_1))
                            .PpmExempt(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmExempt_2))
                            .PpmExempt(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmExempt_3))
                            .PpmExempt(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmExempt_4))
                            .PpmExempt(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmExempt_5))
                            ' As with PpmMStat6, the sixth exemption flag is a separate scalar and
                            ' not part of the PpmExempt array.
                            .PpmExempt6 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmExempt6))
                            .PpmSpecRule(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSpecRule_1))
                            .PpmSpecRule(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSpecRule_2))
                            .PpmSpecRule(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSpecRule_3))
                            .PpmSpecRule(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSpecRule_4))
                            .PpmSpecRule(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSpecRule_5))
                            ' The sixth special rule sits outside the PpmSpecRule array, so
                            ' PpmSpecAmt, which is filled next, has no matching sixth amount.
                            .PpmSpecRule6 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSpecRule6))
                            ' Amounts in this layout go through COMP3ToVar with a middle argument
                            ' of 5 or 9 that varies by field. This branch alone carries that
                            ' argument, so it must be changed here when a field's width in the
                            ' older layout changes.
                            .PpmSpecAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmSpecAmt_1), 5, 2)
                            ' Worked example: PpmSpecAmt_2 fills index 1 via COMP3ToVar with 5 and
                            ' 2. All five special amounts share those arguments, as do the five
                            ' PpmAtaxAmt entries below.
                            .PpmSpecAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmSpecAmt_2), 5, 2)
                            .PpmSpecAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmSpecAmt_3), 5, 2)
                            .PpmSpecAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmSpecAmt_4), 5, 2)
                            .PpmSpecAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmSpecAmt_5), 5, 2)
                            .PpmAtaxAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmAtaxAmt_1), 5, 2)
                            .PpmAtaxAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmAtaxAmt_2), 5, 2)
                            .PpmAtaxAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmAtaxAmt_3), 5, 2)
                            .PpmAtaxAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmAtaxAmt_4), 5, 2)
                            .PpmAtaxAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmAtaxAmt_5), 5, 2)
                            .PpmAtaxDs(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxDs_1))
                            .PpmAtaxDs(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxDs_2))
                            .PpmAtaxDs(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxDs_3))
                            .PpmAtaxDs(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxDs_4))
                            .PpmAtaxDs(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAtaxDs_5))
                            .PpmSubCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSubCode))
                            .PpmSuiCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSuiCode))
                            .PpmDpoFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmDpoFlag))
                            .PpmPaySchedule = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmPaySchedule))
                            .PpmStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmStaDedProfile))
                            .PpmBankHoldFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmBankHoldFlag))
                            .PpmBankRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmBankRfu))
                            .PpmPendRet = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmPendRet))
                            .PpmSmfStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmSmfStatus))
                            .PpmApdPrenoteDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmApdPrenoteDate))
                            .PpmBankTrType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmBankTrType))
                            .PpmBankAbaNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmBankAbaNo))
                            .PpmBankAcctNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmBankAcctNo))
                            .PpmCuAcctNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmCuAcctNo))
                            .PpmCheckSort1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmCheckSort1))
                            .PpmCheckSort2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmCheckSort2))
                            .PpmPcNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmPcNo), 0)
                            .PpmEicMethod = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmEicMethod))
                            .PpmAccruePayroll = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmAccruePayroll))
                            .PpmControlGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmControlGroup))
                            .PpmRetSystem = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmRetSystem), 0)
                            .PpmRsAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmRsAc))
                            .PpmRsGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmRsGroup))
                            ' PpmRetRate passes 5 as its middle argument, like most amounts here,
                            ' and 6 as its last. It is the only COMP3ToVar call in this branch
                            ' whose last argument is not 2.
                            .PpmRetRate = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmRetRate), 5, 6)
                            .PpmRetMemberId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmRetMemberId))
                            .PpmUserDefined(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmUserDefined_1))
                            .PpmUserDefined(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmUserDefined_2))
                            .PpmUserDefined(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmUserDefined_3))
                            .PpmUserDefined(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmUserDefined_4))
                            .PpmUserDefined(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmUserDefined_5))
                            ' PpmLastCheckDate uses COMPToVBDate where the compact branch uses the
                            ' unsigned-number date reader. PpmLastCheckNum beside it keeps the
                            ' same reader in both branches, and PpmLastCheckAmt passes 5 and 2.
                            .PpmLastCheckDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PpmLastCheckDate))
                            .PpmLastCheckNum = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpmLastCheckNum), 0)
                            .PpmLastCheckAmt = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmLastCheckAmt), 5, 2)
                            ' The PpmMtd and PpmQtd retirement arrays all pass 5 and 2, as do the
                            ' PpmFtdRetSPaid entries. Among these six retirement arrays, only
                            ' PpmFtdRetSGross passes 9.
                            .PpmMtdRetSGross(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdRetSGross_1), 5, 2)
                            .PpmMtdRetSGross(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdRetSGross_2), 5, 2)
                            .PpmMtdRetSGross(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdRetSGross_3), 5, 2)
                            .PpmMtdRetSPaid(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdRetSPaid_1), 5, 2)
                            .PpmMtdRetSPaid(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdRetSPaid_2), 5, 2)
                            .PpmMtdRetSPaid(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdRetSPaid_3), 5, 2)
                            .PpmQtdRetSGross(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmQtdRetSGross_1), 5, 2)
                            .PpmQtdRetSGross(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmQtdRetSGross_2), 5, 2)
                            .PpmQtdRetSGross(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmQtdRetSGross_3), 5, 2)
                            .PpmQtdRetSPaid(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmQtdRetSPaid_1), 5, 2)
                            .PpmQtdRetSPaid(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmQtdRetSPaid_2), 5, 2)
                            .PpmQtdRetSPaid(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmQtdRetSPaid_3), 5, 2)
                            ' The three gross entries pass 9 while the matching paid entries just
                            ' below pass 5, so the two groups must not be edited as one block.
                            .PpmFtdRetSGross(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdRetSGross_1), 9, 2)
                            .PpmFtdRetSGross(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdRetSGross_2), 9, 2)
                            .PpmFtdRetSGross(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdRetSGross_3), 9, 2)
                            .PpmFtdRetSPaid(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdRetSPaid_1), 5, 2)
                            .PpmFtdRetSPaid(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdRetSPaid_2), 5, 2)
                            .PpmFtdRetSPaid(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdRetSPaid_3), 5, 2)
                            .PpmMtdHours = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdHours), 5, 2)
                            .PpmMtdDays = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdDays), 5, 2)
                            .PpmMtdGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmMtdGross), 5, 2)
                            ' The fiscal-to-date hours, days and gross pass 9, where the
                            ' month-to-date versions above pass 5.
                            .PpmFtdHours = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdHours), 9, 2)
                            .PpmFtdDays = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdDays), 9, 2)
                            .PpmFtdGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdGross), 9, 2)
                            ' PpmFtdSalReserve passes 5 although the three PpmFtd values just
                            ' above pass 9, so in that group the 9 covers only hours, days and
                            ' gross. PpmDueSalReserve also passes 5.
                            .PpmFtdSalReserve = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmFtdSalReserve), 5, 2)
                            .PpmDueSalReserve = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmDueSalReserve), 5, 2)
                            ' All five PpmOtherTotalsRfu entries pass 9.
                            .PpmOtherTotalsRfu(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmOtherTotalsRfu_1), 9, 2)
                            .PpmOtherTotalsRfu(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmOtherTotalsRfu_2), 9, 2)
                            .PpmOtherTotalsRfu(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmOtherTotalsRfu_3), 9, 2)
                            .PpmOtherTotalsRfu(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmOtherTotalsRfu_4), 9, 2)
                            .PpmOtherTotalsRfu(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmOtherTotalsRfu_5), 9, 2)
                            ' PpmCtdGross passes 9, while PpmCtdCarGross on the next line passes
                            ' 5.
                            .PpmCtdGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdGross), 9, 2)
                            .PpmCtdCarGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdCarGross), 5, 2)
                            ' PpmCtdImputedGross passes 5 for all five entries despite the word
                            ' Gross in its name, unlike PpmCtdGross and PpmCtdTaiGross. A field's
                            ' name alone does not tell which middle argument it takes here.
                            .PpmCtdImputedGross(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdImputedGross_1), 5, 2)
                            .PpmCtdImputedGross(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdImputedGross_2), 5, 2)
                            .PpmCtdImputedGross(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdImputedGross_3), 5, 2)
                            .PpmCtdImputedGross(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdImputedGross_4), 5, 2)
                            .PpmCtdImputedGross(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdImputedGross_5), 5, 2)
                            ' All five PpmCtdTaiGross entries pass 9, while the PpmCtdTaiTax
                            ' entries pass 5.
                            .PpmCtdTaiGross(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiGross_1), 9, 2)
                            .PpmCtdTaiGross(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiGross_2), 9, 2)
                            .PpmCtdTaiGross(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiGross_3), 9, 2)
                            .PpmCtdTaiGross(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiGross_4), 9, 2)
                            .PpmCtdTaiGross(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiGross_5), 9, 2)
                            .PpmCtdTsa(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTsa_1), 5, 2)
                            .PpmCtdTsa(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTsa_2), 5, 2)
                            .PpmCtdTsa(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTsa_3), 5, 2)
                            .PpmCtdTsa(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTsa_4), 5, 2)
                            .PpmCtdTsa(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTsa_5), 5, 2)
                            .PpmCtdDefComp = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdDefComp), 5, 2)
                            ' PpmCtdNtxGross is another gross array that passes 5, as do PpmCtdTsa
                            ' and PpmCtdDefComp just above.
                            .PpmCtdNtxGross(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdNtxGross_1), 5, 2)
                            .PpmCtdNtxGross(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdNtxGross_2), 5, 2)
                            .PpmCtdNtxGross(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdNtxGross_3), 5, 2)
                            .PpmCtdNtxGross(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdNtxGross_4), 5, 2)
                            .PpmCtdNtxGross(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdNtxGross_5), 5, 2)
                            .PpmCtdTaiTax(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiTax_1), 5, 2)
                            .PpmCtdTaiTax(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiTax_2), 5, 2)
                            .PpmCtdTaiTax(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiTax_3), 5, 2)
                            .PpmCtdTaiTax(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiTax_4), 5, 2)
                            .PpmCtdTaiTax(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdTaiTax_5), 5, 2)
                            ' Each gross total in this group passes 9, while the withheld amount
                            ' that follows it passes 5. This holds for FICA, Medicare, SDI and SUI
                            ' alike.
                            .PpmCtdFicaGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdFicaGross), 9, 2)
                            .PpmCtdFica = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdFica), 5, 2)
                            .PpmCtdMedicareGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdMedicareGross), 9, 2)
                            .PpmCtdMedicare = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdMedicare), 5, 2)
                            ' PpmCtdSurvBen passes 5 and, having no gross partner, breaks the
                            ' gross-then-withheld run between the Medicare and SDI pairs.
                            .PpmCtdSurvBen = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdSurvBen), 5, 2)
                            .PpmCtdSdiGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdSdiGross), 9, 2)
                            .PpmCtdSdi = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdSdi), 5, 2)
                            .PpmCtdSuiGross = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdSuiGross), 9, 2)
                            .PpmCtdSui = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdSui), 5, 2)
                            ' The three PpmCtdRetSPaid entries pass 5, like the PpmCtdRetSTs and
                            ' PpmCtdRetSEmpr arrays that follow.
                            .PpmCtdRetSPaid(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSPaid_1), 5, 2)
                            .PpmCtdRetSPaid(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSPaid_2), 5, 2)
                            .PpmCtdRetSPaid(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSPaid_3), 5, 2)
                            .PpmCtdDed = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdDed), 5, 2)
                            .PpmCtdEic = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdEic), 5, 2)
                            .PpmCtdNetPay = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdNetPay), 5, 2)
                            .PpmCtdRetSTs(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSTs_1), 5, 2)
                            .PpmCtdRetSTs(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSTs_2), 5, 2)
                            .PpmCtdRetSTs(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSTs_3), 5, 2)
                            .PpmCtdRetSEmpr(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSEmpr_1), 5, 2)
                            .PpmCtdRetSEmpr(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSEmpr_2), 5, 2)
                            .PpmCtdRetSEmpr(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRetSEmpr_3), 5, 2)
                            ' The employer FICA and Medicare totals pass 9, unlike the employee
                            ' retirement totals above them.
                            .PpmCtdFicaEmpr = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdFicaEmpr), 9, 2)
                            ' PpmCtdMediEmpr is the last single total read in this layout; only
                            ' the PpmCtdRfu entries and the Tai2020 block come after it.
                            .PpmCtdMediEmpr = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdMediEmpr), 9, 2)
                            ' The three PpmCtdRfu entries pass 9, and this layout has no
                            ' PpmCtdRfu2, so that field is left unset for older-format records.
                            .PpmCtdRfu(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRfu_1), 9, 2)
                            .PpmCtdRfu(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRfu_2), 9, 2)
                            .PpmCtdRfu(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.PpmCtdRfu_3), 9, 2)
                            ' Same Tai2020 block as in the compact branch, decoded with COMP3ToVar
                            ' and a middle argument of 5 for every amount.
                            .PpmTai2020Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTai2020Flag))
                            ' The three Tai2020 text flags are copied unchanged, as in the compact
                            ' branch, so their values do not depend on which layout was read.
                            .PpmTai20202Jobs = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTai20202Jobs))
                            .PpmTai2020RFUFlags = QSSHPNET.HPStrToVBStr(New String(sHPInt.PpmTai2020RFUFlags))
                            ' Ppm2020RTaxAmt_3 fills index 2. Each of the fifteen Tai2020 amounts
                            ' in the three arrays is its own statement, so a failure in any one
                            ' discards the whole record.
                            .Ppm2020RTaxAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RTaxAmt_1), 5, 2)
                            .Ppm2020RTaxAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RTaxAmt_2), 5, 2)
                            .Ppm2020RTaxAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RTaxAmt_3), 5, 2)
                            .Ppm2020RTaxAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RTaxAmt_4), 5, 2)
                            .Ppm2020RTaxAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RTaxAmt_5), 5, 2)
                            ' Ppm2020AWageAmt and Ppm2020RWageAmt follow the same numbering as
                            ' Ppm2020RTaxAmt, so index n in each comes from source field n+1.
                            .Ppm2020AWageAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020AWageAmt_1), 5, 2)
                            .Ppm2020AWageAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020AWageAmt_2), 5, 2)
                            .Ppm2020AWageAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020AWageAmt_3), 5, 2)
                            .Ppm2020AWageAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020AWageAmt_4), 5, 2)
                            .Ppm2020AWageAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020AWageAmt_5), 5, 2)
                            .Ppm2020RWageAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RWageAmt_1), 5, 2)
                            .Ppm2020RWageAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RWageAmt_2), 5, 2)
                            .Ppm2020RWageAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RWageAmt_3), 5, 2)
                            .Ppm2020RWageAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RWageAmt_4), 5, 2)
                            ' This is the last assignment of the older branch. Once it finishes
                            ' without error, control leaves the Select Case, and the record is
                            ' returned with no further checks on its values.
                            .Ppm2020RWageAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.Ppm2020RWageAmt_5), 5, 2)
                        End With
                End Select

                ' The result is returned through the function name; this line is reached only when
                ' every field above has converted without an exception.
                FromString = X
            Catch ex As Exception
                ' MsgBox is modal, so the exception below is thrown only after someone dismisses
                ' the dialog. Any failure inside either branch (parsing the layout, or any single
                ' field conversion) ends here and no partial record is returned.
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text. The
                ' caught exception is not attached as InnerException, so callers see an
                ' ApplicationException whatever the underlying error was, and cannot catch by the
                ' original type.
                Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function


    End Structure

End Class
