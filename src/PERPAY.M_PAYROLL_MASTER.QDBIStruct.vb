' Describes one fixed-width payroll master record as a structure of character arrays, each marked
' ByValArray with a SizeConst giving its exact width when marshalled. Fields are declared in
' record order, so each field's position is the sum of the widths declared before it, and the
' fields here total 1453 characters. Most data comes in numbered sets: five tax or audit slots,
' three retirement slots, and one six-slot flag set. Amounts, counts and dates are held as text,
' not numeric types, so any arithmetic needs a conversion first and any written value must be
' padded to its field's width.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY
    Partial Public Structure M_PAYROLL_MASTER
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ' SSN
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpmDiSsn() As Char
            ''' <summary>
            ''' Together with the 3-character field above it, this 9-character field makes a
            ''' 12-character identifier block, characters 0–11. Each array assigned here must hold
            ''' exactly SizeConst characters, because the marshaller rejects a shorter embedded
            ''' array.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpmSsn() As Char
            ' AUDIT (1-5)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditDate_1() As Char
            ''' <summary>
            ''' The audit block holds five 8-character dates, then one 8-character id, then five
            ''' 8-character times. That is 11 fields × 8 = 88 characters, starting at character 12.
            ''' The date and time sets share slot numbers, and the id field has no numbered
            ''' partners.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditDate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditId_1() As Char
            ''' <summary>
            ''' Only one id field sits between the date and time sets, so the time slots start 48
            ''' characters into the audit block, not 40. Code that walks the block in strides of 8
            ''' must skip that single field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditTime_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditTime_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditTime_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditTime_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAuditTime_5() As Char
            ' TAX WITHHOLDING INFORMATION (1-5)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_1() As Char
            ''' <summary>
            ''' Withholding runs in parallel sets indexed 1 to 5. Slot n of the status, exemption,
            ''' alternate exemption and code arrays describes the same item. The block is 5×1 +
            ''' 3×(5×2) = 35 characters, starting at character 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_5() As Char
            ''' <summary>
            ''' Each exemption count is 2 characters wide, so the largest value it can hold as
            ''' digits is 99.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExem_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExem_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExem_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExem_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExem_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExemA_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExemA_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExemA_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExemA_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmExemA_5() As Char
            ''' <summary>
            ''' These five 2-character codes close the withholding block. The next field, the first
            ''' 1-character exempt flag, starts at character 135.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_5() As Char
            ' Exempt (1-5)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_1() As Char
            ''' <summary>
            ''' The five exempt flags are 1 character each, 5 characters in all. They sit at
            ''' characters 135–139 and index the same 1-to-5 slots as the withholding sets above.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_5() As Char
            ' SPECIAL RULE AMOUNT (1-5)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_1() As Char
            ''' <summary>
            ''' The special rule block has five 1-character flags followed by five 8-character
            ''' amounts. That is 5 + 40 = 45 characters, at characters 140–184.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_5() As Char
            ''' <summary>
            ''' Each amount is stored as 8 characters of text. A value with more digits than that,
            ''' sign and separators included, cannot be stored without truncation.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmSpecAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmSpecAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmSpecAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmSpecAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmSpecAmt_5() As Char
            ' ALT. TAX RATE SYS OR CHECKING TAX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAtaxAmt_1() As Char
            ''' <summary>
            ''' The alternate-tax block pairs five 8-character amounts with five 2-character codes.
            ''' That is 50 characters, at characters 185–234. The code for slot n lies 40 characters
            ''' after the start of the block, plus 2×(n−1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAtaxAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAtaxAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAtaxAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmAtaxAmt_5() As Char
            ''' <summary>
            ''' These 2-character codes follow all five amounts rather than alternating with them.
            ''' Slot n's code therefore sits at the block's start + 40 + 2×(n−1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_5() As Char
            ' SUB AND SUI CODES
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSubCode() As Char
            ''' <summary>
            ''' The run of codes and status fields from here through the 8-character prenote date is
            ''' 1+1+2+6+6+1+1+2+2+8 = 30 characters, at characters 235–264.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSuiCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmDpoFlag() As Char
            ''' <summary>
            ''' The pay schedule and the deduction profile below are both 6-character fields. Values
            ''' shorter than 6 must be padded to keep every later field at its position.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmPaySchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmBankHoldFlag() As Char
            ''' <summary>
            ''' This 1-character field sits before the bank block. It is not part of the span that
            ''' the banking comment further down describes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmBankRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmPendRet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmSmfStatus() As Char
            ''' <summary>
            ''' This 8-character date is the last field before the bank block, which starts at
            ''' character 265.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmApdPrenoteDate() As Char
            ' BANK_TR_TYPE THROUGH PPM_BANK_RFU is the begin of the BANK DIRECTORY.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmBankTrType() As Char
            ''' <summary>
            ''' Counting from the 2-character type field at character 265, the bank and retirement
            ''' block through the five user-defined fields is 136 characters, ending at character
            ''' 400.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmBankAbaNo() As Char
            ''' <summary>
            ''' Both account number fields are 18 characters wide. Account numbers longer than that
            ''' cannot be held without loss.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PpmBankAcctNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PpmCuAcctNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCheckSort1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCheckSort2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmEicMethod() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAccruePayroll() As Char
            ''' <summary>
            ''' This 4-character group code is followed by the retirement fields: a 2-character
            ''' system, a 2-character code, a 6-character group, a 12-character rate and a
            ''' 20-character member id.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmControlGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmRsAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmRsGroup() As Char
            ''' <summary>
            ''' The rate is held as 12 characters of text. Its scale and sign are set by whatever
            ''' format writes it, not by this structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmRetRate() As Char
            ''' <summary>
            ''' At 20 characters, the member id is the widest single field in the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PpmRetMemberId() As Char
            ''' <summary>
            ''' There are five user-defined fields of 6 characters each, 30 characters in all. They
            ''' end the bank and retirement block at character 400.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_5() As Char
            ' LAST CHECK INFO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmLastCheckDate() As Char
            ''' <summary>
            ''' The last-check block starts at character 401 with date, number and amount, each 8
            ''' characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmLastCheckNum() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmLastCheckAmt() As Char
            ''' <summary>
            ''' The retirement totals use three slots each. Month and quarter gross and paid values,
            ''' and the fiscal paid values, are 8 characters wide. The fiscal gross values are 12
            ''' characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdRetSGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdRetSGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdRetSGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdRetSPaid_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmQtdRetSGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmQtdRetSGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmQtdRetSGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmQtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmQtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmQtdRetSPaid_3() As Char
            ''' <summary>
            ''' The fiscal gross slots are 12 characters instead of 8. A loop that assumes one width
            ''' for every retirement slot would misplace each field after this set.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmFtdRetSGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmFtdRetSGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmFtdRetSGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmFtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmFtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmFtdRetSPaid_3() As Char
            ''' <summary>
            ''' The month-to-date hours, days and gross fields are 8 characters each. The matching
            ''' fiscal-to-date fields below are 12 characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmMtdGross() As Char
            ''' <summary>
            ''' These three 12-character fiscal totals total 36 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmFtdHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmFtdDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmFtdGross() As Char
            ''' <summary>
            ''' Both reserve fields are 8 characters and come right before the five reserved total
            ''' fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmFtdSalReserve() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmDueSalReserve() As Char
            ''' <summary>
            ''' Five reserved 12-character fields, 60 characters in all, end the block begun at
            ''' character 401. The next field starts at character 717.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmOtherTotalsRfu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmOtherTotalsRfu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmOtherTotalsRfu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmOtherTotalsRfu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpmOtherTotalsRfu_5() As Char
            ' Changed - 04/21/14
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdGross() As Char
            ''' <summary>
            ''' From the first 10-character total at character 717 through the last one before the
            ''' newer entries, there are 42 fields of 10 characters. That is 420 characters, at
            ''' characters 717–1136.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdCarGross() As Char
            ''' <summary>
            ''' The imputed gross set uses the same 1-to-5 slots as the withholding sets, so slot n
            ''' here lines up with slot n there.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdImputedGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdImputedGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdImputedGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdImputedGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdImputedGross_5() As Char
            ' Changed - 04/21/14
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiGross_1() As Char
            ''' <summary>
            ''' The taxable gross set and the tax set further down each have five 10-character
            ''' slots. Slot n of one pairs with slot n of the other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiGross_5() As Char
            ''' <summary>
            ''' This set of five 10-character fields is followed by one 10-character deferred
            ''' compensation field. After that come the five non-taxable gross fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTsa_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTsa_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTsa_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTsa_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTsa_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdDefComp() As Char
            ''' <summary>
            ''' Five 10-character fields, 50 characters, each keyed to the same slot number as the
            ''' sets before it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdNtxGross_1() As Char ' not taxable
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdNtxGross_2() As Char ' not taxable
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdNtxGross_3() As Char ' not taxable
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdNtxGross_4() As Char ' not taxable
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdNtxGross_5() As Char ' not taxable
            ''' <summary>
            ''' The tax set's slot n matches the gross set's slot n, which sits 150 characters
            ''' earlier in the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiTax_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiTax_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiTax_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiTax_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdTaiTax_5() As Char
            ''' <summary>
            ''' Each of these gross-and-tax pairs is 10 + 10 = 20 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdFicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdFica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdMedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdMedicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdSdiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdSdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdSuiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdSui() As Char
            ''' <summary>
            ''' This set has three slots, matching the three-slot retirement sets above, not the
            ''' five-slot tax sets.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSPaid_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdDed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdEic() As Char
            ' These new entries occur in the new database format.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdNetPay() As Char
            ''' <summary>
            ''' The newer entries, from the net pay field through the last reserved field, are 14
            ''' fields of 10 characters. That is 140 characters, at characters 1137–1276.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSTs_3() As Char
            ''' <summary>
            ''' The employer retirement set also has three 10-character slots and follows the same
            ''' slot order as the other retirement sets.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSEmpr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSEmpr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRetSEmpr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdFicaEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdMediEmpr() As Char
            ''' <summary>
            ''' Three reserved 10-character fields are followed by two more in a second reserved
            ''' set. Together they end the 10-character run at character 1276.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRfu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRfu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRfu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRfu2_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmCtdRfu2_2() As Char
            ''' <summary>
            ''' This flag set has six 1-character slots, characters 1277–1282, one more than the
            ''' five-slot alternate-tax amounts. Code pairing the two sets cannot assume equal
            ''' counts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_6() As Char
            ''' <summary>
            ''' Two 1-character flags, at characters 1283–1284.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAccruePayrollFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAccrueFinalCheck() As Char
            ''' <summary>
            ''' This 2-character field at characters 1285–1286 is followed by two 3-character unit
            ''' codes at characters 1287–1292.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmSecRsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpmPriUnitCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpmSecUnitCode() As Char
            ' Changed 04/02/20
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmTai2020Flag() As Char
            ''' <summary>
            ''' These 1-character flags and the 8-character reserved flag field below form a
            ''' 10-character run at characters 1293–1302.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmTai20202Jobs() As Char
            ''' <summary>
            ''' This 8-character field holds reserved flag positions. Each position must stay filled
            ''' to keep the amount sets that follow at their positions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmTai2020RFUFlags() As Char
            ''' <summary>
            ''' Three sets of five 10-character amounts follow, 150 characters in all, at characters
            ''' 1303–1452. They end the record at 1453 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RTaxAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RTaxAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RTaxAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RTaxAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RTaxAmt_5() As Char
            ''' <summary>
            ''' This middle set of five slots starts 50 characters after the first amount set and
            ''' uses the same 1-to-5 slot numbering.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020AWageAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020AWageAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020AWageAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020AWageAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020AWageAmt_5() As Char
            ''' <summary>
            ''' This last set of five 10-character fields ends at character 1452, the final
            ''' character of the record as declared here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RWageAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RWageAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RWageAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RWageAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ppm2020RWageAmt_5() As Char
        End Structure


    End Structure

End Class
