' Declares a fixed-width record layout as a private structure nested in M_PAYROLL_MASTER. Every
' field is a Char array whose element count is fixed by MarshalAs ByValArray, and
' LayoutKind.Sequential keeps the fields in declaration order. The fields cover 804 character
' elements, so each field's offset is the sum of the SizeConst values declared before it. Because
' HPStruct is Private, only code inside M_PAYROLL_MASTER can use it, and the Friend fields let
' that code read and set each slot directly. The structure holds raw characters and does no
' conversion or checking of its own, so reordering, inserting or resizing any field shifts every
' offset after it.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure M_PAYROLL_MASTER
        Implements IMasterfileRetriever

        <StructLayout(LayoutKind.Sequential)>
        Partial Private Structure HPStruct

            ''' <summary>
            ''' When the structure is marshaled out, each array should hold exactly its SizeConst
            ''' elements, because a shorter array makes the marshaler throw instead of padding.
            ''' Marshal.PtrToStructure allocates arrays of exactly SizeConst elements. The byte
            ''' width of each element follows the character set applied to Char, which this
            ''' StructLayout leaves at its default.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSsn0() As Char
            ''' <summary>
            ''' PpmDiSsn, PpmSsn0 and PpmSsn take offsets 0–1, 2 and 3–11, so the first audit-date
            ''' field begins at 12 (2 + 1 + 9).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpmSsn() As Char

            ''' <summary>
            ''' The five numbered audit-date slots are 4 elements each and run from 12 to 31, with
            ''' PpmAuditId_1 following at 32–35. The suffixes mark separate fields, not an array, so
            ''' code that works on slot n must pick the field by name.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditDate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditDate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditId_1() As Char
            ''' <summary>
            ''' Six single-character PpmAtaxFlag fields fill 36–41. In the MStat, Exempt and
            ''' SpecRule groups below, the sixth member is spelled without the underscore
            ''' (PpmMStat6, PpmExempt6, PpmSpecRule6), while this group keeps it as PpmAtaxFlag_6.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAtaxFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAccruePayrollFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAccrueFinalCheck() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmSecRsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpmPriUnitCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpmSecUnitCode() As Char

            ''' <summary>
            ''' PpmAccruePayrollFlag (42), PpmAccrueFinalCheck (43), PpmSecRsNo (44–45) and the two
            ''' 3-element unit codes (46–51) come first. The audit-time slots then run from 52 to
            ''' 71, matching the five audit-date slots one for one in count and width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditTime_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditTime_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditTime_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditTime_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAuditTime_5() As Char
            ''' <summary>
            ''' Six 1-element PpmMStat fields take 72–77. Three parallel groups of five 2-element
            ''' fields (PpmExem, PpmExemA, PpmTaxCc) follow and cover 78–107, with their suffixes
            ''' lining up so that slot 3 is PpmExem_3, PpmExemA_3 and PpmTaxCc_3.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmMStat6() As Char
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmTaxCc_5() As Char
            ''' <summary>
            ''' PpmExempt and PpmSpecRule each have six 1-element fields (108–113 and 114–119).
            ''' PpmSpecAmt and PpmAtaxAmt after them have only five 4-element slots each (120–139
            ''' and 140–159), so the sixth flag has no amount field of the same suffix.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmExempt6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSpecRule6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmSpecAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmSpecAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmSpecAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmSpecAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmSpecAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAtaxAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAtaxAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAtaxAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAtaxAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmAtaxAmt_5() As Char
            ''' <summary>
            ''' Five 2-element PpmAtaxDs fields fill 160–169. PpmSubCode and PpmSuiCode then take
            ''' single elements at 170 and 171, ending this block at offset 172.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmAtaxDs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSubCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmSuiCode() As Char

            ''' <summary>
            ''' The block from 172 to 259 places PpmBankAbaNo at 198–207, PpmBankAcctNo at 208–225
            ''' and PpmCuAcctNo at 226–243. A value longer than a field's declared width has no room
            ''' in the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmDpoFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmPaySchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmBankHoldFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmBankRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmPendRet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmSmfStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmApdPrenoteDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmBankTrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpmBankAbaNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PpmBankAcctNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PpmCuAcctNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCheckSort1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCheckSort2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmEicMethod() As Char
            ''' <summary>
            ''' PpmAccruePayroll at 255 is a separate slot from PpmAccruePayrollFlag at 42, and the
            ''' two are marshaled independently.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmAccruePayroll() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmControlGroup() As Char

            ''' <summary>
            ''' The block from 260 to 341 holds PpmRetMemberId, the widest field in the record at 20
            ''' elements (276–295). The five 6-element PpmUserDefined fields fill 296–325.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpmRsAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmRsGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmRetRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PpmRetMemberId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmUserDefined_5() As Char
            ''' <summary>
            ''' PpmLastCheckDate is at 326–329, PpmLastCheckNum at 330–337 and PpmLastCheckAmt at
            ''' 338–341. Widths are set per field, not per group, so the 8-element check number sits
            ''' between two 4-element fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmLastCheckDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmLastCheckNum() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmLastCheckAmt() As Char
            'Additional Retirement
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdRetSGross_1() As Char
            ''' <summary>
            ''' Three slots per measure start at 342: PpmMtdRetSGross at 342–353, PpmMtdRetSPaid at
            ''' 354–365, the Qtd pair at 366–377 and 378–389, and the Ftd pair at 390–407 and
            ''' 408–419.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdRetSGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdRetSGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdRetSPaid_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmQtdRetSGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmQtdRetSGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmQtdRetSGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmQtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmQtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmQtdRetSPaid_3() As Char
            ''' <summary>
            ''' Only the PpmFtdRetSGross slots widen to 6 elements, while the matching
            ''' PpmFtdRetSPaid slots stay at 4, so code copying between gross and paid fields cannot
            ''' assume equal lengths.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmFtdRetSGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmFtdRetSGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmFtdRetSGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmFtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmFtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmFtdRetSPaid_3() As Char

            ''' <summary>
            ''' PpmMtdHours, PpmMtdDays and PpmMtdGross take 4 elements each at 420–431, while their
            ''' Ftd counterparts take 6 each at 432–449. The same measure therefore has a different
            ''' width depending on its prefix.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmMtdGross() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmFtdHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmFtdDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmFtdGross() As Char

            ''' <summary>
            ''' PpmFtdSalReserve (450–453) and PpmDueSalReserve (454–457) are followed by five
            ''' 6-element PpmOtherTotalsRfu fields (458–487), so the block below starts at 488.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmFtdSalReserve() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmDueSalReserve() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmOtherTotalsRfu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmOtherTotalsRfu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmOtherTotalsRfu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmOtherTotalsRfu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmOtherTotalsRfu_5() As Char
            'Current Year Totals
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdGross() As Char
            ''' <summary>
            ''' PpmCtdGross spans 488–493 and PpmCtdCarGross 494–497, so the five 4-element
            ''' PpmCtdImputedGross slots fill 498–517.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdCarGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdImputedGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdImputedGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdImputedGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdImputedGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdImputedGross_5() As Char

            ''' <summary>
            ''' Five 6-element PpmCtdTaiGross slots fill 518–547, and the five PpmCtdTsa slots
            ''' follow at 548–567. The PpmCtdTaiTax slots of the same suffix are not adjacent but
            ''' sit further down at 592–611, after PpmCtdDefComp (568–571) and PpmCtdNtxGross
            ''' (572–591).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdTaiGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdTaiGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdTaiGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdTaiGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdTaiGross_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTsa_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTsa_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTsa_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTsa_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTsa_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdDefComp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdNtxGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdNtxGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdNtxGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdNtxGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdNtxGross_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTaiTax_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTaiTax_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTaiTax_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTaiTax_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdTaiTax_5() As Char
            ''' <summary>
            ''' Each pair here has a 6-element gross followed by a 4-element amount. PpmCtdFicaGross
            ''' is at 612–617 with PpmCtdFica at 618–621, and PpmCtdMedicareGross at 622–627 with
            ''' PpmCtdMedicare at 628–631. PpmCtdSurvBen sits at 632–635, ahead of PpmCtdSdiGross
            ''' (636–641) and PpmCtdSdi (642–645).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdFicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdFica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdMedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdMedicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdSdiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdSdi() As Char

            ''' <summary>
            ''' PpmCtdSuiGross (646–651) and PpmCtdSui (652–655) repeat the 6-then-4 pattern. The
            ''' three PpmCtdRetSPaid slots (656–667) share their suffixes with the Mtd, Qtd and Ftd
            ''' retirement slots above and with PpmCtdRetSTs (680–691) and PpmCtdRetSEmpr (692–703)
            ''' below.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdSuiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdSui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSPaid_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdDed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdEic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdNetPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSEmpr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSEmpr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpmCtdRetSEmpr_3() As Char
            ''' <summary>
            ''' PpmCtdFicaEmpr and PpmCtdMediEmpr are 6 elements each (704–709 and 710–715), unlike
            ''' the 4-element PpmCtdFica and PpmCtdMedicare.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdFicaEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdMediEmpr() As Char
            ''' <summary>
            ''' The three 6-element PpmCtdRfu fields at 716–733 are marshaled like any other field,
            ''' so their 18 elements count toward every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdRfu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdRfu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpmCtdRfu_3() As Char
            ''' <summary>
            ''' PpmTai2020Flag (734) and PpmTai20202Jobs (735) are single characters.
            ''' PpmTai2020RFUFlags fills 736–743 as one 8-element array, not eight separate fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmTai2020Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpmTai20202Jobs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpmTai2020RFUFlags() As Char
            'added 20200411 to track 2020 income
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RTaxAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RTaxAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RTaxAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RTaxAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RTaxAmt_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020AWageAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020AWageAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020AWageAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020AWageAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020AWageAmt_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RWageAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RWageAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RWageAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RWageAmt_4() As Char
            ''' <summary>
            ''' Ppm2020RWageAmt_5 ends the record at offset 803, giving 804 elements in total. A
            ''' field added after it lengthens the record without moving any earlier offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ppm2020RWageAmt_5() As Char

        End Structure

    End Structure

End Class
