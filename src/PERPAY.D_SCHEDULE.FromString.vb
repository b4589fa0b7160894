Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    '##### D_Schedule Working Storage Structure ##################################################################################################
    Partial Public Structure D_SCHEDULE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_Schedule from one record string. The layout that is read depends on
        ''' DataFormatString: "QDBI" selects one layout and every other value selects the other.
        ''' Each branch first parses the whole string into a layout structure, then copies each
        ''' field across through a QSSHPNET converter chosen by that field's encoding. The instance
        ''' it is called on is not returned; the result is a separate value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_Schedule
            Try

                ' Every field starts from whatever the D_Schedule(Nothing) constructor sets.
                ' Fields that the chosen branch skips keep those starting values in the returned
                ' record.
                Dim RetVal As New D_Schedule(Nothing)

                ' The match ignores case and surrounding spaces, so " qdbi " becomes "QDBI" and
                ' takes the first branch. Values such as "HP" or "Qdbi2" fall to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt is not declared in this method, so the parsed layout is stored
                        ' outside the call. Each QDBI call overwrites what the previous call left
                        ' there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo is passed through DeflateString with 2, instead of the plain string
                        ' conversion the other branch uses.
                        RetVal.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2)
                        ' YrNo goes through a converter specific to QDBI years. The other branch
                        ' reads it as plain text.
                        RetVal.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo)
                        RetVal.No = QSSHPNET.HPStrToVBStr(sQDBIInt.No)
                        RetVal.ModelNo = QSSHPNET.HPStrToVBStr(sQDBIInt.ModelNo)
                        ' In this layout DiNoX and YrNoX have no source fields of their own. They
                        ' are filled from the same DiNo and YrNo values with the same conversions,
                        ' so each pair always holds equal values after a QDBI read.
                        RetVal.DiNoX = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2)
                        RetVal.YrNoX = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo)
                        RetVal.BuNo = QSSHPNET.HPStrToVBStr(sQDBIInt.BuNo)
                        RetVal.Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        ' Signed money amounts pass 2 as the second argument. The percent fields
                        ' further down pass 4, so the two kinds are not converted alike.
                        RetVal.MasterPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MasterPay, 2)
                        RetVal.DoctorPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DoctorPay, 2)
                        ' The numbered source fields are 1-based and the array is 0-based:
                        ' LongBonus_1 lands in index 0 and LongBonus_10 in index 9. Adding a slot
                        ' means extending both the layout and the array.
                        RetVal.LongBonus(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_1, 2)
                        RetVal.LongBonus(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_2, 2)
                        RetVal.LongBonus(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_3, 2)
                        RetVal.LongBonus(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_4, 2)
                        RetVal.LongBonus(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_5, 2)
                        RetVal.LongBonus(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_6, 2)
                        RetVal.LongBonus(6) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_7, 2)
                        RetVal.LongBonus(7) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_8, 2)
                        RetVal.LongBonus(8) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_9, 2)
                        RetVal.LongBonus(9) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus_10, 2)
                        RetVal.MiscBonus = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MiscBonus, 2)
                        ' CalcDefinition, RoundRule, DefaultCalendar, AuditTime and the LongInc
                        ' entries are read as unsigned numbers with 0 passed as the second
                        ' argument.
                        RetVal.CalcDefinition = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.CalcDefinition, 0)
                        RetVal.FteFactor = QSSHPNET.HPStrToVBStr(sQDBIInt.FteFactor)
                        RetVal.CalcIncrease = QSSHPNET.HPStrToVBStr(sQDBIInt.CalcIncrease)
                        RetVal.MaxStep = QSSHPNET.HPStrToVBStr(sQDBIInt.MaxStep)
                        RetVal.BegStep = QSSHPNET.HPStrToVBStr(sQDBIInt.BegStep)
                        ' StepIncPercent and RangeIncPercent pass 4 where the money fields pass 2.
                        ' Changing that argument changes how the percent value is read.
                        RetVal.StepIncPercent = QSSHPNET.QDBISignedNumToVar(sQDBIInt.StepIncPercent, 4)
                        RetVal.RangeIncPercent = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RangeIncPercent, 4)
                        ' LongInc_1 to LongInc_10 map to indexes 0 to 9, the same offset used for
                        ' LongBonus.
                        RetVal.LongInc(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_1, 0)
                        RetVal.LongInc(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_2, 0)
                        RetVal.LongInc(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_3, 0)
                        RetVal.LongInc(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_4, 0)
                        RetVal.LongInc(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_5, 0)
                        RetVal.LongInc(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_6, 0)
                        RetVal.LongInc(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_7, 0)
                        RetVal.LongInc(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_8, 0)
                        RetVal.LongInc(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_9, 0)
                        RetVal.LongInc(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc_10, 0)
                        RetVal.PctFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PctFlag)
                        RetVal.RangeType = QSSHPNET.HPStrToVBStr(sQDBIInt.RangeType)
                        RetVal.Kind = QSSHPNET.HPStrToVBStr(sQDBIInt.Kind)
                        RetVal.AdvanceType = QSSHPNET.HPStrToVBStr(sQDBIInt.AdvanceType)
                        'RetVal.Word1 = cannot restore due to being converted from Binary
                        'RetVal.Word2 = cannot restore due to being converted from Binary
                        RetVal.AdvanceVector = QSSHPNET.HPStrToVBStr(sQDBIInt.AdvanceVector)
                        RetVal.RangeIncType = QSSHPNET.HPStrToVBStr(sQDBIInt.RangeIncType)
                        RetVal.MdType = QSSHPNET.HPStrToVBStr(sQDBIInt.MdType)
                        RetVal.RoundRule = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RoundRule, 0)
                        RetVal.PayClass = QSSHPNET.HPStrToVBStr(sQDBIInt.PayClass)
                        RetVal.StepIncType = QSSHPNET.HPStrToVBStr(sQDBIInt.StepIncType)
                        RetVal.CalcPriority = QSSHPNET.HPStrToVBStr(sQDBIInt.CalcPriority)
                        RetVal.DefaultCalendar = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DefaultCalendar, 0)
                        ' Dates here come from unsigned numbers through HPUnsignedNumToVBDate. The
                        ' other branch uses COMPToVBDate for the same two date fields.
                        RetVal.FaCutoffDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FaCutoffDate)
                        RetVal.PaySchedule = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySchedule)
                        RetVal.PayType = QSSHPNET.HPStrToVBStr(sQDBIInt.PayType)
                        RetVal.PayTypeBonus = QSSHPNET.HPStrToVBStr(sQDBIInt.PayTypeBonus)
                        RetVal.PayRate = QSSHPNET.HPStrToVBStr(sQDBIInt.PayRate)
                        RetVal.RetBaseRate = QSSHPNET.HPStrToVBStr(sQDBIInt.RetBaseRate)
                        RetVal.PayCalcRule = QSSHPNET.HPStrToVBStr(sQDBIInt.PayCalcRule)
                        RetVal.PaySplitFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlag_1)
                        RetVal.PaySplitFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlag_2)
                        RetVal.PaySplitFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlag_3)
                        RetVal.PaySplitFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlag_4)
                        RetVal.PaySplitFlag(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlag_5)
                        RetVal.PaySplitFlag(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySplitFlag_6)
                        ' IncStepValue is read as an unsigned number here but as text in the other
                        ' branch. Its content therefore depends on which format was read.
                        RetVal.IncStepValue = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.IncStepValue, 0)
                        'RetVal.Word3 = cannot restore due to being converted from Binary
                        'RetVal.Word4 = cannot restore due to being converted from Binary
                        'RetVal.Ben64Active = cannot restore due to being converted from Logical
                        RetVal.BenTable = QSSHPNET.HPStrToVBStr(sQDBIInt.BenTable)
                        RetVal.LongRule = QSSHPNET.HPStrToVBStr(sQDBIInt.LongRule)
                        RetVal.LongExt = QSSHPNET.HPStrToVBStr(sQDBIInt.LongExt)
                        RetVal.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        RetVal.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        RetVal.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        ' LongBonus2 and LongInc2 have five entries each and are filled only in
                        ' this branch. A non-QDBI read leaves them as the constructor set them.
                        RetVal.LongBonus2(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus2_1, 2)
                        RetVal.LongBonus2(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus2_2, 2)
                        RetVal.LongBonus2(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus2_3, 2)
                        RetVal.LongBonus2(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus2_4, 2)
                        RetVal.LongBonus2(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus2_5, 2)
                        RetVal.LongInc2(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc2_1, 0)
                        RetVal.LongInc2(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc2_2, 0)
                        RetVal.LongInc2(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc2_3, 0)
                        RetVal.LongInc2(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc2_4, 0)
                        RetVal.LongInc2(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LongInc2_5, 0)
                        ' BenMask1 and BenMask2 are also read only from the QDBI layout.
                        RetVal.BenMask1 = QSSHPNET.HPStrToVBStr(sQDBIInt.BenMask1)
                        RetVal.BenMask2 = QSSHPNET.HPStrToVBStr(sQDBIInt.BenMask2)
                    ' Covers every format other than QDBI. This branch sets Word1 to Word4 and
                    ' Ben64Active, which the QDBI branch skips. It does not set LongBonus2,
                    ' LongInc2, BenMask1 or BenMask2.
                    Case Else
                        ' As with sQDBIInt, the parsed layout is kept in sHPInt outside this
                        ' method and replaced on every non-QDBI call.
                        sHPInt = sHPInt.FromString(str)
                        ' DiNo, YrNo, DiNoX and YrNoX each come from their own field in this
                        ' layout, all through the plain string conversion.
                        RetVal.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        RetVal.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        RetVal.No = QSSHPNET.HPStrToVBStr(sHPInt.No)
                        RetVal.ModelNo = QSSHPNET.HPStrToVBStr(sHPInt.ModelNo)
                        RetVal.DiNoX = QSSHPNET.HPStrToVBStr(sHPInt.DiNoX)
                        RetVal.YrNoX = QSSHPNET.HPStrToVBStr(sHPInt.YrNoX)
                        RetVal.BuNo = QSSHPNET.HPStrToVBStr(sHPInt.BuNo)
                        RetVal.Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        ' MasterPay, DoctorPay and MiscBonus pass 5 and 2 to COMP3ToVar. The
                        ' LongBonus entries pass 9 and 2, and the percent fields pass 3 and 4.
                        ' Each pair must match that field's definition in the sHPInt layout.
                        RetVal.MasterPay = QSSHPNET.COMP3ToVar(sHPInt.MasterPay, 5, 2)
                        RetVal.DoctorPay = QSSHPNET.COMP3ToVar(sHPInt.DoctorPay, 5, 2)
                        ' Same 1-based to 0-based mapping as the QDBI branch: LongBonus_1 goes to
                        ' index 0.
                        RetVal.LongBonus(0) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_1, 9, 2)
                        RetVal.LongBonus(1) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_2, 9, 2)
                        RetVal.LongBonus(2) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_3, 9, 2)
                        RetVal.LongBonus(3) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_4, 9, 2)
                        RetVal.LongBonus(4) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_5, 9, 2)
                        RetVal.LongBonus(5) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_6, 9, 2)
                        RetVal.LongBonus(6) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_7, 9, 2)
                        RetVal.LongBonus(7) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_8, 9, 2)
                        RetVal.LongBonus(8) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_9, 9, 2)
                        RetVal.LongBonus(9) = QSSHPNET.COMP3ToVar(sHPInt.LongBonus_10, 9, 2)
                        RetVal.MiscBonus = QSSHPNET.COMP3ToVar(sHPInt.MiscBonus, 5, 2)
                        ' CalcDefinition is read with COMPToVar here and with HPUnsignedNumToVar
                        ' in the QDBI branch. Both pass 0.
                        RetVal.CalcDefinition = QSSHPNET.COMPToVar(sHPInt.CalcDefinition, 0)
                        RetVal.FteFactor = QSSHPNET.HPStrToVBStr(sHPInt.FteFactor)
                        RetVal.CalcIncrease = QSSHPNET.HPStrToVBStr(sHPInt.CalcIncrease)
                        RetVal.MaxStep = QSSHPNET.HPStrToVBStr(sHPInt.MaxStep)
                        RetVal.BegStep = QSSHPNET.HPStrToVBStr(sHPInt.BegStep)
                        ' Both percent fields pass 3 and 4, the same pair for each.
                        RetVal.StepIncPercent = QSSHPNET.COMP3ToVar(sHPInt.StepIncPercent, 3, 4)
                        RetVal.RangeIncPercent = QSSHPNET.COMP3ToVar(sHPInt.RangeIncPercent, 3, 4)
                        ' LongInc uses HPUnsignedNumToVar in both branches, unlike most numeric
                        ' fields, which switch converter with the format.
                        RetVal.LongInc(0) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_1, 0)
                        RetVal.LongInc(1) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_2, 0)
                        RetVal.LongInc(2) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_3, 0)
                        RetVal.LongInc(3) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_4, 0)
                        RetVal.LongInc(4) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_5, 0)
                        RetVal.LongInc(5) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_6, 0)
                        RetVal.LongInc(6) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_7, 0)
                        RetVal.LongInc(7) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_8, 0)
                        RetVal.LongInc(8) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_9, 0)
                        RetVal.LongInc(9) = QSSHPNET.HPUnsignedNumToVar(sHPInt.LongInc_10, 0)
                        RetVal.PctFlag = QSSHPNET.HPStrToVBStr(sHPInt.PctFlag)
                        RetVal.RangeType = QSSHPNET.HPStrToVBStr(sHPInt.RangeType)
                        RetVal.Kind = QSSHPNET.HPStrToVBStr(sHPInt.Kind)
                        RetVal.AdvanceType = QSSHPNET.HPStrToVBStr(sHPInt.AdvanceType)
                        ' Word1 and Word2 come through COMPToVar with 0. They are filled only when
                        ' reading this layout.
                        RetVal.Word1 = QSSHPNET.COMPToVar(sHPInt.Word1, 0)
                        RetVal.Word2 = QSSHPNET.COMPToVar(sHPInt.Word2, 0)
                        RetVal.AdvanceVector = QSSHPNET.HPStrToVBStr(sHPInt.AdvanceVector)
                        RetVal.RangeIncType = QSSHPNET.HPStrToVBStr(sHPInt.RangeIncType)
                        RetVal.MdType = QSSHPNET.HPStrToVBStr(sHPInt.MdType)
                        RetVal.RoundRule = QSSHPNET.HPUnsignedNumToVar(sHPInt.RoundRule, 0)
                        RetVal.PayClass = QSSHPNET.HPStrToVBStr(sHPInt.PayClass)
                        RetVal.StepIncType = QSSHPNET.HPStrToVBStr(sHPInt.StepIncType)
                        RetVal.CalcPriority = QSSHPNET.HPStrToVBStr(sHPInt.CalcPriority)
                        ' DefaultCalendar switches to COMPToVar here, where the QDBI branch uses
                        ' HPUnsignedNumToVar.
                        RetVal.DefaultCalendar = QSSHPNET.COMPToVar(sHPInt.DefaultCalendar, 0)
                        ' FaCutoffDate and AuditDate both use COMPToVBDate in this branch.
                        RetVal.FaCutoffDate = QSSHPNET.COMPToVBDate(sHPInt.FaCutoffDate)
                        RetVal.PaySchedule = QSSHPNET.HPStrToVBStr(sHPInt.PaySchedule)
                        RetVal.PayType = QSSHPNET.HPStrToVBStr(sHPInt.PayType)
                        RetVal.PayTypeBonus = QSSHPNET.HPStrToVBStr(sHPInt.PayTypeBonus)
                        RetVal.PayRate = QSSHPNET.HPStrToVBStr(sHPInt.PayRate)
                        RetVal.RetBaseRate = QSSHPNET.HPStrToVBStr(sHPInt.RetBaseRate)
                        RetVal.PayCalcRule = QSSHPNET.HPStrToVBStr(sHPInt.PayCalcRule)
                        RetVal.PaySplitFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlag_1)
                        RetVal.PaySplitFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlag_2)
                        RetVal.PaySplitFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlag_3)
                        RetVal.PaySplitFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlag_4)
                        RetVal.PaySplitFlag(4) = QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlag_5)
                        RetVal.PaySplitFlag(5) = QSSHPNET.HPStrToVBStr(sHPInt.PaySplitFlag_6)
                        ' IncStepValue is taken as text here, not as a number as in the QDBI
                        ' branch.
                        RetVal.IncStepValue = QSSHPNET.HPStrToVBStr(sHPInt.IncStepValue)
                        ' Word3 and Word4 are converted the same way as Word1 and Word2 and exist
                        ' only on this path.
                        RetVal.Word3 = QSSHPNET.COMPToVar(sHPInt.Word3, 0)
                        RetVal.Word4 = QSSHPNET.COMPToVar(sHPInt.Word4, 0)
                        ' Ben64Active is read as text and is set only in this branch.
                        RetVal.Ben64Active = QSSHPNET.HPStrToVBStr(sHPInt.Ben64Active)
                        RetVal.BenTable = QSSHPNET.HPStrToVBStr(sHPInt.BenTable)
                        RetVal.LongRule = QSSHPNET.HPStrToVBStr(sHPInt.LongRule)
                        RetVal.LongExt = QSSHPNET.HPStrToVBStr(sHPInt.LongExt)
                        RetVal.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        RetVal.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        ' AuditTime ends this branch, so the record is returned without any
                        ' LongBonus2, LongInc2 or BenMask values from the string.
                        RetVal.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)

                End Select

                ' RetVal is returned as a fresh D_Schedule value, separate from the instance
                ' FromString was called on.
                Return RetVal
            Catch ex As Exception
                ' Any exception from parsing or from a converter lands here, whichever branch was
                ' running.
                Dim exc = ex
                ' A modal message box with the message and stack trace is shown first. The
                ' exception below is thrown only after the user dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace as
                ' text only. The original exception is not attached as the inner exception, so
                ' callers see only ApplicationException.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Serializes for the IMasterfileRetriever interface. The obj argument is not used, so the
        ''' text always comes from this instance, whatever object is passed.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            ' Passes the format string through unchanged, so the caller chooses the output layout
            ' just as it chooses the input layout for FromString.
            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' The interface entry point for parsing. It hands str and DataFormatString to FromString
        ''' and returns that result.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            ' The result is a new D_Schedule boxed as IMasterfileRetriever. Callers must cast it
            ' back to D_Schedule to reach the fields, and this instance's own fields are not
            ' changed by the parse.
            Return Me.FromString(str, DataFormatString)

        End Function

    End Structure     '##### D_Schedule Working Storage Structure #################################################################################

End Class
