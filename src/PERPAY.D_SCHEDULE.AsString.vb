' Serializes the schedule record held in this structure into a fixed-width string, in one of two
' layouts chosen by the format name passed in. For "QDBI" it fills the sQDBIInt buffer; for any
' other name it fills sHPInt. In both cases the buffer's own AsString produces the returned text.
' String members are guarded against Nothing, while numeric, date and array members go straight to
' their converters. Any failure is shown in a message box and then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

	Partial Public Structure D_SCHEDULE
		Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		'''   Returns the file data as a padded string
		''' </summary>
		''' <param name="DataFormatString">The data format of the file</param>
		''' <returns>The file data as a string</returns>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' The comparison upper-cases and trims first, so " qdbi " becomes "QDBI" and takes
			' this branch. Any other value, including an empty string, falls through to the sHPInt
			' layout in the Else branch.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				' One handler covers every conversion below. Whichever field fails first, the
				' error leaves through the same message box and rethrow.
				Try
					' Values are written into the structure's own sQDBIInt member rather than a
					' local copy. After the call, that buffer still holds the values from this
					' serialization.
					With sQDBIInt
						' A Nothing string is replaced by blanks of the field width, because
						' calling PadRight on Nothing would throw. The same guard repeats for
						' every string member in both branches.
						If DiNo Is Nothing Then
							' In this layout, DiNo is three wide and goes through InflateString
							' with a "0" argument, not VBStrToHPStr. The other layout stores it
							' two wide.
							.DiNo = InflateString(Space(3), 3, "0", False)
						Else
							' PadRight only lengthens. "7" becomes "7" plus two spaces, but a
							' value longer than three characters reaches InflateString
							' unshortened.
							.DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
						End If
						' YrNo is four wide here and converted by VBStrToQDBIYear with the "XXXX"
						' argument. The other layout keeps YrNo as a plain two-wide string.
						If YrNo Is Nothing Then
							' A missing year is passed as four blanks, so the year converter
							' always receives a four-character input when the value is Nothing.
							.YrNo = VBStrToQDBIYear(Space(4), "XXXX")
						Else
							.YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
						End If
						If No Is Nothing Then
							' No is padded to three characters but converted with a width argument
							' of 2. The other layout pads and converts No at 2.
							.No = VBStrToHPStr(Space(3), 2)
						Else
							.No = VBStrToHPStr(No.PadRight(3), 2)
						End If
						If ModelNo Is Nothing Then
							.ModelNo = VBStrToHPStr(Space(2), 2)
						Else
							.ModelNo = VBStrToHPStr(ModelNo.PadRight(2), 2)
						End If
						If BuNo Is Nothing Then
							.BuNo = VBStrToHPStr(Space(2), 2)
						Else
							.BuNo = VBStrToHPStr(BuNo.PadRight(2), 2)
						End If
						' Name is the widest text member in both layouts. For example, "SMITH" is
						' padded with 25 spaces to 30 characters before conversion.
						If Name Is Nothing Then
							.Name = VBStrToHPStr(Space(30), 30)
						Else
							.Name = VBStrToHPStr(Name.PadRight(30), 30)
						End If
						' Numeric members skip the Nothing guard and are handed to the converter
						' as they are. Pay amounts pass the arguments 5, 2, the same as the COMP3
						' calls in the other layout.
						.MasterPay = VarToQDBISignedNum(MasterPay, 5, 2)
						.DoctorPay = VarToQDBISignedNum(DoctorPay, 5, 2)
						' Array slots 0 through 9 map to the one-based members LongBonus_1 through
						' LongBonus_10. The array must have at least ten elements; a shorter array
						' or Nothing throws, and the Catch below reports it.
						.LongBonus_1 = VarToQDBISignedNum(LongBonus(0), 9, 2)
						.LongBonus_2 = VarToQDBISignedNum(LongBonus(1), 9, 2)
						.LongBonus_3 = VarToQDBISignedNum(LongBonus(2), 9, 2)
						.LongBonus_4 = VarToQDBISignedNum(LongBonus(3), 9, 2)
						.LongBonus_5 = VarToQDBISignedNum(LongBonus(4), 9, 2)
						.LongBonus_6 = VarToQDBISignedNum(LongBonus(5), 9, 2)
						.LongBonus_7 = VarToQDBISignedNum(LongBonus(6), 9, 2)
						.LongBonus_8 = VarToQDBISignedNum(LongBonus(7), 9, 2)
						.LongBonus_9 = VarToQDBISignedNum(LongBonus(8), 9, 2)
						.LongBonus_10 = VarToQDBISignedNum(LongBonus(9), 9, 2)
						.MiscBonus = VarToQDBISignedNum(MiscBonus, 5, 2)
						' CalcDefinition uses the unsigned converter with arguments 4, 0. The
						' other layout uses VarToCOMP with the same arguments.
						.CalcDefinition = VarToHPUnsignedNum(CalcDefinition, 4, 0)
						If FteFactor Is Nothing Then
							.FteFactor = VBStrToHPStr(Space(1), 1)
						Else
							.FteFactor = VBStrToHPStr(FteFactor.PadRight(1), 1)
						End If
						If CalcIncrease Is Nothing Then
							.CalcIncrease = VBStrToHPStr(Space(1), 1)
						Else
							.CalcIncrease = VBStrToHPStr(CalcIncrease.PadRight(1), 1)
						End If
						If MaxStep Is Nothing Then
							.MaxStep = VBStrToHPStr(Space(2), 2)
						Else
							.MaxStep = VBStrToHPStr(MaxStep.PadRight(2), 2)
						End If
						If BegStep Is Nothing Then
							.BegStep = VBStrToHPStr(Space(2), 2)
						Else
							.BegStep = VBStrToHPStr(BegStep.PadRight(2), 2)
						End If
						' Both percent fields pass the arguments 3, 4 rather than the 5, 2 used
						' for pay amounts.
						.StepIncPercent = VarToQDBISignedNum(StepIncPercent, 3, 4)
						.RangeIncPercent = VarToQDBISignedNum(RangeIncPercent, 3, 4)
						' LongInc slots 0 through 9 fill LongInc_1 through LongInc_10 with the
						' unsigned converter. These ten lines are identical in both layouts.
						.LongInc_1 = VarToHPUnsignedNum(LongInc(0), 2, 0)
						.LongInc_2 = VarToHPUnsignedNum(LongInc(1), 2, 0)
						.LongInc_3 = VarToHPUnsignedNum(LongInc(2), 2, 0)
						.LongInc_4 = VarToHPUnsignedNum(LongInc(3), 2, 0)
						.LongInc_5 = VarToHPUnsignedNum(LongInc(4), 2, 0)
						.LongInc_6 = VarToHPUnsignedNum(LongInc(5), 2, 0)
						.LongInc_7 = VarToHPUnsignedNum(LongInc(6), 2, 0)
						.LongInc_8 = VarToHPUnsignedNum(LongInc(7), 2, 0)
						.LongInc_9 = VarToHPUnsignedNum(LongInc(8), 2, 0)
						.LongInc_10 = VarToHPUnsignedNum(LongInc(9), 2, 0)
						If PctFlag Is Nothing Then
							.PctFlag = VBStrToHPStr(Space(1), 1)
						Else
							.PctFlag = VBStrToHPStr(PctFlag.PadRight(1), 1)
						End If
						If RangeType Is Nothing Then
							.RangeType = VBStrToHPStr(Space(1), 1)
						Else
							.RangeType = VBStrToHPStr(RangeType.PadRight(1), 1)
						End If
						If Kind Is Nothing Then
							.Kind = VBStrToHPStr(Space(1), 1)
						Else
							.Kind = VBStrToHPStr(Kind.PadRight(1), 1)
						End If
						If AdvanceType Is Nothing Then
							.AdvanceType = VBStrToHPStr(Space(1), 1)
						Else
							.AdvanceType = VBStrToHPStr(AdvanceType.PadRight(1), 1)
						End If
						If AdvanceVector Is Nothing Then
							.AdvanceVector = VBStrToHPStr(Space(1), 1)
						Else
							.AdvanceVector = VBStrToHPStr(AdvanceVector.PadRight(1), 1)
						End If
						If RangeIncType Is Nothing Then
							.RangeIncType = VBStrToHPStr(Space(1), 1)
						Else
							.RangeIncType = VBStrToHPStr(RangeIncType.PadRight(1), 1)
						End If
						If MdType Is Nothing Then
							.MdType = VBStrToHPStr(Space(1), 1)
						Else
							.MdType = VBStrToHPStr(MdType.PadRight(1), 1)
						End If
						' RoundRule is numeric and uses the arguments 1, 0, with no Nothing guard.
						.RoundRule = VarToHPUnsignedNum(RoundRule, 1, 0)
						If PayClass Is Nothing Then
							.PayClass = VBStrToHPStr(Space(2), 2)
						Else
							.PayClass = VBStrToHPStr(PayClass.PadRight(2), 2)
						End If
						If StepIncType Is Nothing Then
							.StepIncType = VBStrToHPStr(Space(1), 1)
						Else
							.StepIncType = VBStrToHPStr(StepIncType.PadRight(1), 1)
						End If
						If CalcPriority Is Nothing Then
							.CalcPriority = VBStrToHPStr(Space(1), 1)
						Else
							.CalcPriority = VBStrToHPStr(CalcPriority.PadRight(1), 1)
						End If
						.DefaultCalendar = VarToHPUnsignedNum(DefaultCalendar, 4, 0)
						' Date members are converted directly with no Nothing check. This layout
						' uses VBDateToHPUnsignedNum, while the other uses VBDateToCOMP.
						.FaCutoffDate = VBDateToHPUnsignedNum(FaCutoffDate)
						If PaySchedule Is Nothing Then
							.PaySchedule = VBStrToHPStr(Space(6), 6)
						Else
							.PaySchedule = VBStrToHPStr(PaySchedule.PadRight(6), 6)
						End If
						If PayType Is Nothing Then
							.PayType = VBStrToHPStr(Space(4), 4)
						Else
							.PayType = VBStrToHPStr(PayType.PadRight(4), 4)
						End If
						If PayTypeBonus Is Nothing Then
							.PayTypeBonus = VBStrToHPStr(Space(4), 4)
						Else
							.PayTypeBonus = VBStrToHPStr(PayTypeBonus.PadRight(4), 4)
						End If
						If PayRate Is Nothing Then
							.PayRate = VBStrToHPStr(Space(2), 2)
						Else
							.PayRate = VBStrToHPStr(PayRate.PadRight(2), 2)
						End If
						If RetBaseRate Is Nothing Then
							.RetBaseRate = VBStrToHPStr(Space(2), 2)
						Else
							.RetBaseRate = VBStrToHPStr(RetBaseRate.PadRight(2), 2)
						End If
						If PayCalcRule Is Nothing Then
							.PayCalcRule = VBStrToHPStr(Space(2), 2)
						Else
							.PayCalcRule = VBStrToHPStr(PayCalcRule.PadRight(2), 2)
						End If
						' PaySplitFlag indexes 0 through 5 feed PaySplitFlag_1 through
						' PaySplitFlag_6. Each element gets its own Nothing guard, but the array
						' itself must exist and hold at least six elements.
						If PaySplitFlag(0) Is Nothing Then
							.PaySplitFlag_1 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_1 = VBStrToHPStr(PaySplitFlag(0).PadRight(1), 1)
						End If
						If PaySplitFlag(1) Is Nothing Then
							.PaySplitFlag_2 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_2 = VBStrToHPStr(PaySplitFlag(1).PadRight(1), 1)
						End If
						If PaySplitFlag(2) Is Nothing Then
							.PaySplitFlag_3 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_3 = VBStrToHPStr(PaySplitFlag(2).PadRight(1), 1)
						End If
						If PaySplitFlag(3) Is Nothing Then
							.PaySplitFlag_4 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_4 = VBStrToHPStr(PaySplitFlag(3).PadRight(1), 1)
						End If
						If PaySplitFlag(4) Is Nothing Then
							.PaySplitFlag_5 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_5 = VBStrToHPStr(PaySplitFlag(4).PadRight(1), 1)
						End If
						If PaySplitFlag(5) Is Nothing Then
							.PaySplitFlag_6 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_6 = VBStrToHPStr(PaySplitFlag(5).PadRight(1), 1)
						End If
						' In this layout IncStepValue is a numeric field, so blanks or the padded
						' text go to VarToHPUnsignedNum. The other layout stores it as a two-wide
						' string.
						If IncStepValue Is Nothing Then
							.IncStepValue = VarToHPUnsignedNum(Space(2), 2, 0)
						Else
							.IncStepValue = VarToHPUnsignedNum(IncStepValue.PadRight(2), 2, 0)
						End If
						If BenTable Is Nothing Then
							.BenTable = VBStrToHPStr(Space(1), 1)
						Else
							.BenTable = VBStrToHPStr(BenTable.PadRight(1), 1)
						End If
						If LongRule Is Nothing Then
							.LongRule = VBStrToHPStr(Space(1), 1)
						Else
							.LongRule = VBStrToHPStr(LongRule.PadRight(1), 1)
						End If
						If LongExt Is Nothing Then
							.LongExt = VBStrToHPStr(Space(1), 1)
						Else
							.LongExt = VBStrToHPStr(LongExt.PadRight(1), 1)
						End If
						' AuditId is eight wide here and four wide in the other layout, so the
						' same value pads differently in each.
						If AuditId Is Nothing Then
							.AuditId = VBStrToHPStr(Space(8), 8)
						Else
							.AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
						End If
						.AuditDate = VBDateToHPUnsignedNum(AuditDate)
						.AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
						' LongBonus2 and LongInc2 appear only in this layout. Each needs at least
						' five elements, mapped from indexes 0 through 4 to suffixes 1 through 5.
						.LongBonus2_1 = VarToQDBISignedNum(LongBonus2(0), 9, 2)
						.LongBonus2_2 = VarToQDBISignedNum(LongBonus2(1), 9, 2)
						.LongBonus2_3 = VarToQDBISignedNum(LongBonus2(2), 9, 2)
						.LongBonus2_4 = VarToQDBISignedNum(LongBonus2(3), 9, 2)
						.LongBonus2_5 = VarToQDBISignedNum(LongBonus2(4), 9, 2)
						.LongInc2_1 = VarToHPUnsignedNum(LongInc2(0), 2, 0)
						.LongInc2_2 = VarToHPUnsignedNum(LongInc2(1), 2, 0)
						.LongInc2_3 = VarToHPUnsignedNum(LongInc2(2), 2, 0)
						.LongInc2_4 = VarToHPUnsignedNum(LongInc2(3), 2, 0)
						.LongInc2_5 = VarToHPUnsignedNum(LongInc2(4), 2, 0)
						' BenMask1 and BenMask2 are 32-wide text members that only this layout
						' carries. The other layout has Ben64Active instead.
						If BenMask1 Is Nothing Then
							.BenMask1 = VBStrToHPStr(Space(32), 32)
						Else
							.BenMask1 = VBStrToHPStr(BenMask1.PadRight(32), 32)
						End If
						If BenMask2 Is Nothing Then
							.BenMask2 = VBStrToHPStr(Space(32), 32)
						Else
							.BenMask2 = VBStrToHPStr(BenMask2.PadRight(32), 32)
						End If
					End With
					' The returned text comes entirely from the buffer's own AsString, after every
					' member above has been assigned. Skipping an assignment would leave that
					' member's earlier value in the output.
					AsString = sQDBIInt.AsString()
				Catch ex As Exception
					' The message box is modal, so the rethrow below waits until the user
					' dismisses it.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' The new exception carries the original message and stack trace as text only.
					' The original exception object is not attached, so callers see just an
					' ApplicationException.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				' The Else branch uses the same handler and message text as the QDBI branch. A
				' caller cannot tell from the exception which layout failed.
				Try
					' Values are written into the structure's sHPInt member and remain there after
					' the call.
					With sHPInt
						' In this layout, DiNo is a plain two-wide string with no InflateString
						' step.
						If DiNo Is Nothing Then
							.DiNo = VBStrToHPStr(Space(2), 2)
						Else
							.DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
						End If
						If YrNo Is Nothing Then
							.YrNo = VBStrToHPStr(Space(2), 2)
						Else
							.YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
						End If
						' No is padded and converted at width 2 here, matching its pad width.
						If No Is Nothing Then
							.No = VBStrToHPStr(Space(2), 2)
						Else
							.No = VBStrToHPStr(No.PadRight(2), 2)
						End If
						If ModelNo Is Nothing Then
							.ModelNo = VBStrToHPStr(Space(2), 2)
						Else
							.ModelNo = VBStrToHPStr(ModelNo.PadRight(2), 2)
						End If
						' DiNoX and YrNoX exist only in this layout. Like other strings, they
						' default to blanks when Nothing.
						If DiNoX Is Nothing Then
							.DiNoX = VBStrToHPStr(Space(2), 2)
						Else
							.DiNoX = VBStrToHPStr(DiNoX.PadRight(2), 2)
						End If
						If YrNoX Is Nothing Then
							.YrNoX = VBStrToHPStr(Space(2), 2)
						Else
							.YrNoX = VBStrToHPStr(YrNoX.PadRight(2), 2)
						End If
						If BuNo Is Nothing Then
							.BuNo = VBStrToHPStr(Space(2), 2)
						Else
							.BuNo = VBStrToHPStr(BuNo.PadRight(2), 2)
						End If
						If Name Is Nothing Then
							.Name = VBStrToHPStr(Space(30), 30)
						Else
							.Name = VBStrToHPStr(Name.PadRight(30), 30)
						End If
						' Pay amounts and bonuses use VarToCOMP3 here, keeping the same arguments
						' as the QDBI branch: 5, 2 for pay and 9, 2 for the LongBonus slots.
						.MasterPay = VarToCOMP3(MasterPay, 5, 2)
						.DoctorPay = VarToCOMP3(DoctorPay, 5, 2)
						.LongBonus_1 = VarToCOMP3(LongBonus(0), 9, 2)
						.LongBonus_2 = VarToCOMP3(LongBonus(1), 9, 2)
						.LongBonus_3 = VarToCOMP3(LongBonus(2), 9, 2)
						.LongBonus_4 = VarToCOMP3(LongBonus(3), 9, 2)
						.LongBonus_5 = VarToCOMP3(LongBonus(4), 9, 2)
						.LongBonus_6 = VarToCOMP3(LongBonus(5), 9, 2)
						.LongBonus_7 = VarToCOMP3(LongBonus(6), 9, 2)
						.LongBonus_8 = VarToCOMP3(LongBonus(7), 9, 2)
						.LongBonus_9 = VarToCOMP3(LongBonus(8), 9, 2)
						.LongBonus_10 = VarToCOMP3(LongBonus(9), 9, 2)
						.MiscBonus = VarToCOMP3(MiscBonus, 5, 2)
						' Whole-number fields such as CalcDefinition, DefaultCalendar and the Word
						' members use VarToCOMP with the arguments 4, 0.
						.CalcDefinition = VarToCOMP(CalcDefinition, 4, 0)
						If FteFactor Is Nothing Then
							.FteFactor = VBStrToHPStr(Space(1), 1)
						Else
							.FteFactor = VBStrToHPStr(FteFactor.PadRight(1), 1)
						End If
						If CalcIncrease Is Nothing Then
							.CalcIncrease = VBStrToHPStr(Space(1), 1)
						Else
							.CalcIncrease = VBStrToHPStr(CalcIncrease.PadRight(1), 1)
						End If
						If MaxStep Is Nothing Then
							.MaxStep = VBStrToHPStr(Space(2), 2)
						Else
							.MaxStep = VBStrToHPStr(MaxStep.PadRight(2), 2)
						End If
						If BegStep Is Nothing Then
							.BegStep = VBStrToHPStr(Space(2), 2)
						Else
							.BegStep = VBStrToHPStr(BegStep.PadRight(2), 2)
						End If
						' The percent fields keep the arguments 3, 4, now passed to VarToCOMP3.
						.StepIncPercent = VarToCOMP3(StepIncPercent, 3, 4)
						.RangeIncPercent = VarToCOMP3(RangeIncPercent, 3, 4)
						' LongInc still uses VarToHPUnsignedNum in this layout, unlike the other
						' numeric fields here that switch to COMP converters.
						.LongInc_1 = VarToHPUnsignedNum(LongInc(0), 2, 0)
						.LongInc_2 = VarToHPUnsignedNum(LongInc(1), 2, 0)
						.LongInc_3 = VarToHPUnsignedNum(LongInc(2), 2, 0)
						.LongInc_4 = VarToHPUnsignedNum(LongInc(3), 2, 0)
						.LongInc_5 = VarToHPUnsignedNum(LongInc(4), 2, 0)
						.LongInc_6 = VarToHPUnsignedNum(LongInc(5), 2, 0)
						.LongInc_7 = VarToHPUnsignedNum(LongInc(6), 2, 0)
						.LongInc_8 = VarToHPUnsignedNum(LongInc(7), 2, 0)
						.LongInc_9 = VarToHPUnsignedNum(LongInc(8), 2, 0)
						.LongInc_10 = VarToHPUnsignedNum(LongInc(9), 2, 0)
						If PctFlag Is Nothing Then
							.PctFlag = VBStrToHPStr(Space(1), 1)
						Else
							.PctFlag = VBStrToHPStr(PctFlag.PadRight(1), 1)
						End If
						If RangeType Is Nothing Then
							.RangeType = VBStrToHPStr(Space(1), 1)
						Else
							.RangeType = VBStrToHPStr(RangeType.PadRight(1), 1)
						End If
						If Kind Is Nothing Then
							.Kind = VBStrToHPStr(Space(1), 1)
						Else
							.Kind = VBStrToHPStr(Kind.PadRight(1), 1)
						End If
						If AdvanceType Is Nothing Then
							.AdvanceType = VBStrToHPStr(Space(1), 1)
						Else
							.AdvanceType = VBStrToHPStr(AdvanceType.PadRight(1), 1)
						End If
						' Word1 and Word2 appear only in this layout. They sit between AdvanceType
						' and AdvanceVector in the assignment sequence.
						.Word1 = VarToCOMP(Word1, 4, 0)
						.Word2 = VarToCOMP(Word2, 4, 0)
						If AdvanceVector Is Nothing Then
							.AdvanceVector = VBStrToHPStr(Space(1), 1)
						Else
							.AdvanceVector = VBStrToHPStr(AdvanceVector.PadRight(1), 1)
						End If
						If RangeIncType Is Nothing Then
							.RangeIncType = VBStrToHPStr(Space(1), 1)
						Else
							.RangeIncType = VBStrToHPStr(RangeIncType.PadRight(1), 1)
						End If
						If MdType Is Nothing Then
							.MdType = VBStrToHPStr(Space(1), 1)
						Else
							.MdType = VBStrToHPStr(MdType.PadRight(1), 1)
						End If
						.RoundRule = VarToHPUnsignedNum(RoundRule, 1, 0)
						If PayClass Is Nothing Then
							.PayClass = VBStrToHPStr(Space(2), 2)
						Else
							.PayClass = VBStrToHPStr(PayClass.PadRight(2), 2)
						End If
						If StepIncType Is Nothing Then
							.StepIncType = VBStrToHPStr(Space(1), 1)
						Else
							.StepIncType = VBStrToHPStr(StepIncType.PadRight(1), 1)
						End If
						If CalcPriority Is Nothing Then
							.CalcPriority = VBStrToHPStr(Space(1), 1)
						Else
							.CalcPriority = VBStrToHPStr(CalcPriority.PadRight(1), 1)
						End If
						.DefaultCalendar = VarToCOMP(DefaultCalendar, 4, 0)
						' Dates go through VBDateToCOMP here with no Nothing check.
						.FaCutoffDate = VBDateToCOMP(FaCutoffDate)
						If PaySchedule Is Nothing Then
							.PaySchedule = VBStrToHPStr(Space(6), 6)
						Else
							.PaySchedule = VBStrToHPStr(PaySchedule.PadRight(6), 6)
						End If
						If PayType Is Nothing Then
							.PayType = VBStrToHPStr(Space(4), 4)
						Else
							.PayType = VBStrToHPStr(PayType.PadRight(4), 4)
						End If
						If PayTypeBonus Is Nothing Then
							.PayTypeBonus = VBStrToHPStr(Space(4), 4)
						Else
							.PayTypeBonus = VBStrToHPStr(PayTypeBonus.PadRight(4), 4)
						End If
						If PayRate Is Nothing Then
							.PayRate = VBStrToHPStr(Space(2), 2)
						Else
							.PayRate = VBStrToHPStr(PayRate.PadRight(2), 2)
						End If
						If RetBaseRate Is Nothing Then
							.RetBaseRate = VBStrToHPStr(Space(2), 2)
						Else
							.RetBaseRate = VBStrToHPStr(RetBaseRate.PadRight(2), 2)
						End If
						If PayCalcRule Is Nothing Then
							.PayCalcRule = VBStrToHPStr(Space(2), 2)
						Else
							.PayCalcRule = VBStrToHPStr(PayCalcRule.PadRight(2), 2)
						End If
						If PaySplitFlag(0) Is Nothing Then
							.PaySplitFlag_1 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_1 = VBStrToHPStr(PaySplitFlag(0).PadRight(1), 1)
						End If
						If PaySplitFlag(1) Is Nothing Then
							.PaySplitFlag_2 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_2 = VBStrToHPStr(PaySplitFlag(1).PadRight(1), 1)
						End If
						If PaySplitFlag(2) Is Nothing Then
							.PaySplitFlag_3 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_3 = VBStrToHPStr(PaySplitFlag(2).PadRight(1), 1)
						End If
						If PaySplitFlag(3) Is Nothing Then
							.PaySplitFlag_4 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_4 = VBStrToHPStr(PaySplitFlag(3).PadRight(1), 1)
						End If
						If PaySplitFlag(4) Is Nothing Then
							.PaySplitFlag_5 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_5 = VBStrToHPStr(PaySplitFlag(4).PadRight(1), 1)
						End If
						If PaySplitFlag(5) Is Nothing Then
							.PaySplitFlag_6 = VBStrToHPStr(Space(1), 1)
						Else
							.PaySplitFlag_6 = VBStrToHPStr(PaySplitFlag(5).PadRight(1), 1)
						End If
						' IncStepValue is treated as text here via VBStrToHPStr, whereas the QDBI
						' branch converts it as a number.
						If IncStepValue Is Nothing Then
							.IncStepValue = VBStrToHPStr(Space(2), 2)
						Else
							.IncStepValue = VBStrToHPStr(IncStepValue.PadRight(2), 2)
						End If
						' Word3, Word4 and Ben64Active are members only this layout fills.
						.Word3 = VarToCOMP(Word3, 4, 0)
						.Word4 = VarToCOMP(Word4, 4, 0)
						If Ben64Active Is Nothing Then
							.Ben64Active = VBStrToHPStr(Space(1), 1)
						Else
							.Ben64Active = VBStrToHPStr(Ben64Active.PadRight(1), 1)
						End If
						If BenTable Is Nothing Then
							.BenTable = VBStrToHPStr(Space(1), 1)
						Else
							.BenTable = VBStrToHPStr(BenTable.PadRight(1), 1)
						End If
						If LongRule Is Nothing Then
							.LongRule = VBStrToHPStr(Space(1), 1)
						Else
							.LongRule = VBStrToHPStr(LongRule.PadRight(1), 1)
						End If
						If LongExt Is Nothing Then
							.LongExt = VBStrToHPStr(Space(1), 1)
						Else
							.LongExt = VBStrToHPStr(LongExt.PadRight(1), 1)
						End If
						' AuditId is four wide here. For example, a value of eight characters is
						' passed through unpadded and longer than the width argument.
						If AuditId Is Nothing Then
							.AuditId = VBStrToHPStr(Space(4), 4)
						Else
							.AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
						End If
						' Audit date and time use the COMP converters. The time passes the
						' arguments 8, 0, as in the QDBI branch.
						.AuditDate = VBDateToCOMP(AuditDate)
						.AuditTime = VarToCOMP(AuditTime, 8, 0)
					End With
					' As in the QDBI branch, the returned string comes from the filled buffer's
					' own AsString.
					AsString = sHPInt.AsString()
				Catch ex As Exception
					' The message box text matches the QDBI branch exactly, so it does not show
					' which layout was being built.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' Only the message and stack trace text survive in the rethrown
					' ApplicationException; the original exception object is not attached.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function

	End Structure

End Class
