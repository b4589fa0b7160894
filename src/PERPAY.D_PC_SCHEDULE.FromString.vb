' Turns one stored record string into a new D_PC_SCHEDULE value, choosing between two source
' layouts by the DataFormatString argument. The string is first handed to the FromString of a
' layout value (sQDBIInt for "QDBI", sHPInt for anything else). Each field that layout exposes is
' then converted through QSSHPNET helpers into the typed members of a fresh tmp instance. Both
' branches fill the same target members in the same order, except that only the non-QDBI branch
' fills Rfu38. The layout variable is overwritten as a side effect of each call, while the value
' returned is the separate tmp. Any failure is shown in a message box and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_PC_SCHEDULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '------------------------------------------------------------------------------------------------------------------------
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_SCHEDULE
            ' Everything from parsing to the last field assignment sits inside one Try. An
            ' exception from the layout parser, any converter, a CInt or CDbl cast or an
            ' out-of-range array index therefore lands in the single Catch at the bottom, and no
            ' partially filled result is ever returned.
            Try
                ' tmp starts from the constructor that takes Nothing and is the only value
                ' returned. The indexed assignments below need that constructor to have created
                ' LongBonus and LongInc with at least 20 slots, PaySplitFlagNlu with 6, BenMaskX
                ' and BenMaskX2 with 32 each, and EffectiveDate with 3. A missing or shorter array
                ' raises an exception that ends in the Catch. Members the chosen branch does not
                ' assign keep whatever the constructor gave them.
                Dim tmp As New D_PC_SCHEDULE(Nothing)
                ' The format name is uppercased and trimmed before matching, so " qdbi " and
                ' "Qdbi" both select the QDBI layout. Every other value falls through to Case Else
                ' and is parsed with the sHPInt layout, so there is no branch that rejects an
                ' unknown format name.
                Select Case Trim(UCase(DataFormatString))
                    ' Several of the same target members are decoded here with different helpers
                    ' than in the other branch: QDBISignedNumToVar, HPUnsignedNumToVBDate,
                    ' DeflateString and QDBIYearToVBStr. A string paired with the other format
                    ' name is therefore run through the other branch's helpers.
                    Case "QDBI"
                        ' The whole input string is parsed once into the sQDBIInt layout, and the
                        ' result is stored back into that variable, replacing whatever an earlier
                        ' call left there. Every line in this branch then reads from that one
                        ' parsed copy, so the parse must stay first; moved below any read, that
                        ' read would see the previous call's data.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' DiNo is turned to text with CStr and passed to DeflateString with the
                        ' arguments 2, "0" and True. The same call is repeated for DiNoX below, so
                        ' in this layout the two members always end up holding the same text.
                        tmp.DiNo = QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        ' YrNo goes through QDBIYearToVBStr with the pattern "XX" rather than the
                        ' plain string converter used by the other branch. YrNoX below is built
                        ' from the same source field with the same arguments.
                        tmp.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        tmp.No = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.No)
                        tmp.ModelNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.ModelNo)
                        ' This layout is read with no separate DiNoX or YrNoX source field, so
                        ' both X members are derived from DiNo and YrNo. In the other branch they
                        ' come from their own sHPInt fields and may differ from the unsuffixed
                        ' pair.
                        tmp.DiNoX = QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        tmp.YrNoX = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        ' Dates in this layout pass through HPUnsignedNumToVBDate, while the other
                        ' branch uses COMPToVBDate for the same AuditDate, FaCutoffDate and
                        ' EffectiveDate members. Any change to date handling has to be made in
                        ' both branches.
                        tmp.AuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' AuditTime, CalcDefinition, RoundRule, DefaultCalendar and the LongInc
                        ' entries all use HPUnsignedNumToVar with a second argument of 0 and are
                        ' then narrowed with CInt. CInt throws an OverflowException for a value
                        ' outside the Integer range and an InvalidCastException for a value it
                        ' cannot convert; either ends in the Catch.
                        tmp.AuditTime = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
                        tmp.AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        tmp.BuNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BuNo)
                        tmp.Name = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        ' The four pay amounts use QDBISignedNumToVar with a second argument of 2
                        ' and are then cast with CDbl. The two percent members further down pass 4
                        ' instead, so the argument is set per field and has to be chosen again for
                        ' any new amount added here.
                        tmp.MasterPay = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MasterPay, 2))
                        tmp.DoctorPay = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DoctorPay, 2))
                        tmp.MiscBonus = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MiscBonus, 2))
                        tmp.ShiftDiff = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.ShiftDiff, 2))
                        ' CalcDefinition is converted as an unsigned number here but through
                        ' COMPToVar in the other branch. In both cases the result is forced to an
                        ' Integer by CInt.
                        tmp.CalcDefinition = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.CalcDefinition, 0))
                        ' FteFactor, CalcIncrease, MaxStep and BegStep are kept as text through
                        ' HPStrToVBStr in both branches, so this method does no numeric parsing or
                        ' range check on them.
                        tmp.FteFactor = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FteFactor)
                        tmp.CalcIncrease = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.CalcIncrease)
                        tmp.MaxStep = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MaxStep)
                        tmp.BegStep = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BegStep)
                        ' StepIncPercent and RangeIncPercent are the only QDBISignedNumToVar calls
                        ' in this branch with a second argument of 4. The matching lines in the
                        ' other branch call COMP3ToVar with 3 and 4.
                        tmp.StepIncPercent = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.StepIncPercent, 4))
                        tmp.RangeIncPercent = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.RangeIncPercent, 4))
                        ' The twenty LongBonus_n source fields are numbered from 1, while the
                        ' target array is indexed from 0, so each goes to index n minus 1. For
                        ' example, LongBonus_1 lands in LongBonus(0), LongBonus_7 in LongBonus(6)
                        ' and LongBonus_20 in LongBonus(19). Every entry uses the same converter
                        ' and second argument 2 as the single pay amounts above.
                        tmp.LongBonus(0) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_1, 2))
                        tmp.LongBonus(1) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_2, 2))
                        tmp.LongBonus(2) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_3, 2))
                        tmp.LongBonus(3) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_4, 2))
                        tmp.LongBonus(4) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_5, 2))
                        tmp.LongBonus(5) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_6, 2))
                        tmp.LongBonus(6) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_7, 2))
                        tmp.LongBonus(7) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_8, 2))
                        tmp.LongBonus(8) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_9, 2))
                        tmp.LongBonus(9) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_10, 2))
                        tmp.LongBonus(10) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_11, 2))
                        tmp.LongBonus(11) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_12, 2))
                        tmp.LongBonus(12) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_13, 2))
                        tmp.LongBonus(13) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_14, 2))
                        tmp.LongBonus(14) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_15, 2))
                        tmp.LongBonus(15) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_16, 2))
                        tmp.LongBonus(16) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_17, 2))
                        tmp.LongBonus(17) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_18, 2))
                        tmp.LongBonus(18) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_19, 2))
                        tmp.LongBonus(19) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_20, 2))
                        ' LongInc follows the same one-based to zero-based shift as LongBonus,
                        ' with twenty entries running from LongInc_1 into LongInc(0) through
                        ' LongInc_20 into LongInc(19). Both branches use HPUnsignedNumToVar with 0
                        ' for these entries, whereas most other numeric members use a different
                        ' converter in each branch.
                        tmp.LongInc(0) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_1, 0))
                        tmp.LongInc(1) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_2, 0))
                        tmp.LongInc(2) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_3, 0))
                        tmp.LongInc(3) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_4, 0))
                        tmp.LongInc(4) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_5, 0))
                        tmp.LongInc(5) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_6, 0))
                        tmp.LongInc(6) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_7, 0))
                        tmp.LongInc(7) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_8, 0))
                        tmp.LongInc(8) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_9, 0))
                        tmp.LongInc(9) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_10, 0))
                        tmp.LongInc(10) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_11, 0))
                        tmp.LongInc(11) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_12, 0))
                        tmp.LongInc(12) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_13, 0))
                        tmp.LongInc(13) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_14, 0))
                        tmp.LongInc(14) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_15, 0))
                        tmp.LongInc(15) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_16, 0))
                        tmp.LongInc(16) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_17, 0))
                        tmp.LongInc(17) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_18, 0))
                        tmp.LongInc(18) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_19, 0))
                        tmp.LongInc(19) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_20, 0))
                        ' The run of code and flag members from PctFlag to CalcPriority is copied
                        ' as text; only RoundRule in this group is converted to an Integer.
                        tmp.PctFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PctFlag)
                        tmp.RangeType = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RangeType)
                        tmp.Kind = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Kind)
                        tmp.AdvanceType = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AdvanceType)
                        tmp.AdvanceVector = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AdvanceVector)
                        tmp.RangeIncType = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RangeIncType)
                        tmp.MdType = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MdType)
                        tmp.RoundRule = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RoundRule, 0))
                        tmp.PayClass = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PayClass)
                        tmp.StepIncType = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.StepIncType)
                        tmp.CalcPriority = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.CalcPriority)
                        ' DefaultCalendar is read as an unsigned number here but through COMPToVar
                        ' in the other branch, so it is one of the members whose converter depends
                        ' on the chosen layout.
                        tmp.DefaultCalendar = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DefaultCalendar, 0))

                        ' FaCutoffDate uses the same date converter as AuditDate in this branch.
                        tmp.FaCutoffDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FaCutoffDate)
                        ' The pay-related codes from PaySchedule to PayCalcRule, including PayRate
                        ' and RetBaseRate, are stored as text rather than numbers in both
                        ' branches.
                        tmp.PaySchedule = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySchedule)
                        tmp.PayType = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PayType)
                        tmp.PayTypeBonusNlu = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PayTypeBonusNlu)
                        tmp.PayRate = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PayRate)
                        tmp.RetBaseRate = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RetBaseRate)
                        tmp.PayCalcRule = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PayCalcRule)

                        ' PaySplitFlagNlu has six source fields, _1 to _6, mapped to indexes 0 to
                        ' 5, so the target array needs at least six slots.
                        tmp.PaySplitFlagNlu(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlagNlu_1)
                        tmp.PaySplitFlagNlu(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlagNlu_2)
                        tmp.PaySplitFlagNlu(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlagNlu_3)
                        tmp.PaySplitFlagNlu(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlagNlu_4)
                        tmp.PaySplitFlagNlu(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlagNlu_5)
                        tmp.PaySplitFlagNlu(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlagNlu_6)
                        tmp.IncStepValue = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.IncStepValue)
                        ' Cm4Base is the one amount after the LongBonus block and uses the same
                        ' signed converter with 2 as the other amounts in this branch.
                        tmp.Cm4Base = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Cm4Base, 2))

                        tmp.LongRule = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.LongRule)
                        tmp.BonRoundRule = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BonRoundRule)
                        ' BenMaskX takes thirty-two text entries, from BenMaskX_1 into index 0 up
                        ' to BenMaskX_32 into index 31. The same shift applies to BenMaskX2
                        ' further down, and the other branch fills both arrays with identical
                        ' code.
                        tmp.BenMaskX(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_1)
                        tmp.BenMaskX(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_2)
                        tmp.BenMaskX(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_3)
                        tmp.BenMaskX(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_4)
                        tmp.BenMaskX(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_5)
                        tmp.BenMaskX(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_6)
                        tmp.BenMaskX(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_7)
                        tmp.BenMaskX(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_8)
                        tmp.BenMaskX(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_9)
                        tmp.BenMaskX(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_10)
                        tmp.BenMaskX(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_11)
                        tmp.BenMaskX(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_12)
                        tmp.BenMaskX(12) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_13)
                        tmp.BenMaskX(13) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_14)
                        tmp.BenMaskX(14) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_15)
                        tmp.BenMaskX(15) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_16)
                        tmp.BenMaskX(16) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_17)
                        tmp.BenMaskX(17) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_18)
                        tmp.BenMaskX(18) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_19)
                        tmp.BenMaskX(19) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_20)
                        tmp.BenMaskX(20) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_21)
                        tmp.BenMaskX(21) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_22)
                        tmp.BenMaskX(22) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_23)
                        tmp.BenMaskX(23) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_24)
                        tmp.BenMaskX(24) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_25)
                        tmp.BenMaskX(25) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_26)
                        tmp.BenMaskX(26) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_27)
                        tmp.BenMaskX(27) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_28)
                        tmp.BenMaskX(28) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_29)
                        tmp.BenMaskX(29) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_30)
                        tmp.BenMaskX(30) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_31)
                        tmp.BenMaskX(31) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX_32)
                        ' NopAdditional and NopOther are copied as text between the first mask
                        ' array and the effective dates.
                        tmp.NopAdditional = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.NopAdditional)
                        tmp.NopOther = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.NopOther)
                        ' EffectiveDate holds three dates, EffectiveDate_1 to _3 going to indexes
                        ' 0 to 2, each read with the same converter as AuditDate.
                        tmp.EffectiveDate(0) = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffectiveDate_1)
                        tmp.EffectiveDate(1) = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffectiveDate_2)
                        tmp.EffectiveDate(2) = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffectiveDate_3)

                        ' The two bonus codes are copied as text before the second mask array. No
                        ' member after BenMaskX2 is filled in this branch, so Rfu38 keeps the
                        ' value set by the constructor.
                        tmp.DegreeBonusCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DegreeBonusCode)
                        tmp.LongBonusCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.LongBonusCode)
                        ' BenMaskX2 repeats the layout of BenMaskX: thirty-two entries with suffix
                        ' n written to index n minus 1, for example BenMaskX2_32 into
                        ' BenMaskX2(31).
                        tmp.BenMaskX2(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_1)
                        tmp.BenMaskX2(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_2)
                        tmp.BenMaskX2(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_3)
                        tmp.BenMaskX2(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_4)
                        tmp.BenMaskX2(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_5)
                        tmp.BenMaskX2(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_6)
                        tmp.BenMaskX2(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_7)
                        tmp.BenMaskX2(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_8)
                        tmp.BenMaskX2(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_9)
                        tmp.BenMaskX2(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_10)
                        tmp.BenMaskX2(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_11)
                        tmp.BenMaskX2(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_12)
                        tmp.BenMaskX2(12) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_13)
                        tmp.BenMaskX2(13) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_14)
                        tmp.BenMaskX2(14) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_15)
                        tmp.BenMaskX2(15) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_16)
                        tmp.BenMaskX2(16) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_17)
                        tmp.BenMaskX2(17) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_18)
                        tmp.BenMaskX2(18) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_19)
                        tmp.BenMaskX2(19) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_20)
                        tmp.BenMaskX2(20) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_21)
                        tmp.BenMaskX2(21) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_22)
                        tmp.BenMaskX2(22) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_23)
                        tmp.BenMaskX2(23) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_24)
                        tmp.BenMaskX2(24) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_25)
                        tmp.BenMaskX2(25) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_26)
                        tmp.BenMaskX2(26) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_27)
                        tmp.BenMaskX2(27) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_28)
                        tmp.BenMaskX2(28) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_29)
                        tmp.BenMaskX2(29) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_30)
                        tmp.BenMaskX2(30) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_31)
                        tmp.BenMaskX2(31) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_32)

                    ' This branch is reached for every format name other than QDBI after the same
                    ' trim and uppercase, which makes this layout the default.
                    Case Else
                        ' The input is parsed into the sHPInt layout, and that variable is
                        ' overwritten, just as sQDBIInt is in the other branch. sQDBIInt is left
                        ' untouched on this path, so after a call only the variable for the chosen
                        ' layout reflects the latest input.
                        sHPInt = sHPInt.FromString(str)

                        ' Here DiNo and YrNo are copied as plain text with HPStrToVBStr, without
                        ' the DeflateString or year conversion used for QDBI.
                        tmp.DiNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        tmp.YrNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        tmp.No = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.No)
                        tmp.ModelNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.ModelNo)
                        ' DiNoX and YrNoX have their own fields in this layout and are copied
                        ' separately, so they can hold values different from DiNo and YrNo.
                        tmp.DiNoX = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.DiNoX)
                        tmp.YrNoX = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.YrNoX)
                        ' Dates in this layout come through COMPToVBDate, and AuditTime comes
                        ' through COMPToVar with 0 before the CInt cast.
                        tmp.AuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        tmp.AuditTime = CInt(QSSNETBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0))
                        tmp.AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        tmp.BuNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BuNo)
                        tmp.Name = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        ' The four pay amounts are decoded with COMP3ToVar using 5 and 2 as its
                        ' extra arguments and are assigned without an explicit CDbl. This differs
                        ' from the QDBI branch and from LongBonus and Cm4Base below, which wrap
                        ' the same converter in CDbl.
                        tmp.MasterPay = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.MasterPay, 5, 2)
                        tmp.DoctorPay = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.DoctorPay, 5, 2)
                        tmp.MiscBonus = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.MiscBonus, 5, 2)
                        tmp.ShiftDiff = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.ShiftDiff, 5, 2)
                        ' CalcDefinition here uses COMPToVar with 0, while the QDBI branch reads
                        ' the same member with HPUnsignedNumToVar.
                        tmp.CalcDefinition = CInt(QSSNETBase.QSSHPNET.COMPToVar(sHPInt.CalcDefinition, 0))
                        tmp.FteFactor = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.FteFactor)
                        tmp.CalcIncrease = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.CalcIncrease)
                        tmp.MaxStep = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MaxStep)
                        tmp.BegStep = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BegStep)
                        ' The two percent members pass 3 and 4 to COMP3ToVar. This differs from
                        ' the 5 and 2 used for the pay amounts and the 9 and 2 used for the
                        ' LongBonus entries and Cm4Base.
                        tmp.StepIncPercent = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.StepIncPercent, 3, 4)
                        tmp.RangeIncPercent = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.RangeIncPercent, 3, 4)
                        ' The index shift is the same as in the QDBI branch: LongBonus_n goes to
                        ' LongBonus(n - 1) for n from 1 to 20. Here each entry is decoded with
                        ' COMP3ToVar and the arguments 9 and 2.
                        tmp.LongBonus(0) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_1, 9, 2))
                        tmp.LongBonus(1) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_2, 9, 2))
                        tmp.LongBonus(2) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_3, 9, 2))
                        tmp.LongBonus(3) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_4, 9, 2))
                        tmp.LongBonus(4) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_5, 9, 2))
                        tmp.LongBonus(5) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_6, 9, 2))
                        tmp.LongBonus(6) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_7, 9, 2))
                        tmp.LongBonus(7) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_8, 9, 2))
                        tmp.LongBonus(8) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_9, 9, 2))
                        tmp.LongBonus(9) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_10, 9, 2))
                        tmp.LongBonus(10) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_11, 9, 2))
                        tmp.LongBonus(11) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_12, 9, 2))
                        tmp.LongBonus(12) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_13, 9, 2))
                        tmp.LongBonus(13) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_14, 9, 2))
                        tmp.LongBonus(14) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_15, 9, 2))
                        tmp.LongBonus(15) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_16, 9, 2))
                        tmp.LongBonus(16) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_17, 9, 2))
                        tmp.LongBonus(17) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_18, 9, 2))
                        tmp.LongBonus(18) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_19, 9, 2))
                        tmp.LongBonus(19) = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.LongBonus_20, 9, 2))
                        ' LongInc is read with HPUnsignedNumToVar in this branch as well, not with
                        ' COMPToVar, so these twenty entries are converted the same way whichever
                        ' layout is chosen.
                        tmp.LongInc(0) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_1, 0))
                        tmp.LongInc(1) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_2, 0))
                        tmp.LongInc(2) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_3, 0))
                        tmp.LongInc(3) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_4, 0))
                        tmp.LongInc(4) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_5, 0))
                        tmp.LongInc(5) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_6, 0))
                        tmp.LongInc(6) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_7, 0))
                        tmp.LongInc(7) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_8, 0))
                        tmp.LongInc(8) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_9, 0))
                        tmp.LongInc(9) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_10, 0))
                        tmp.LongInc(10) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_11, 0))
                        tmp.LongInc(11) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_12, 0))
                        tmp.LongInc(12) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_13, 0))
                        tmp.LongInc(13) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_14, 0))
                        tmp.LongInc(14) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_15, 0))
                        tmp.LongInc(15) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_16, 0))
                        tmp.LongInc(16) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_17, 0))
                        tmp.LongInc(17) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_18, 0))
                        tmp.LongInc(18) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_19, 0))
                        tmp.LongInc(19) = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_20, 0))
                        ' The text members from PctFlag to CalcPriority match the QDBI branch line
                        ' for line, and RoundRule again uses HPUnsignedNumToVar with 0 in both.
                        tmp.PctFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PctFlag)
                        tmp.RangeType = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.RangeType)
                        tmp.Kind = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.Kind)
                        tmp.AdvanceType = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.AdvanceType)
                        tmp.AdvanceVector = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.AdvanceVector)
                        tmp.RangeIncType = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.RangeIncType)
                        tmp.MdType = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MdType)
                        tmp.RoundRule = CInt(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.RoundRule, 0))
                        tmp.PayClass = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PayClass)
                        tmp.StepIncType = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.StepIncType)
                        tmp.CalcPriority = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.CalcPriority)
                        ' DefaultCalendar and FaCutoffDate switch to the COMP converters in this
                        ' layout, matching AuditTime and AuditDate above.
                        tmp.DefaultCalendar = CInt(QSSNETBase.QSSHPNET.COMPToVar(sHPInt.DefaultCalendar, 0))
                        tmp.FaCutoffDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.FaCutoffDate)
                        tmp.PaySchedule = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySchedule)
                        tmp.PayType = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PayType)
                        tmp.PayTypeBonusNlu = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PayTypeBonusNlu)
                        tmp.PayRate = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PayRate)
                        tmp.RetBaseRate = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.RetBaseRate)
                        tmp.PayCalcRule = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PayCalcRule)


                        ' The six PaySplitFlagNlu entries, suffixes 1 to 6 into indexes 0 to 5,
                        ' are copied as text exactly as in the QDBI branch.
                        tmp.PaySplitFlagNlu(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlagNlu_1)
                        tmp.PaySplitFlagNlu(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlagNlu_2)
                        tmp.PaySplitFlagNlu(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlagNlu_3)
                        tmp.PaySplitFlagNlu(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlagNlu_4)
                        tmp.PaySplitFlagNlu(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlagNlu_5)
                        tmp.PaySplitFlagNlu(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlagNlu_6)
                        tmp.IncStepValue = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.IncStepValue)
                        ' Cm4Base uses COMP3ToVar with 9 and 2, the same arguments as the
                        ' LongBonus entries, wrapped in CDbl.
                        tmp.Cm4Base = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.Cm4Base, 9, 2))


                        tmp.LongRule = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.LongRule)
                        tmp.BonRoundRule = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BonRoundRule)
                        ' Thirty-two BenMaskX entries follow, with BenMaskX_n going into
                        ' BenMaskX(n - 1), all as text.
                        tmp.BenMaskX(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_1)
                        tmp.BenMaskX(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_2)
                        tmp.BenMaskX(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_3)
                        tmp.BenMaskX(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_4)
                        tmp.BenMaskX(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_5)
                        tmp.BenMaskX(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_6)
                        tmp.BenMaskX(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_7)
                        tmp.BenMaskX(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_8)
                        tmp.BenMaskX(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_9)
                        tmp.BenMaskX(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_10)
                        tmp.BenMaskX(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_11)
                        tmp.BenMaskX(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_12)
                        tmp.BenMaskX(12) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_13)
                        tmp.BenMaskX(13) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_14)
                        tmp.BenMaskX(14) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_15)
                        tmp.BenMaskX(15) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_16)
                        tmp.BenMaskX(16) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_17)
                        tmp.BenMaskX(17) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_18)
                        tmp.BenMaskX(18) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_19)
                        tmp.BenMaskX(19) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_20)
                        tmp.BenMaskX(20) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_21)
                        tmp.BenMaskX(21) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_22)
                        tmp.BenMaskX(22) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_23)
                        tmp.BenMaskX(23) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_24)
                        tmp.BenMaskX(24) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_25)
                        tmp.BenMaskX(25) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_26)
                        tmp.BenMaskX(26) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_27)
                        tmp.BenMaskX(27) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_28)
                        tmp.BenMaskX(28) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_29)
                        tmp.BenMaskX(29) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_30)
                        tmp.BenMaskX(30) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_31)
                        tmp.BenMaskX(31) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX_32)
                        tmp.NopAdditional = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.NopAdditional)
                        tmp.NopOther = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.NopOther)
                        ' The three effective dates use COMPToVBDate, like the other dates in this
                        ' branch, and go into indexes 0 to 2.
                        tmp.EffectiveDate(0) = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.EffectiveDate_1)
                        tmp.EffectiveDate(1) = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.EffectiveDate_2)
                        tmp.EffectiveDate(2) = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.EffectiveDate_3)

                        tmp.DegreeBonusCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.DegreeBonusCode)
                        tmp.LongBonusCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.LongBonusCode)
                        ' BenMaskX2 is filled with the same thirty-two-entry shift as BenMaskX.
                        tmp.BenMaskX2(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_1)
                        tmp.BenMaskX2(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_2)
                        tmp.BenMaskX2(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_3)
                        tmp.BenMaskX2(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_4)
                        tmp.BenMaskX2(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_5)
                        tmp.BenMaskX2(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_6)
                        tmp.BenMaskX2(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_7)
                        tmp.BenMaskX2(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_8)
                        tmp.BenMaskX2(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_9)
                        tmp.BenMaskX2(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_10)
                        tmp.BenMaskX2(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_11)
                        tmp.BenMaskX2(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_12)
                        tmp.BenMaskX2(12) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_13)
                        tmp.BenMaskX2(13) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_14)
                        tmp.BenMaskX2(14) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_15)
                        tmp.BenMaskX2(15) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_16)
                        tmp.BenMaskX2(16) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_17)
                        tmp.BenMaskX2(17) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_18)
                        tmp.BenMaskX2(18) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_19)
                        tmp.BenMaskX2(19) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_20)
                        tmp.BenMaskX2(20) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_21)
                        tmp.BenMaskX2(21) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_22)
                        tmp.BenMaskX2(22) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_23)
                        tmp.BenMaskX2(23) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_24)
                        tmp.BenMaskX2(24) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_25)
                        tmp.BenMaskX2(25) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_26)
                        tmp.BenMaskX2(26) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_27)
                        tmp.BenMaskX2(27) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_28)
                        tmp.BenMaskX2(28) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_29)
                        tmp.BenMaskX2(29) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_30)
                        tmp.BenMaskX2(30) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_31)
                        tmp.BenMaskX2(31) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_32)
                        ' Rfu38 is assigned only on this path; a QDBI parse leaves it as the
                        ' constructor set it, so what Rfu38 holds depends on the layout chosen.
                        tmp.Rfu38 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.Rfu38)

                End Select

                ' The result is assigned through the function name only after every member of the
                ' chosen branch has converted without error. The method has no other exit that
                ' sets it.
                FromString = tmp
            Catch ex As System.Exception
                ' The error text is built from the exception message and stack trace and shown
                ' with MsgBox first. MsgBox waits until the box is dismissed before the throw on
                ' the next line runs.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_SCHEDULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The same text is then thrown as a new ApplicationException. The caught exception
                ' is not attached as its InnerException, so callers receive the message and stack
                ' trace only inside this string, and a handler looking for the original exception
                ' type will not find it.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_SCHEDULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
End Class
