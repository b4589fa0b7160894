Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    Partial Public Structure D_PC_SCHEDULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns the packed text of this instance. The obj argument is not read here.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The format string goes through unchanged to an AsString overload that takes one
            ' argument. That is not the parameterless AsString on HPStruct below, so any rule that
            ' depends on DataFormatString is applied by that overload and not here.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Reads text back into a record through FromString, passing the same DataFormatString.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' str goes to FromString with no check on its length or on Nothing. No Try surrounds
            ' the call, so anything FromString throws reaches the caller as it is.
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each field is stored at the fixed width given by its SizeConst, in declaration
            ''' order, so the packed record's positions depend on both. Changing a width,
            ''' reordering fields or inserting one shifts every later field and breaks text
            ''' packed under the old layout. The SizeConst values declared here add up to 398
            ''' elements.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            ''' <summary>
            ''' YrNo covers elements 2 and 3, right after DiNo at 0 and 1. DiNo, YrNo, No, ModelNo,
            ''' DiNoX and YrNoX are all 2 wide and fill elements 0 to 11 between them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo() As Char
            ''' <summary>
            ''' No covers elements 4 and 5.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend No() As Char
            ''' <summary>
            ''' ModelNo covers elements 6 and 7. In QDBIStruct, ModelNo is the field just before
            ''' AuditDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ModelNo() As Char
            ''' <summary>
            ''' DiNoX covers elements 8 and 9. DiNoX and YrNoX have no counterpart in QDBIStruct, so
            ''' from this point no field sits at the same position in the two layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNoX() As Char
            ''' <summary>
            ''' YrNoX covers elements 10 and 11, which ends the block of 2-wide fields and puts
            ''' AuditDate at 12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNoX() As Char
            ''' <summary>
            ''' The three audit fields are 4 elements each, at 12, 16 and 20. QDBIStruct gives the
            ''' same three fields 8 each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            ''' <summary>
            ''' AuditTime covers elements 16 to 19.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            ''' <summary>
            ''' AuditId covers elements 20 to 23, so BuNo begins at 24.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            ''' <summary>
            ''' BuNo covers elements 24 and 25. Its end is where Name begins.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BuNo() As Char
            ''' <summary>
            ''' Name is the widest single field: 30 elements, at elements 26 to 55 counting from
            ''' zero.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            ''' <summary>
            ''' MasterPay begins right after Name, at element 56. It and the next three fields are 4
            ''' elements each, at 56, 60, 64 and 68.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MasterPay() As Char
            ''' <summary>
            ''' DoctorPay covers elements 60 to 63.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DoctorPay() As Char
            ''' <summary>
            ''' MiscBonus covers elements 64 to 67.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MiscBonus() As Char
            ''' <summary>
            ''' ShiftDiff covers elements 68 to 71.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ShiftDiff() As Char
            ''' <summary>
            ''' CalcDefinition covers elements 72 and 73, half its width in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CalcDefinition() As Char
            ''' <summary>
            ''' FteFactor is a single element at 74. With SizeConst 1 it is still declared as a
            ''' one-element array, matching every other field here, rather than as a lone Char.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FteFactor() As Char
            ''' <summary>
            ''' CalcIncrease is the single element at 75.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend CalcIncrease() As Char
            ''' <summary>
            ''' MaxStep covers 76 and 77, and BegStep follows at 78 and 79.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MaxStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BegStep() As Char
            ''' <summary>
            ''' StepIncPercent covers 80 to 83 and RangeIncPercent covers 84 to 87. The second one
            ''' ends just before LongBonus_1 at 88.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend StepIncPercent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RangeIncPercent() As Char
            ''' <summary>
            ''' The twenty LongBonus fields are 6 elements each, 120 in all, starting at element
            ''' 88. LongBonus_n begins at 88 + 6 * (n - 1), so LongBonus_3 begins at element
            ''' 100.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_1() As Char
            ''' <summary>
            ''' By the formula above, LongBonus_2 begins at 88 + 6 * 1 = 94 and covers 94 to 99.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_7() As Char
            ''' <summary>
            ''' LongBonus_8 begins at 88 + 6 * 7 = 130 and covers 130 to 135.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_13() As Char
            ''' <summary>
            ''' LongBonus_14 begins at 88 + 6 * 13 = 166 and covers 166 to 171.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_19() As Char
            ''' <summary>
            ''' LongBonus_20 begins at 88 + 6 * 19 = 202 and covers 202 to 207, ending one element
            ''' before LongInc_1 at 208.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_20() As Char
            ''' <summary>
            ''' The twenty LongInc fields are 2 elements each, 40 in all, starting at element
            ''' 208. LongInc_n begins at 208 + 2 * (n - 1), so LongInc_20 covers elements 246
            ''' and 247.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_1() As Char
            ''' <summary>
            ''' LongInc_2 begins at 208 + 2 * 1 = 210 and covers 210 and 211.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_10() As Char
            ''' <summary>
            ''' LongInc_11 begins at 208 + 2 * 10 = 228 and covers 228 and 229.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_20() As Char
            ''' <summary>
            ''' PctFlag is at element 248. From here through RoundRule at 255, each field is a
            ''' single element, so this run takes 8 elements.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PctFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RangeType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AdvanceType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AdvanceVector() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RangeIncType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdType() As Char
            ''' <summary>
            ''' RoundRule at 255 is the last of those eight single-element fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RoundRule() As Char
            ''' <summary>
            ''' PayClass covers 256 and 257. StepIncType and CalcPriority then take the single
            ''' elements 258 and 259.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StepIncType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend CalcPriority() As Char
            ''' <summary>
            ''' DefaultCalendar covers 260 and 261. FaCutoffDate follows at 262 to 265.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DefaultCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FaCutoffDate() As Char
            ''' <summary>
            ''' PaySchedule covers 266 to 271. It is 6 elements wide, the same as one LongBonus
            ''' slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PaySchedule() As Char
            ''' <summary>
            ''' PayType covers 272 to 275 and PayTypeBonusNlu covers 276 to 279. Both keep this
            ''' 4-element width in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayTypeBonusNlu() As Char
            ''' <summary>
            ''' PayRate, RetBaseRate and PayCalcRule are 2 elements each, at 280, 282 and 284.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RetBaseRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayCalcRule() As Char
            ''' <summary>
            ''' PaySplitFlagNlu_1 to PaySplitFlagNlu_6 are one element each. PaySplitFlagNlu_n sits
            ''' at 285 + n, so the six fill 286 to 291.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlagNlu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlagNlu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlagNlu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlagNlu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlagNlu_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlagNlu_6() As Char
            ''' <summary>
            ''' IncStepValue covers 292 and 293.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend IncStepValue() As Char
            ''' <summary>
            ''' Cm4Base covers 294 to 299, half its width in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Cm4Base() As Char
            ''' <summary>
            ''' LongRule is at 300 and BonRoundRule at 301, just before the first BenMaskX slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LongRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BonRoundRule() As Char
            ''' <summary>
            ''' BenMaskX_1 to BenMaskX_32 are one element each and fill elements 302 to 333.
            ''' Adding or removing a slot moves everything after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_1() As Char
            ''' <summary>
            ''' BenMaskX_n sits at element 301 + n, so BenMaskX_2 is at 303.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_16() As Char
            ''' <summary>
            ''' BenMaskX_16 sits at 301 + 16 = 317.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX_32() As Char
            ''' <summary>
            ''' NopAdditional takes element 334, right after BenMaskX_32 at 333. NopOther follows at
            ''' 335.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend NopAdditional() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend NopOther() As Char
            ''' <summary>
            ''' The three effective dates are 4 elements each and fill elements 336 to 347.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EffectiveDate_1() As Char
            ''' <summary>
            ''' EffectiveDate_2 covers elements 340 to 343.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EffectiveDate_2() As Char
            ''' <summary>
            ''' EffectiveDate_3 covers elements 344 to 347.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EffectiveDate_3() As Char
            ''' <summary>
            ''' DegreeBonusCode covers 348 to 353 and LongBonusCode covers 354 to 359. Both are 6
            ''' wide, the same in both layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DegreeBonusCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonusCode() As Char
            ''' <summary>
            ''' BenMaskX2_1 to BenMaskX2_32 repeat the one-element-per-slot pattern and fill
            ''' elements 360 to 391.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_1() As Char
            ''' <summary>
            ''' BenMaskX2_n sits at element 359 + n, so BenMaskX2_2 is at 361.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_16() As Char
            ''' <summary>
            ''' BenMaskX2_17 sits at 359 + 17 = 376.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_31() As Char
            ''' <summary>
            ''' BenMaskX2_32 takes element 391, the last slot before Rfu38.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenMaskX2_32() As Char
            ''' <summary>
            ''' Rfu38 is the last field and covers elements 392 to 397. Anything declared after
            ''' it makes the packed record longer.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Rfu38() As Char
            ''' <summary>
            ''' Packs the record by marshalling it into unmanaged memory and reading the bytes
            ''' back. The result has one byte per marshalled byte of the layout, before
            ''' ByteArrayToString turns it into text.
            ''' </summary>
            Friend Function AsString() As String

                ' Sizing, allocation, marshalling, copying and ByteArrayToString all sit inside
                ' this one Try. A failure at any of those steps leads to the same message box and
                ' ApplicationException.
                Try
                    ' The marshalled size comes from the field widths above, not from the
                    ' lengths of the managed arrays.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is size - 1, so the array holds exactly size bytes.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    ' This memory is unmanaged and is not collected. It must be released with
                    ' FreeHGlobal once the bytes are copied out.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    ' Each ByValArray field is written into the buffer at its declared
                    ' SizeConst width.
                    Try
                        ' Passing Me boxes the structure, so the marshaller reads a copy and this
                        ' instance's arrays are not changed. A field array shorter than its
                        ' SizeConst makes this call throw an ArgumentException, which the outer
                        ' Catch reports.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied into the managed array, so they remain readable
                        ' after the unmanaged buffer is freed.
                        Marshal.Copy(ptr, bytes, 0, size)
                        ' FreeHGlobal runs in the Finally, after the copy, and also when
                        ' StructureToPtr or Copy throws.
                    Finally
                        ' Without this Finally, every call that threw in StructureToPtr or Copy
                        ' would leave size bytes of unmanaged memory allocated.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The text is built from exactly size bytes, all copied into managed memory
                    ' before the Finally released the buffer. Its content therefore depends on the
                    ' marshalled layout and not on the lengths of the managed arrays.
                    Return ByteArrayToString(bytes)

                Catch ex As Exception
                    ' MsgBox is modal and blocks until it is dismissed, so callers see the box
                    ' before the exception below is thrown.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException. Its message
                    ' and stack trace are carried only inside this message text.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
End Class
