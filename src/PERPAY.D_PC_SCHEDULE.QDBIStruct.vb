Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class PERPAY
    Partial Public Structure D_PC_SCHEDULE
        Implements IMasterfileRetriever

        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Fields are laid out one after another in declaration order with no padding. Each
            ''' SizeConst is the field's width in bytes, because the Ansi character set writes every
            ''' Char as a single byte. Reordering, resizing, adding or removing a field moves every
            ''' later offset and changes the record length, which is 573 bytes as declared.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend DiNo() As Char
            ''' <summary>
            ''' YrNo follows DiNo, which takes bytes 0 to 2, so YrNo occupies bytes 3 to 6.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend YrNo() As Char
            ''' <summary>
            ''' No takes bytes 7 and 8. DiNo here is 3 wide and YrNo is 4 wide, while HPStruct gives
            ''' both a width of 2. Offsets from one layout therefore never line up with the other,
            ''' even for fields with the same name.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend No() As Char
            ''' <summary>
            ''' ModelNo takes bytes 9 and 10. Unlike HPStruct, no DiNoX or YrNoX follows, so
            ''' AuditDate begins at the very next byte.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend ModelNo() As Char
            ''' <summary>
            ''' The three audit fields are 8 bytes each, at offsets 11, 19 and 27.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditDate() As Char
            ''' <summary>
            ''' AuditTime takes bytes 19 to 26. Each audit field here is twice the 4-element width
            ''' HPStruct gives it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditTime() As Char
            ''' <summary>
            ''' AuditId takes bytes 27 to 34, so the next field, BuNo, starts at 35.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditId() As Char
            ''' <summary>
            ''' BuNo takes bytes 35 and 36. It is 2 wide in both layouts, and its end fixes where
            ''' Name starts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend BuNo() As Char
            ''' <summary>
            ''' Name takes 30 bytes at offsets 37 to 66, which is the widest single field in the
            ''' record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend Name() As Char
            ''' <summary>
            ''' The four pay and bonus amounts are 8 characters each, at offsets 67, 75, 83 and 91.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend MasterPay() As Char
            ''' <summary>
            ''' DoctorPay takes bytes 75 to 82, directly after MasterPay's 67 to 74.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend DoctorPay() As Char
            ''' <summary>
            ''' MiscBonus takes bytes 83 to 90.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend MiscBonus() As Char
            ''' <summary>
            ''' ShiftDiff takes bytes 91 to 98, the last of the four 8-byte amounts. CalcDefinition
            ''' starts on the next byte.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend ShiftDiff() As Char
            ''' <summary>
            ''' CalcDefinition takes 4 bytes, 99 to 102, twice its HPStruct width of 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CalcDefinition() As Char
            ''' <summary>
            ''' FteFactor is one byte at offset 103. Because of the Ansi setting, one marshalled
            ''' character fills it exactly.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend FteFactor() As Char
            ''' <summary>
            ''' CalcIncrease is the single byte at offset 104.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CalcIncrease() As Char
            ''' <summary>
            ''' MaxStep takes bytes 105 and 106. BegStep follows at 107 and 108, which puts
            ''' StepIncPercent at 109.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend MaxStep() As Char
            ''' <summary>
            ''' BegStep keeps the 2-byte width it has in HPStruct. Only its offset differs, 107 here
            ''' against 78 there.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend BegStep() As Char
            ''' <summary>
            ''' The two percent fields are 8 characters each, at offsets 109 and 117.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend StepIncPercent() As Char
            ''' <summary>
            ''' RangeIncPercent takes bytes 117 to 124, so the first LongBonus slot begins on the
            ''' next byte, 125.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend RangeIncPercent() As Char
            ''' <summary>
            ''' LongBonus_1 to LongBonus_20 are twenty 12-byte slots, 240 bytes in all, at offsets
            ''' 125 to 364. LongBonus_n starts at 125 + (n - 1) * 12; for example, LongBonus_20
            ''' starts at 353.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_1() As Char
            ''' <summary>
            ''' By the formula above, LongBonus_2 starts at 125 + 12 = 137 and takes bytes 137 to
            ''' 148.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_7() As Char
            ''' <summary>
            ''' LongBonus_8 starts at 125 + 7 * 12 = 209 and takes bytes 209 to 220.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_10() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_11() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_12() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_13() As Char
            ''' <summary>
            ''' LongBonus_14 starts at 125 + 13 * 12 = 281 and takes bytes 281 to 292.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_14() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_16() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_17() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_18() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_19() As Char
            ''' <summary>
            ''' Each slot here is 12 bytes against 6 elements in HPStruct, so this block takes 240
            ''' bytes where HPStruct's takes 120. The difference is a large part of why the two
            ''' records differ in length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend LongBonus_20() As Char
            ''' <summary>
            ''' LongInc_1 to LongInc_20 are twenty 2-byte slots, 40 bytes in all, at offsets 365 to
            ''' 404. LongInc_n starts at 365 + (n - 1) * 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_1() As Char
            ''' <summary>
            ''' LongInc_2 starts at 365 + 2 = 367 and takes bytes 367 and 368.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_10() As Char
            ''' <summary>
            ''' LongInc_11 starts at 365 + 10 * 2 = 385 and takes bytes 385 and 386.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_11() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_12() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_13() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_14() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_16() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_17() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_18() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_19() As Char
            ''' <summary>
            ''' LongInc_20 starts at 365 + 19 * 2 = 403 and takes bytes 403 and 404, the last bytes
            ''' before PctFlag at 405. LongInc slots are 2 wide in both layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LongInc_20() As Char
            ''' <summary>
            ''' This run of one-byte type and flag fields starts at offset 405 and runs through
            ''' RoundRule at 412.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PctFlag() As Char
            ''' <summary>
            ''' RangeType is the single byte at offset 406.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RangeType() As Char
            ''' <summary>
            ''' Kind is the single byte at offset 407.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend Kind() As Char
            ''' <summary>
            ''' AdvanceType is the single byte at offset 408.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AdvanceType() As Char
            ''' <summary>
            ''' AdvanceVector is the single byte at offset 409.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AdvanceVector() As Char
            ''' <summary>
            ''' RangeIncType is the single byte at offset 410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RangeIncType() As Char
            ''' <summary>
            ''' MdType is the single byte at offset 411, just before RoundRule ends the run at 412.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend MdType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RoundRule() As Char
            ''' <summary>
            ''' PayClass is 2 bytes at offsets 413 and 414, between the two runs of one-byte fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PayClass() As Char
            ''' <summary>
            ''' StepIncType is the single byte at offset 415, starting the second, shorter run of
            ''' one-byte fields after PayClass.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend StepIncType() As Char
            ''' <summary>
            ''' CalcPriority takes offset 416 and ends that two-byte run.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CalcPriority() As Char
            ''' <summary>
            ''' DefaultCalendar starts at offset 417 and FaCutoffDate at 421.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend DefaultCalendar() As Char
            ''' <summary>
            ''' FaCutoffDate takes 8 bytes, 421 to 428. That is twice its HPStruct width, in the
            ''' same way the audit and effective-date fields double here.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend FaCutoffDate() As Char
            ''' <summary>
            ''' PaySchedule starts at offset 429, and PayType and PayTypeBonusNlu follow at 435 and
            ''' 439.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend PaySchedule() As Char
            ''' <summary>
            ''' PayType and PayTypeBonusNlu keep the 4-element width they have in HPStruct, and
            ''' PaySchedule keeps its 6. Only their offsets change, because of the wider fields
            ''' before them.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PayType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PayTypeBonusNlu() As Char
            ''' <summary>
            ''' PayRate takes bytes 443 and 444.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PayRate() As Char
            ''' <summary>
            ''' RetBaseRate takes bytes 445 and 446.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend RetBaseRate() As Char
            ''' <summary>
            ''' PayCalcRule takes bytes 447 and 448, so the first split flag lands at 449.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PayCalcRule() As Char
            ''' <summary>
            ''' The six split flags are one byte each, at offsets 449 to 454.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PaySplitFlagNlu_1() As Char
            ''' <summary>
            ''' PaySplitFlagNlu_n sits at 448 + n, so PaySplitFlagNlu_2 is at 450 and
            ''' PaySplitFlagNlu_6 is at 454.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PaySplitFlagNlu_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PaySplitFlagNlu_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PaySplitFlagNlu_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PaySplitFlagNlu_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PaySplitFlagNlu_6() As Char
            ''' <summary>
            ''' IncStepValue takes bytes 455 and 456, just before Cm4Base at 457.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend IncStepValue() As Char
            ''' <summary>
            ''' Cm4Base is 12 bytes at offsets 457 to 468, the same width as a LongBonus slot.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend Cm4Base() As Char
            ''' <summary>
            ''' LongRule is the single byte at offset 469, right after Cm4Base ends at 468.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend LongRule() As Char
            ''' <summary>
            ''' BonRoundRule is at offset 470. That is why the BenMaskX formula below adds n to 470.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BonRoundRule() As Char
            ''' <summary>
            ''' BenMaskX_1 to BenMaskX_32 are 32 single-byte flags at offsets 471 to 502. BenMaskX_n
            ''' sits at 470 + n.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_1() As Char
            ''' <summary>
            ''' BenMaskX_2 sits at 470 + 2 = 472.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_10() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_11() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_12() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_13() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_14() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_16() As Char
            ''' <summary>
            ''' BenMaskX_17 sits at 470 + 17 = 487.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_17() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_18() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_19() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_20() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_21() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_22() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_23() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_24() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_25() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_26() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_27() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_28() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_29() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_30() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_31() As Char
            ''' <summary>
            ''' BenMaskX_32 sits at 470 + 32 = 502, the last byte of the first mask block.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX_32() As Char
            ''' <summary>
            ''' The two Nop flags take offsets 503 and 504.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend NopAdditional() As Char
            ''' <summary>
            ''' NopOther is the single byte at offset 504, just before EffectiveDate_1 at 505.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend NopOther() As Char
            ''' <summary>
            ''' The three effective dates are 8 bytes each, at offsets 505, 513 and 521.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend EffectiveDate_1() As Char
            ''' <summary>
            ''' EffectiveDate_2 takes bytes 513 to 520.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend EffectiveDate_2() As Char
            ''' <summary>
            ''' EffectiveDate_3 takes bytes 521 to 528. Each effective date is twice the 4-element
            ''' width HPStruct uses.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend EffectiveDate_3() As Char
            ''' <summary>
            ''' DegreeBonusCode and LongBonusCode are 6 bytes each, at offsets 529 and 535.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend DegreeBonusCode() As Char
            ''' <summary>
            ''' LongBonusCode takes bytes 535 to 540. The second mask block therefore starts at 541,
            ''' and no reserve field follows it as Rfu38 does in HPStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend LongBonusCode() As Char
            ''' <summary>
            ''' BenMaskX2_1 to BenMaskX2_32 are 32 single-byte flags at offsets 541 to 572.
            ''' BenMaskX2_n sits at 540 + n. This is the last field, so the record ends at 573
            ''' bytes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_1() As Char
            ''' <summary>
            ''' BenMaskX2_2 sits at 540 + 2 = 542.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_10() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_11() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_12() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_13() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_14() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_16() As Char
            ''' <summary>
            ''' BenMaskX2_17 sits at 540 + 17 = 557.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_17() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_18() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_19() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_20() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_21() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_22() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_23() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_24() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_25() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_26() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_27() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_28() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_29() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_30() As Char
            ''' <summary>
            ''' BenMaskX2_31 sits at 540 + 31 = 571, leaving BenMaskX2_32 alone at the final byte,
            ''' 572.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_31() As Char
            ''' <summary>
            ''' Any field added after this one extends the record past 573 bytes and changes the
            ''' length of every string AsString returns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend BenMaskX2_32() As Char

            ''' <summary>
            ''' Flattens the record into its native fixed-width byte form and hands those bytes to
            ''' ByteArrayToString. The byte count always equals Marshal.SizeOf for this layout. On
            ''' any failure the user sees a message box, and the caller then gets an
            ''' ApplicationException.
            ''' </summary>
            Friend Function AsString() As String

                ' Everything from sizing the buffer to building the string sits in one Try, so a
                ' failure at any step goes through the same message-and-throw path.
                Try
                    ' block structure definition...
                    Dim bufferLength As Integer = Marshal.SizeOf(Me)
                    ' VB array bounds give the upper index, not the length, so the bound is SizeOf
                    ' - 1. With the layout above, SizeOf is 573, the upper bound is 572, and the
                    ' buffer holds 573 bytes, the same count bufferLength passes to AllocHGlobal
                    ' and Marshal.Copy.
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    ' convert to native type in buffer 
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bufferLength)
                    ' Marshalling is where the Ansi setting applies. Each Char is written as one
                    ' byte, and a character with no single-byte form in the system ANSI code page
                    ' does not come through as the same character.
                    Try
                        ' Passing Me boxes the structure, so the marshaller writes a copy and this
                        ' instance's arrays stay as they were. A field array shorter than its
                        ' SizeConst makes this call throw an ArgumentException. The outer Catch
                        ' then reports it through the message box and rethrows it as
                        ' ApplicationException.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy memory into buffer
                        Marshal.Copy(ptr, buffer, 0, bufferLength)
                        'free global memory.
                    Finally
                        ' The release sits in Finally so that the 573-byte allocation is freed
                        ' both after a successful copy and when StructureToPtr or Copy throws. The
                        ' managed buffer already holds every byte by then.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    'assign "unicode safe" buffer into physical buffer...
                    AsString = ByteArrayToString(buffer)
                Catch ex As Exception
                    ' MsgBox is modal, so the exception below is not raised until the user closes
                    ' the dialog. The text names the class and structure so the user can tell
                    ' which record failed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The ApplicationException carries only the text of the original error, not
                    ' the original exception. Callers can't catch by the original exception type
                    ' and must match on ApplicationException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' The Catch block always throws, so this line is reached only after a successful
                ' conversion, and it returns the string assigned inside the Try.
                Return AsString
            End Function
        End Structure
    End Structure

End Class
