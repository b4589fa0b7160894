' Turns one position record into a single fixed-width string in one of two layouts, chosen by the
' format string given to AsString. The QDBI layout fills the sQDBIInt buffer and every other
' format fills sHPInt. In both, each field of the structure passes through a QSSHPNET conversion
' helper with a fixed width, and the buffer's own AsString produces the returned text. String
' fields that are Nothing become blanks of the field's width. The two layouts differ in which
' fields they carry, in several widths, and in their numeric and date encodings; a conversion
' failure is shown in a message box and rethrown.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
	
	Partial Public Structure D_DIST_POSITION
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Implements IMasterfileRetriever.AsString, so callers can ask any record type for its
		''' text form through the interface. The result is whatever the chosen buffer's AsString
		''' returns after every field has been copied into it. The method never returns a partial
		''' string: any failure inside the conversion block is rethrown instead of being returned.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			
			
			
			' Holds the buffer's text until the end of the method. It is only assigned when the
			' last conversion step succeeds; otherwise the Catch block throws before the return is
			' reached.
			Dim sReturnValue As String
			Dim sMessage As String
			Dim sTemp As String
			
			' Normalises the selector so case and surrounding blanks do not matter: " qdbi " and
			' "Qdbi" both become "QDBI".
			sTemp = Trim(UCase(DataFormatString))
			
			' Only the exact normalised text "QDBI" selects this layout. Any other value,
			' including an empty string or a misspelling such as "QDB", silently falls through to
			' the HP layout below rather than raising an error.
			If sTemp = "QDBI" Then   'qdbi format string was requested
				Try
					
					' Every assignment in this block writes into the sQDBIInt buffer through the
					' With shorthand. The final .AsString call reads that buffer, so each field
					' must be set before that call.
					With sQDBIInt
						
						' In this layout RefDi is three characters wide and goes through
						' InflateString with "0" and False, rather than the plain string converter
						' used for most text fields. A Nothing value is replaced by three spaces
						' and takes the same call, so Nothing and "" produce identical output.
						If Not (RefDi Is Nothing) Then .RefDi = QSSHPNET.InflateString(RefDi.PadRight(3), 3,  "0", False) Else .RefDi = QSSHPNET.InflateString(Space(3), 3, "0", False)
						
						' The reference year is four characters wide here and goes through the
						' dedicated year converter with the "XXXX" argument; the HP layout instead
						' stores it as a plain two-character string. A Nothing year is sent as
						' four spaces.
						If Not (RefYear Is Nothing) Then .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX") Else .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						' Numeric fields are passed straight to the converter with no Nothing
						' check, so an empty or unconvertible value is left for the helper to
						' handle. Any exception it raises ends up in the Catch block below.
						.Code = QSSHPNET.VarToHPUnsignedNum(Code, 6, 0)
						If Not (RefDiFm Is Nothing) Then .RefDiFm = QSSHPNET.InflateString(RefDiFm.PadRight(3), 3,  "0", False) Else .RefDiFm = QSSHPNET.InflateString(Space(3), 3, "0", False)
						
						If Not (RefYearFm Is Nothing) Then .RefYearFm = QSSHPNET.VBStrToQDBIYear(RefYearFm.PadRight(4), "XXXX") Else .RefYearFm = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						.CodeFm = QSSHPNET.VarToHPUnsignedNum(CodeFm, 6, 0)
						' The pattern for plain text fields: PadRight fills a short value with
						' trailing spaces up to the width, then VBStrToHPStr receives that width.
						' For example, SchedNo "A" becomes "A " (two characters). PadRight never
						' shortens a longer value, so any cut to the width is left to the helper.
						If Not (SchedNo Is Nothing) Then .SchedNo = QSSHPNET.VBStrToHPStr(SchedNo.PadRight(2), 2) Else .SchedNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Dates in this layout go through VBDateToHPUnsignedNum; the HP branch
						' uses VBDateToCOMP for the same fields. The two encodings are not
						' interchangeable between the buffers.
						.StartDate = QSSHPNET.VBDateToHPUnsignedNum(StartDate)
						.EndDate = QSSHPNET.VBDateToHPUnsignedNum(EndDate)
						.BoardDate = QSSHPNET.VBDateToHPUnsignedNum(BoardDate)
						' Worked case: Name "SMITH" is padded to "SMITH" followed by 25 spaces, 30
						' characters in all. A Nothing name becomes 30 spaces.
						If Not (Name Is Nothing) Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
						If Not (NameAbbr Is Nothing) Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
						.Location = QSSHPNET.VarToHPUnsignedNum(Location, 4, 0)
						If Not (Notice Is Nothing) Then .Notice = QSSHPNET.VBStrToHPStr(Notice.PadRight(8), 8) Else .Notice = QSSHPNET.VBStrToHPStr(Space(8), 8)
						' Signed amounts use VarToQDBISignedNum in this layout. The two integer
						' arguments after the value (5, 2 here; 9, 2 for the budget fields) match
						' the ones the HP branch passes to VarToCOMP3 for the same fields.
						.PayRate = QSSHPNET.VarToQDBISignedNum(PayRate, 5, 2)
						.BudgetPay = QSSHPNET.VarToQDBISignedNum(BudgetPay, 9, 2)
						.BudgetBenefits = QSSHPNET.VarToQDBISignedNum(BudgetBenefits, 9, 2)
						If Not (Rfu4 Is Nothing) Then .Rfu4 = QSSHPNET.VBStrToHPStr(Rfu4.PadRight(6), 6) Else .Rfu4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
						If Not (DaysWeek Is Nothing) Then .DaysWeek = QSSHPNET.VBStrToHPStr(DaysWeek.PadRight(2), 2) Else .DaysWeek = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (Shift Is Nothing) Then .Shift = QSSHPNET.VBStrToHPStr(Shift.PadRight(2), 2) Else .Shift = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (PayType Is Nothing) Then .PayType = QSSHPNET.VBStrToHPStr(PayType.PadRight(2), 2) Else .PayType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' The argument pair 3, 4 also appears for BonusPct and FteMultiplier in
						' both layouts. Changing it for one field would change the record width
						' for only that field.
						.JobFte = QSSHPNET.VarToQDBISignedNum(JobFte, 3, 4)
						.JobCat = QSSHPNET.VarToHPUnsignedNum(JobCat, 4, 0)
						.JobCode = QSSHPNET.VarToHPUnsignedNum(JobCode, 6, 0)
						If Not (SchedRange Is Nothing) Then .SchedRange = QSSHPNET.VBStrToHPStr(SchedRange.PadRight(4), 4) Else .SchedRange = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (SchedStep Is Nothing) Then .SchedStep = QSSHPNET.VBStrToHPStr(SchedStep.PadRight(2), 2) Else .SchedStep = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (CalcFlag Is Nothing) Then .CalcFlag = QSSHPNET.VBStrToHPStr(CalcFlag.PadRight(2), 2) Else .CalcFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ExperienceType Is Nothing) Then .ExperienceType = QSSHPNET.VBStrToHPStr(ExperienceType.PadRight(2), 2) Else .ExperienceType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.ApplOpenDate = QSSHPNET.VBDateToHPUnsignedNum(ApplOpenDate)
						.ApplCloseDate = QSSHPNET.VBDateToHPUnsignedNum(ApplCloseDate)
						If Not (SeniorityClass Is Nothing) Then .SeniorityClass = QSSHPNET.VBStrToHPStr(SeniorityClass.PadRight(2), 2) Else .SeniorityClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.Bonus = QSSHPNET.VarToQDBISignedNum(Bonus, 5, 2)
						.BonusPct = QSSHPNET.VarToQDBISignedNum(BonusPct, 3, 4)
						.PerDiem = QSSHPNET.VarToQDBISignedNum(PerDiem, 2, 2)
						If Not (SplitFlag Is Nothing) Then .SplitFlag = QSSHPNET.VBStrToHPStr(SplitFlag.PadRight(1), 1) Else .SplitFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (Rfu2 Is Nothing) Then .Rfu2 = QSSHPNET.VBStrToHPStr(Rfu2.PadRight(1), 1) Else .Rfu2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						.SupPos = QSSHPNET.VarToHPUnsignedNum(SupPos, 6, 0)
						If Not (Rfu3 Is Nothing) Then .Rfu3 = QSSHPNET.VBStrToHPStr(Rfu3.PadRight(4), 4) Else .Rfu3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ContractType Is Nothing) Then .ContractType = QSSHPNET.VBStrToHPStr(ContractType.PadRight(2), 2) Else .ContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Array fields are read by fixed index, so ReqCredential must hold at
						' least three elements. If the array itself is Nothing, indexing it throws
						' a NullReferenceException, which is reported through the Catch block like
						' any other conversion error.
						If Not (ReqCredential(0) Is Nothing) Then .ReqCredential_1 = QSSHPNET.VBStrToHPStr(ReqCredential(0).PadRight(8), 8) Else .ReqCredential_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If Not (ReqCredential(1) Is Nothing) Then .ReqCredential_2 = QSSHPNET.VBStrToHPStr(ReqCredential(1).PadRight(8), 8) Else .ReqCredential_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If Not (ReqCredential(2) Is Nothing) Then .ReqCredential_3 = QSSHPNET.VBStrToHPStr(ReqCredential(2).PadRight(8), 8) Else .ReqCredential_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If Not (ReqSkill(0) Is Nothing) Then .ReqSkill_1 = QSSHPNET.VBStrToHPStr(ReqSkill(0).PadRight(4), 4) Else .ReqSkill_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqSkill(1) Is Nothing) Then .ReqSkill_2 = QSSHPNET.VBStrToHPStr(ReqSkill(1).PadRight(4), 4) Else .ReqSkill_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqSkill(2) Is Nothing) Then .ReqSkill_3 = QSSHPNET.VBStrToHPStr(ReqSkill(2).PadRight(4), 4) Else .ReqSkill_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqExperience(0) Is Nothing) Then .ReqExperience_1 = QSSHPNET.VBStrToHPStr(ReqExperience(0).PadRight(2), 2) Else .ReqExperience_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqExperience(1) Is Nothing) Then .ReqExperience_2 = QSSHPNET.VBStrToHPStr(ReqExperience(1).PadRight(2), 2) Else .ReqExperience_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqExperience(2) Is Nothing) Then .ReqExperience_3 = QSSHPNET.VBStrToHPStr(ReqExperience(2).PadRight(2), 2) Else .ReqExperience_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' The three experience-year counts use the unsigned converter here. The HP
						' layout encodes the same values with VarToCOMP.
						.ReqExpYears_1 = QSSHPNET.VarToHPUnsignedNum(ReqExpYears(0), 4, 0)
						.ReqExpYears_2 = QSSHPNET.VarToHPUnsignedNum(ReqExpYears(1), 4, 0)
						.ReqExpYears_3 = QSSHPNET.VarToHPUnsignedNum(ReqExpYears(2), 4, 0)
						If Not (ReqDegree(0) Is Nothing) Then .ReqDegree_1 = QSSHPNET.VBStrToHPStr(ReqDegree(0).PadRight(2), 2) Else .ReqDegree_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqDegree(1) Is Nothing) Then .ReqDegree_2 = QSSHPNET.VBStrToHPStr(ReqDegree(1).PadRight(2), 2) Else .ReqDegree_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqDegree(2) Is Nothing) Then .ReqDegree_3 = QSSHPNET.VBStrToHPStr(ReqDegree(2).PadRight(2), 2) Else .ReqDegree_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' ReqSubject is read at indices 0 through 5, so its array needs at least
						' six elements. These values use the same unsigned converter and arguments
						' in both layouts.
						.ReqSubject_1 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(0), 4, 0)
						.ReqSubject_2 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(1), 4, 0)
						.ReqSubject_3 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(2), 4, 0)
						.ReqSubject_4 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(3), 4, 0)
						.ReqSubject_5 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(4), 4, 0)
						.ReqSubject_6 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(5), 4, 0)
						.ReqProgGrad_1 = QSSHPNET.VarToHPUnsignedNum(ReqProgGrad(0), 4, 0)
						.ReqProgGrad_2 = QSSHPNET.VarToHPUnsignedNum(ReqProgGrad(1), 4, 0)
						.ReqProgGrad_3 = QSSHPNET.VarToHPUnsignedNum(ReqProgGrad(2), 4, 0)
						If Not (ReqTest(0) Is Nothing) Then .ReqTest_1 = QSSHPNET.VBStrToHPStr(ReqTest(0).PadRight(4), 4) Else .ReqTest_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(1) Is Nothing) Then .ReqTest_2 = QSSHPNET.VBStrToHPStr(ReqTest(1).PadRight(4), 4) Else .ReqTest_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(2) Is Nothing) Then .ReqTest_3 = QSSHPNET.VBStrToHPStr(ReqTest(2).PadRight(4), 4) Else .ReqTest_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(3) Is Nothing) Then .ReqTest_4 = QSSHPNET.VBStrToHPStr(ReqTest(3).PadRight(4), 4) Else .ReqTest_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(4) Is Nothing) Then .ReqTest_5 = QSSHPNET.VBStrToHPStr(ReqTest(4).PadRight(4), 4) Else .ReqTest_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(5) Is Nothing) Then .ReqTest_6 = QSSHPNET.VBStrToHPStr(ReqTest(5).PadRight(4), 4) Else .ReqTest_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						' Six test scores, one for each ReqTest code above them and at the same
						' index. They are unsigned here and VarToCOMP in the HP layout.
						.ReqTestScore_1 = QSSHPNET.VarToHPUnsignedNum(ReqTestScore(0), 4, 0)
						.ReqTestScore_2 = QSSHPNET.VarToHPUnsignedNum(ReqTestScore(1), 4, 0)
						.ReqTestScore_3 = QSSHPNET.VarToHPUnsignedNum(ReqTestScore(2), 4, 0)
						.ReqTestScore_4 = QSSHPNET.VarToHPUnsignedNum(ReqTestScore(3), 4, 0)
						.ReqTestScore_5 = QSSHPNET.VarToHPUnsignedNum(ReqTestScore(4), 4, 0)
						.ReqTestScore_6 = QSSHPNET.VarToHPUnsignedNum(ReqTestScore(5), 4, 0)
						' The one-character indicator groups (ReqCr, ReqSk, ReqEx, ReqDt, ReqSu,
						' ReqPg, ReqTs) follow the same counts as the requirement arrays they sit
						' beside: three, three, three, three, six, three and six elements. An
						' element longer than one character is passed unshortened to the helper.
						If Not (ReqCr(0) Is Nothing) Then .ReqCr_1 = QSSHPNET.VBStrToHPStr(ReqCr(0).PadRight(1), 1) Else .ReqCr_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqCr(1) Is Nothing) Then .ReqCr_2 = QSSHPNET.VBStrToHPStr(ReqCr(1).PadRight(1), 1) Else .ReqCr_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqCr(2) Is Nothing) Then .ReqCr_3 = QSSHPNET.VBStrToHPStr(ReqCr(2).PadRight(1), 1) Else .ReqCr_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSk(0) Is Nothing) Then .ReqSk_1 = QSSHPNET.VBStrToHPStr(ReqSk(0).PadRight(1), 1) Else .ReqSk_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSk(1) Is Nothing) Then .ReqSk_2 = QSSHPNET.VBStrToHPStr(ReqSk(1).PadRight(1), 1) Else .ReqSk_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSk(2) Is Nothing) Then .ReqSk_3 = QSSHPNET.VBStrToHPStr(ReqSk(2).PadRight(1), 1) Else .ReqSk_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqEx(0) Is Nothing) Then .ReqEx_1 = QSSHPNET.VBStrToHPStr(ReqEx(0).PadRight(1), 1) Else .ReqEx_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqEx(1) Is Nothing) Then .ReqEx_2 = QSSHPNET.VBStrToHPStr(ReqEx(1).PadRight(1), 1) Else .ReqEx_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqEx(2) Is Nothing) Then .ReqEx_3 = QSSHPNET.VBStrToHPStr(ReqEx(2).PadRight(1), 1) Else .ReqEx_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqDt(0) Is Nothing) Then .ReqDt_1 = QSSHPNET.VBStrToHPStr(ReqDt(0).PadRight(1), 1) Else .ReqDt_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqDt(1) Is Nothing) Then .ReqDt_2 = QSSHPNET.VBStrToHPStr(ReqDt(1).PadRight(1), 1) Else .ReqDt_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqDt(2) Is Nothing) Then .ReqDt_3 = QSSHPNET.VBStrToHPStr(ReqDt(2).PadRight(1), 1) Else .ReqDt_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(0) Is Nothing) Then .ReqSu_1 = QSSHPNET.VBStrToHPStr(ReqSu(0).PadRight(1), 1) Else .ReqSu_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(1) Is Nothing) Then .ReqSu_2 = QSSHPNET.VBStrToHPStr(ReqSu(1).PadRight(1), 1) Else .ReqSu_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(2) Is Nothing) Then .ReqSu_3 = QSSHPNET.VBStrToHPStr(ReqSu(2).PadRight(1), 1) Else .ReqSu_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(3) Is Nothing) Then .ReqSu_4 = QSSHPNET.VBStrToHPStr(ReqSu(3).PadRight(1), 1) Else .ReqSu_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(4) Is Nothing) Then .ReqSu_5 = QSSHPNET.VBStrToHPStr(ReqSu(4).PadRight(1), 1) Else .ReqSu_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(5) Is Nothing) Then .ReqSu_6 = QSSHPNET.VBStrToHPStr(ReqSu(5).PadRight(1), 1) Else .ReqSu_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqPg(0) Is Nothing) Then .ReqPg_1 = QSSHPNET.VBStrToHPStr(ReqPg(0).PadRight(1), 1) Else .ReqPg_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqPg(1) Is Nothing) Then .ReqPg_2 = QSSHPNET.VBStrToHPStr(ReqPg(1).PadRight(1), 1) Else .ReqPg_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqPg(2) Is Nothing) Then .ReqPg_3 = QSSHPNET.VBStrToHPStr(ReqPg(2).PadRight(1), 1) Else .ReqPg_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(0) Is Nothing) Then .ReqTs_1 = QSSHPNET.VBStrToHPStr(ReqTs(0).PadRight(1), 1) Else .ReqTs_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(1) Is Nothing) Then .ReqTs_2 = QSSHPNET.VBStrToHPStr(ReqTs(1).PadRight(1), 1) Else .ReqTs_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(2) Is Nothing) Then .ReqTs_3 = QSSHPNET.VBStrToHPStr(ReqTs(2).PadRight(1), 1) Else .ReqTs_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(3) Is Nothing) Then .ReqTs_4 = QSSHPNET.VBStrToHPStr(ReqTs(3).PadRight(1), 1) Else .ReqTs_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(4) Is Nothing) Then .ReqTs_5 = QSSHPNET.VBStrToHPStr(ReqTs(4).PadRight(1), 1) Else .ReqTs_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(5) Is Nothing) Then .ReqTs_6 = QSSHPNET.VBStrToHPStr(ReqTs(5).PadRight(1), 1) Else .ReqTs_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqRf Is Nothing) Then .ReqRf = QSSHPNET.VBStrToHPStr(ReqRf.PadRight(1), 1) Else .ReqRf = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' ReqRfu is a 24-character text field, padded or blanked like the other
						' text fields.
						If Not (ReqRfu Is Nothing) Then .ReqRfu = QSSHPNET.VBStrToHPStr(ReqRfu.PadRight(24), 24) Else .ReqRfu = QSSHPNET.VBStrToHPStr(Space(24), 24)
						.WorkCalendar = QSSHPNET.VarToHPUnsignedNum(WorkCalendar, 4, 0)
						If Not (PositionStatus Is Nothing) Then .PositionStatus = QSSHPNET.VBStrToHPStr(PositionStatus.PadRight(1), 1) Else .PositionStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (RolloverStatus Is Nothing) Then .RolloverStatus = QSSHPNET.VBStrToHPStr(RolloverStatus.PadRight(1), 1) Else .RolloverStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' MonthsYear, DaysYear and HoursDay share the 5, 2 arguments in both
						' layouts and are converted only as values, with no Nothing check.
						.MonthsYear = QSSHPNET.VarToQDBISignedNum(MonthsYear, 5, 2)
						.DaysYear = QSSHPNET.VarToQDBISignedNum(DaysYear, 5, 2)
						.HoursDay = QSSHPNET.VarToQDBISignedNum(HoursDay, 5, 2)
						' BenMaskX1 is stored as 32 separate one-character fields. Array index 0
						' maps to BenMaskX1_1 and index 31 to BenMaskX1_32, so the array must have
						' at least 32 elements or the conversion throws.
						If Not (BenMaskX1(0) Is Nothing) Then .BenMaskX1_1 = QSSHPNET.VBStrToHPStr(BenMaskX1(0).PadRight(1), 1) Else .BenMaskX1_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(1) Is Nothing) Then .BenMaskX1_2 = QSSHPNET.VBStrToHPStr(BenMaskX1(1).PadRight(1), 1) Else .BenMaskX1_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(2) Is Nothing) Then .BenMaskX1_3 = QSSHPNET.VBStrToHPStr(BenMaskX1(2).PadRight(1), 1) Else .BenMaskX1_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(3) Is Nothing) Then .BenMaskX1_4 = QSSHPNET.VBStrToHPStr(BenMaskX1(3).PadRight(1), 1) Else .BenMaskX1_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(4) Is Nothing) Then .BenMaskX1_5 = QSSHPNET.VBStrToHPStr(BenMaskX1(4).PadRight(1), 1) Else .BenMaskX1_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(5) Is Nothing) Then .BenMaskX1_6 = QSSHPNET.VBStrToHPStr(BenMaskX1(5).PadRight(1), 1) Else .BenMaskX1_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(6) Is Nothing) Then .BenMaskX1_7 = QSSHPNET.VBStrToHPStr(BenMaskX1(6).PadRight(1), 1) Else .BenMaskX1_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(7) Is Nothing) Then .BenMaskX1_8 = QSSHPNET.VBStrToHPStr(BenMaskX1(7).PadRight(1), 1) Else .BenMaskX1_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(8) Is Nothing) Then .BenMaskX1_9 = QSSHPNET.VBStrToHPStr(BenMaskX1(8).PadRight(1), 1) Else .BenMaskX1_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(9) Is Nothing) Then .BenMaskX1_10 = QSSHPNET.VBStrToHPStr(BenMaskX1(9).PadRight(1), 1) Else .BenMaskX1_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(10) Is Nothing) Then .BenMaskX1_11 = QSSHPNET.VBStrToHPStr(BenMaskX1(10).PadRight(1), 1) Else .BenMaskX1_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(11) Is Nothing) Then .BenMaskX1_12 = QSSHPNET.VBStrToHPStr(BenMaskX1(11).PadRight(1), 1) Else .BenMaskX1_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(12) Is Nothing) Then .BenMaskX1_13 = QSSHPNET.VBStrToHPStr(BenMaskX1(12).PadRight(1), 1) Else .BenMaskX1_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(13) Is Nothing) Then .BenMaskX1_14 = QSSHPNET.VBStrToHPStr(BenMaskX1(13).PadRight(1), 1) Else .BenMaskX1_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(14) Is Nothing) Then .BenMaskX1_15 = QSSHPNET.VBStrToHPStr(BenMaskX1(14).PadRight(1), 1) Else .BenMaskX1_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(15) Is Nothing) Then .BenMaskX1_16 = QSSHPNET.VBStrToHPStr(BenMaskX1(15).PadRight(1), 1) Else .BenMaskX1_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(16) Is Nothing) Then .BenMaskX1_17 = QSSHPNET.VBStrToHPStr(BenMaskX1(16).PadRight(1), 1) Else .BenMaskX1_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(17) Is Nothing) Then .BenMaskX1_18 = QSSHPNET.VBStrToHPStr(BenMaskX1(17).PadRight(1), 1) Else .BenMaskX1_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(18) Is Nothing) Then .BenMaskX1_19 = QSSHPNET.VBStrToHPStr(BenMaskX1(18).PadRight(1), 1) Else .BenMaskX1_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(19) Is Nothing) Then .BenMaskX1_20 = QSSHPNET.VBStrToHPStr(BenMaskX1(19).PadRight(1), 1) Else .BenMaskX1_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(20) Is Nothing) Then .BenMaskX1_21 = QSSHPNET.VBStrToHPStr(BenMaskX1(20).PadRight(1), 1) Else .BenMaskX1_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(21) Is Nothing) Then .BenMaskX1_22 = QSSHPNET.VBStrToHPStr(BenMaskX1(21).PadRight(1), 1) Else .BenMaskX1_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(22) Is Nothing) Then .BenMaskX1_23 = QSSHPNET.VBStrToHPStr(BenMaskX1(22).PadRight(1), 1) Else .BenMaskX1_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(23) Is Nothing) Then .BenMaskX1_24 = QSSHPNET.VBStrToHPStr(BenMaskX1(23).PadRight(1), 1) Else .BenMaskX1_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(24) Is Nothing) Then .BenMaskX1_25 = QSSHPNET.VBStrToHPStr(BenMaskX1(24).PadRight(1), 1) Else .BenMaskX1_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(25) Is Nothing) Then .BenMaskX1_26 = QSSHPNET.VBStrToHPStr(BenMaskX1(25).PadRight(1), 1) Else .BenMaskX1_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(26) Is Nothing) Then .BenMaskX1_27 = QSSHPNET.VBStrToHPStr(BenMaskX1(26).PadRight(1), 1) Else .BenMaskX1_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(27) Is Nothing) Then .BenMaskX1_28 = QSSHPNET.VBStrToHPStr(BenMaskX1(27).PadRight(1), 1) Else .BenMaskX1_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(28) Is Nothing) Then .BenMaskX1_29 = QSSHPNET.VBStrToHPStr(BenMaskX1(28).PadRight(1), 1) Else .BenMaskX1_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(29) Is Nothing) Then .BenMaskX1_30 = QSSHPNET.VBStrToHPStr(BenMaskX1(29).PadRight(1), 1) Else .BenMaskX1_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(30) Is Nothing) Then .BenMaskX1_31 = QSSHPNET.VBStrToHPStr(BenMaskX1(30).PadRight(1), 1) Else .BenMaskX1_31 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(31) Is Nothing) Then .BenMaskX1_32 = QSSHPNET.VBStrToHPStr(BenMaskX1(31).PadRight(1), 1) Else .BenMaskX1_32 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' FteMultiplier uses the same 3, 4 arguments as JobFte, here through the
						' QDBI signed converter.
						.FteMultiplier = QSSHPNET.VarToQDBISignedNum(FteMultiplier, 3, 4)
						If Not (DisallowJobSharing Is Nothing) Then .DisallowJobSharing = QSSHPNET.VBStrToHPStr(DisallowJobSharing.PadRight(1), 1) Else .DisallowJobSharing = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (UsePosForBens Is Nothing) Then .UsePosForBens = QSSHPNET.VBStrToHPStr(UsePosForBens.PadRight(1), 1) Else .UsePosForBens = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (DontProjOpen Is Nothing) Then .DontProjOpen = QSSHPNET.VBStrToHPStr(DontProjOpen.PadRight(1), 1) Else .DontProjOpen = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' MaxOverlapDays is converted with the same unsigned helper and arguments
						' in both layouts.
						.MaxOverlapDays = QSSHPNET.VarToHPUnsignedNum(MaxOverlapDays, 2, 0)
						If Not (Rfu Is Nothing) Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(24), 1) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(24), 1)
						' The audit id is eight characters wide in this layout but four in the HP
						' layout. A value longer than four characters fits here but reaches the HP
						' helper at full length.
						If Not (AuditId Is Nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
						' AuditTime is passed with the arguments 8, 0 in both layouts; only the
						' helper differs between the branches.
						.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
						' Comment appears only in the QDBI layout. It is a 50-character text
						' field, and a Nothing value becomes 50 spaces.
						If Not (Comment Is Nothing) Then .Comment = QSSHPNET.VBStrToHPStr(Comment.PadRight(50), 50) Else .Comment = QSSHPNET.VBStrToHPStr(Space(50), 50)
						' AbtLoc is also present only in this layout. The HP buffer never receives
						' it.
						.AbtLoc = QSSHPNET.VarToHPUnsignedNum(AbtLoc, 4, 0)
						
						' The buffer's own AsString builds the final text from the fields set
						' above. Its result is the return value when QDBI is requested.
						sReturnValue = .AsString()
						
					End With
					
				Catch ex As Exception
					
					' The error text names the class and structure but not the layout, so the QDBI
					' and HP branches produce identical prefixes.
					sMessage = "Error in public AsString.  Class>PERPAY and structure>D_DIST_POSITION.  "
					sMessage = sMessage & "message>" & ex.Message.ToString
					sMessage = sMessage & "<stacktrace>" & ex.StackTrace.ToString
					
					' Shows a modal message box before rethrowing, so in an interactive session
					' the caller is blocked until the box is dismissed.
					MsgBox(sMessage)
					' Only the message and stack-trace text are carried forward. The original
					' exception is not attached as InnerException, so its type is lost to the
					' caller.
					Throw New ApplicationException(sMessage)
					
				End Try
			Else
				' Default layout, used for every format string other than "QDBI". It fills the
				' sHPInt buffer with a different field set and different encodings.
				Try
					
					' Assignments in this block target the sHPInt buffer. Fields found only in the
					' QDBI layout (Comment, AbtLoc) are never written here.
					With sHPInt
						
						' RefDi is two characters wide here and uses the plain string converter,
						' unlike the three-character InflateString form in the QDBI branch.
						If Not (RefDi Is Nothing) Then .RefDi = QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2) Else .RefDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' The reference year is a plain two-character string here, so a
						' four-character year such as "2024" is passed as "2024", because
						' PadRight(2) does not shorten it.
						If Not (RefYear Is Nothing) Then .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2) Else .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.Code = QSSHPNET.VarToHPUnsignedNum(Code, 6, 0)
						If Not (RefDiFm Is Nothing) Then .RefDiFm = QSSHPNET.VBStrToHPStr(RefDiFm.PadRight(2), 2) Else .RefDiFm = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (RefYearFm Is Nothing) Then .RefYearFm = QSSHPNET.VBStrToHPStr(RefYearFm.PadRight(2), 2) Else .RefYearFm = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.CodeFm = QSSHPNET.VarToHPUnsignedNum(CodeFm, 6, 0)
						' Dist and Year exist only in this layout and are converted as unsigned
						' numbers with the arguments 2, 0.
						.Dist = QSSHPNET.VarToHPUnsignedNum(Dist, 2, 0)
						.Year = QSSHPNET.VarToHPUnsignedNum(Year, 2, 0)
						' SchedDi and SchedYr appear only in the HP layout, beside SchedNo, which
						' both layouts carry.
						If Not (SchedDi Is Nothing) Then .SchedDi = QSSHPNET.VBStrToHPStr(SchedDi.PadRight(2), 2) Else .SchedDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (SchedYr Is Nothing) Then .SchedYr = QSSHPNET.VBStrToHPStr(SchedYr.PadRight(2), 2) Else .SchedYr = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (SchedNo Is Nothing) Then .SchedNo = QSSHPNET.VBStrToHPStr(SchedNo.PadRight(2), 2) Else .SchedNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' All dates in this layout, including the application and audit dates
						' below, go through VBDateToCOMP.
						.StartDate = QSSHPNET.VBDateToCOMP(StartDate)
						.EndDate = QSSHPNET.VBDateToCOMP(EndDate)
						.BoardDate = QSSHPNET.VBDateToCOMP(BoardDate)
						If Not (Name Is Nothing) Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
						If Not (NameAbbr Is Nothing) Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
						' Whole-number codes such as Location, JobCat, JobCode and WorkCalendar
						' use VarToCOMP here, with the same arguments as their unsigned
						' counterparts in the QDBI branch.
						.Location = QSSHPNET.VarToCOMP(Location, 4, 0)
						If Not (Notice Is Nothing) Then .Notice = QSSHPNET.VBStrToHPStr(Notice.PadRight(8), 8) Else .Notice = QSSHPNET.VBStrToHPStr(Space(8), 8)
						' Signed amounts use VarToCOMP3 here, with the same argument pairs the
						' QDBI branch passes to VarToQDBISignedNum.
						.PayRate = QSSHPNET.VarToCOMP3(PayRate, 5, 2)
						.BudgetPay = QSSHPNET.VarToCOMP3(BudgetPay, 9, 2)
						.BudgetBenefits = QSSHPNET.VarToCOMP3(BudgetBenefits, 9, 2)
						If Not (Rfu4 Is Nothing) Then .Rfu4 = QSSHPNET.VBStrToHPStr(Rfu4.PadRight(6), 6) Else .Rfu4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
						If Not (DaysWeek Is Nothing) Then .DaysWeek = QSSHPNET.VBStrToHPStr(DaysWeek.PadRight(2), 2) Else .DaysWeek = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (Shift Is Nothing) Then .Shift = QSSHPNET.VBStrToHPStr(Shift.PadRight(2), 2) Else .Shift = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (PayType Is Nothing) Then .PayType = QSSHPNET.VBStrToHPStr(PayType.PadRight(2), 2) Else .PayType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.JobFte = QSSHPNET.VarToCOMP3(JobFte, 3, 4)
						.JobCat = QSSHPNET.VarToCOMP(JobCat, 4, 0)
						.JobCode = QSSHPNET.VarToCOMP(JobCode, 6, 0)
						If Not (SchedRange Is Nothing) Then .SchedRange = QSSHPNET.VBStrToHPStr(SchedRange.PadRight(4), 4) Else .SchedRange = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (SchedStep Is Nothing) Then .SchedStep = QSSHPNET.VBStrToHPStr(SchedStep.PadRight(2), 2) Else .SchedStep = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (CalcFlag Is Nothing) Then .CalcFlag = QSSHPNET.VBStrToHPStr(CalcFlag.PadRight(2), 2) Else .CalcFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ExperienceType Is Nothing) Then .ExperienceType = QSSHPNET.VBStrToHPStr(ExperienceType.PadRight(2), 2) Else .ExperienceType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.ApplOpenDate = QSSHPNET.VBDateToCOMP(ApplOpenDate)
						.ApplCloseDate = QSSHPNET.VBDateToCOMP(ApplCloseDate)
						If Not (SeniorityClass Is Nothing) Then .SeniorityClass = QSSHPNET.VBStrToHPStr(SeniorityClass.PadRight(2), 2) Else .SeniorityClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.Bonus = QSSHPNET.VarToCOMP3(Bonus, 5, 2)
						.BonusPct = QSSHPNET.VarToCOMP3(BonusPct, 3, 4)
						.PerDiem = QSSHPNET.VarToCOMP(PerDiem, 2, 2)
						If Not (SplitFlag Is Nothing) Then .SplitFlag = QSSHPNET.VBStrToHPStr(SplitFlag.PadRight(1), 1) Else .SplitFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (Rfu2 Is Nothing) Then .Rfu2 = QSSHPNET.VBStrToHPStr(Rfu2.PadRight(1), 1) Else .Rfu2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' SupDiNo is a two-character field present only in this layout, written
						' just before SupPos.
						If Not (SupDiNo Is Nothing) Then .SupDiNo = QSSHPNET.VBStrToHPStr(SupDiNo.PadRight(2), 2) Else .SupDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Unlike most numbers in this branch, SupPos keeps the unsigned converter
						' used in the QDBI layout, as do Code, CodeFm, ReqSubject and ReqProgGrad.
						.SupPos = QSSHPNET.VarToHPUnsignedNum(SupPos, 6, 0)
						If Not (Rfu3 Is Nothing) Then .Rfu3 = QSSHPNET.VBStrToHPStr(Rfu3.PadRight(4), 4) Else .Rfu3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ContractType Is Nothing) Then .ContractType = QSSHPNET.VBStrToHPStr(ContractType.PadRight(2), 2) Else .ContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqCredential(0) Is Nothing) Then .ReqCredential_1 = QSSHPNET.VBStrToHPStr(ReqCredential(0).PadRight(8), 8) Else .ReqCredential_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If Not (ReqCredential(1) Is Nothing) Then .ReqCredential_2 = QSSHPNET.VBStrToHPStr(ReqCredential(1).PadRight(8), 8) Else .ReqCredential_2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If Not (ReqCredential(2) Is Nothing) Then .ReqCredential_3 = QSSHPNET.VBStrToHPStr(ReqCredential(2).PadRight(8), 8) Else .ReqCredential_3 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If Not (ReqSkill(0) Is Nothing) Then .ReqSkill_1 = QSSHPNET.VBStrToHPStr(ReqSkill(0).PadRight(4), 4) Else .ReqSkill_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqSkill(1) Is Nothing) Then .ReqSkill_2 = QSSHPNET.VBStrToHPStr(ReqSkill(1).PadRight(4), 4) Else .ReqSkill_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqSkill(2) Is Nothing) Then .ReqSkill_3 = QSSHPNET.VBStrToHPStr(ReqSkill(2).PadRight(4), 4) Else .ReqSkill_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqExperience(0) Is Nothing) Then .ReqExperience_1 = QSSHPNET.VBStrToHPStr(ReqExperience(0).PadRight(2), 2) Else .ReqExperience_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqExperience(1) Is Nothing) Then .ReqExperience_2 = QSSHPNET.VBStrToHPStr(ReqExperience(1).PadRight(2), 2) Else .ReqExperience_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqExperience(2) Is Nothing) Then .ReqExperience_3 = QSSHPNET.VBStrToHPStr(ReqExperience(2).PadRight(2), 2) Else .ReqExperience_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Experience years switch to VarToCOMP here, while the neighbouring
						' ReqSubject and ReqProgGrad values stay on VarToHPUnsignedNum.
						.ReqExpYears_1 = QSSHPNET.VarToCOMP(ReqExpYears(0), 4, 0)
						.ReqExpYears_2 = QSSHPNET.VarToCOMP(ReqExpYears(1), 4, 0)
						.ReqExpYears_3 = QSSHPNET.VarToCOMP(ReqExpYears(2), 4, 0)
						If Not (ReqDegree(0) Is Nothing) Then .ReqDegree_1 = QSSHPNET.VBStrToHPStr(ReqDegree(0).PadRight(2), 2) Else .ReqDegree_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqDegree(1) Is Nothing) Then .ReqDegree_2 = QSSHPNET.VBStrToHPStr(ReqDegree(1).PadRight(2), 2) Else .ReqDegree_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If Not (ReqDegree(2) Is Nothing) Then .ReqDegree_3 = QSSHPNET.VBStrToHPStr(ReqDegree(2).PadRight(2), 2) Else .ReqDegree_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						.ReqSubject_1 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(0), 4, 0)
						.ReqSubject_2 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(1), 4, 0)
						.ReqSubject_3 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(2), 4, 0)
						.ReqSubject_4 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(3), 4, 0)
						.ReqSubject_5 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(4), 4, 0)
						.ReqSubject_6 = QSSHPNET.VarToHPUnsignedNum(ReqSubject(5), 4, 0)
						.ReqProgGrad_1 = QSSHPNET.VarToHPUnsignedNum(ReqProgGrad(0), 4, 0)
						.ReqProgGrad_2 = QSSHPNET.VarToHPUnsignedNum(ReqProgGrad(1), 4, 0)
						.ReqProgGrad_3 = QSSHPNET.VarToHPUnsignedNum(ReqProgGrad(2), 4, 0)
						If Not (ReqTest(0) Is Nothing) Then .ReqTest_1 = QSSHPNET.VBStrToHPStr(ReqTest(0).PadRight(4), 4) Else .ReqTest_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(1) Is Nothing) Then .ReqTest_2 = QSSHPNET.VBStrToHPStr(ReqTest(1).PadRight(4), 4) Else .ReqTest_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(2) Is Nothing) Then .ReqTest_3 = QSSHPNET.VBStrToHPStr(ReqTest(2).PadRight(4), 4) Else .ReqTest_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(3) Is Nothing) Then .ReqTest_4 = QSSHPNET.VBStrToHPStr(ReqTest(3).PadRight(4), 4) Else .ReqTest_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(4) Is Nothing) Then .ReqTest_5 = QSSHPNET.VBStrToHPStr(ReqTest(4).PadRight(4), 4) Else .ReqTest_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						If Not (ReqTest(5) Is Nothing) Then .ReqTest_6 = QSSHPNET.VBStrToHPStr(ReqTest(5).PadRight(4), 4) Else .ReqTest_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
						' Test scores use VarToCOMP in this layout. Index i of ReqTestScore lines
						' up with ReqTest_(i+1) above.
						.ReqTestScore_1 = QSSHPNET.VarToCOMP(ReqTestScore(0), 4, 0)
						.ReqTestScore_2 = QSSHPNET.VarToCOMP(ReqTestScore(1), 4, 0)
						.ReqTestScore_3 = QSSHPNET.VarToCOMP(ReqTestScore(2), 4, 0)
						.ReqTestScore_4 = QSSHPNET.VarToCOMP(ReqTestScore(3), 4, 0)
						.ReqTestScore_5 = QSSHPNET.VarToCOMP(ReqTestScore(4), 4, 0)
						.ReqTestScore_6 = QSSHPNET.VarToCOMP(ReqTestScore(5), 4, 0)
						If Not (ReqCr(0) Is Nothing) Then .ReqCr_1 = QSSHPNET.VBStrToHPStr(ReqCr(0).PadRight(1), 1) Else .ReqCr_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqCr(1) Is Nothing) Then .ReqCr_2 = QSSHPNET.VBStrToHPStr(ReqCr(1).PadRight(1), 1) Else .ReqCr_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqCr(2) Is Nothing) Then .ReqCr_3 = QSSHPNET.VBStrToHPStr(ReqCr(2).PadRight(1), 1) Else .ReqCr_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSk(0) Is Nothing) Then .ReqSk_1 = QSSHPNET.VBStrToHPStr(ReqSk(0).PadRight(1), 1) Else .ReqSk_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSk(1) Is Nothing) Then .ReqSk_2 = QSSHPNET.VBStrToHPStr(ReqSk(1).PadRight(1), 1) Else .ReqSk_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSk(2) Is Nothing) Then .ReqSk_3 = QSSHPNET.VBStrToHPStr(ReqSk(2).PadRight(1), 1) Else .ReqSk_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqEx(0) Is Nothing) Then .ReqEx_1 = QSSHPNET.VBStrToHPStr(ReqEx(0).PadRight(1), 1) Else .ReqEx_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqEx(1) Is Nothing) Then .ReqEx_2 = QSSHPNET.VBStrToHPStr(ReqEx(1).PadRight(1), 1) Else .ReqEx_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqEx(2) Is Nothing) Then .ReqEx_3 = QSSHPNET.VBStrToHPStr(ReqEx(2).PadRight(1), 1) Else .ReqEx_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqDt(0) Is Nothing) Then .ReqDt_1 = QSSHPNET.VBStrToHPStr(ReqDt(0).PadRight(1), 1) Else .ReqDt_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqDt(1) Is Nothing) Then .ReqDt_2 = QSSHPNET.VBStrToHPStr(ReqDt(1).PadRight(1), 1) Else .ReqDt_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqDt(2) Is Nothing) Then .ReqDt_3 = QSSHPNET.VBStrToHPStr(ReqDt(2).PadRight(1), 1) Else .ReqDt_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(0) Is Nothing) Then .ReqSu_1 = QSSHPNET.VBStrToHPStr(ReqSu(0).PadRight(1), 1) Else .ReqSu_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(1) Is Nothing) Then .ReqSu_2 = QSSHPNET.VBStrToHPStr(ReqSu(1).PadRight(1), 1) Else .ReqSu_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(2) Is Nothing) Then .ReqSu_3 = QSSHPNET.VBStrToHPStr(ReqSu(2).PadRight(1), 1) Else .ReqSu_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(3) Is Nothing) Then .ReqSu_4 = QSSHPNET.VBStrToHPStr(ReqSu(3).PadRight(1), 1) Else .ReqSu_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(4) Is Nothing) Then .ReqSu_5 = QSSHPNET.VBStrToHPStr(ReqSu(4).PadRight(1), 1) Else .ReqSu_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqSu(5) Is Nothing) Then .ReqSu_6 = QSSHPNET.VBStrToHPStr(ReqSu(5).PadRight(1), 1) Else .ReqSu_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqPg(0) Is Nothing) Then .ReqPg_1 = QSSHPNET.VBStrToHPStr(ReqPg(0).PadRight(1), 1) Else .ReqPg_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqPg(1) Is Nothing) Then .ReqPg_2 = QSSHPNET.VBStrToHPStr(ReqPg(1).PadRight(1), 1) Else .ReqPg_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqPg(2) Is Nothing) Then .ReqPg_3 = QSSHPNET.VBStrToHPStr(ReqPg(2).PadRight(1), 1) Else .ReqPg_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(0) Is Nothing) Then .ReqTs_1 = QSSHPNET.VBStrToHPStr(ReqTs(0).PadRight(1), 1) Else .ReqTs_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(1) Is Nothing) Then .ReqTs_2 = QSSHPNET.VBStrToHPStr(ReqTs(1).PadRight(1), 1) Else .ReqTs_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(2) Is Nothing) Then .ReqTs_3 = QSSHPNET.VBStrToHPStr(ReqTs(2).PadRight(1), 1) Else .ReqTs_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(3) Is Nothing) Then .ReqTs_4 = QSSHPNET.VBStrToHPStr(ReqTs(3).PadRight(1), 1) Else .ReqTs_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(4) Is Nothing) Then .ReqTs_5 = QSSHPNET.VBStrToHPStr(ReqTs(4).PadRight(1), 1) Else .ReqTs_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqTs(5) Is Nothing) Then .ReqTs_6 = QSSHPNET.VBStrToHPStr(ReqTs(5).PadRight(1), 1) Else .ReqTs_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqRf Is Nothing) Then .ReqRf = QSSHPNET.VBStrToHPStr(ReqRf.PadRight(1), 1) Else .ReqRf = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (ReqRfu Is Nothing) Then .ReqRfu = QSSHPNET.VBStrToHPStr(ReqRfu.PadRight(24), 24) Else .ReqRfu = QSSHPNET.VBStrToHPStr(Space(24), 24)
						.WorkCalendar = QSSHPNET.VarToCOMP(WorkCalendar, 4, 0)
						If Not (PositionStatus Is Nothing) Then .PositionStatus = QSSHPNET.VBStrToHPStr(PositionStatus.PadRight(1), 1) Else .PositionStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (RolloverStatus Is Nothing) Then .RolloverStatus = QSSHPNET.VBStrToHPStr(RolloverStatus.PadRight(1), 1) Else .RolloverStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
						.MonthsYear = QSSHPNET.VarToCOMP3(MonthsYear, 5, 2)
						.DaysYear = QSSHPNET.VarToCOMP3(DaysYear, 5, 2)
						.HoursDay = QSSHPNET.VarToCOMP3(HoursDay, 5, 2)
						' The same 32 one-character benefit mask fields as the QDBI layout, with
						' index 0 written to BenMaskX1_1.
						If Not (BenMaskX1(0) Is Nothing) Then .BenMaskX1_1 = QSSHPNET.VBStrToHPStr(BenMaskX1(0).PadRight(1), 1) Else .BenMaskX1_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(1) Is Nothing) Then .BenMaskX1_2 = QSSHPNET.VBStrToHPStr(BenMaskX1(1).PadRight(1), 1) Else .BenMaskX1_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(2) Is Nothing) Then .BenMaskX1_3 = QSSHPNET.VBStrToHPStr(BenMaskX1(2).PadRight(1), 1) Else .BenMaskX1_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(3) Is Nothing) Then .BenMaskX1_4 = QSSHPNET.VBStrToHPStr(BenMaskX1(3).PadRight(1), 1) Else .BenMaskX1_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(4) Is Nothing) Then .BenMaskX1_5 = QSSHPNET.VBStrToHPStr(BenMaskX1(4).PadRight(1), 1) Else .BenMaskX1_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(5) Is Nothing) Then .BenMaskX1_6 = QSSHPNET.VBStrToHPStr(BenMaskX1(5).PadRight(1), 1) Else .BenMaskX1_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(6) Is Nothing) Then .BenMaskX1_7 = QSSHPNET.VBStrToHPStr(BenMaskX1(6).PadRight(1), 1) Else .BenMaskX1_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(7) Is Nothing) Then .BenMaskX1_8 = QSSHPNET.VBStrToHPStr(BenMaskX1(7).PadRight(1), 1) Else .BenMaskX1_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(8) Is Nothing) Then .BenMaskX1_9 = QSSHPNET.VBStrToHPStr(BenMaskX1(8).PadRight(1), 1) Else .BenMaskX1_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(9) Is Nothing) Then .BenMaskX1_10 = QSSHPNET.VBStrToHPStr(BenMaskX1(9).PadRight(1), 1) Else .BenMaskX1_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(10) Is Nothing) Then .BenMaskX1_11 = QSSHPNET.VBStrToHPStr(BenMaskX1(10).PadRight(1), 1) Else .BenMaskX1_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(11) Is Nothing) Then .BenMaskX1_12 = QSSHPNET.VBStrToHPStr(BenMaskX1(11).PadRight(1), 1) Else .BenMaskX1_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(12) Is Nothing) Then .BenMaskX1_13 = QSSHPNET.VBStrToHPStr(BenMaskX1(12).PadRight(1), 1) Else .BenMaskX1_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(13) Is Nothing) Then .BenMaskX1_14 = QSSHPNET.VBStrToHPStr(BenMaskX1(13).PadRight(1), 1) Else .BenMaskX1_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(14) Is Nothing) Then .BenMaskX1_15 = QSSHPNET.VBStrToHPStr(BenMaskX1(14).PadRight(1), 1) Else .BenMaskX1_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(15) Is Nothing) Then .BenMaskX1_16 = QSSHPNET.VBStrToHPStr(BenMaskX1(15).PadRight(1), 1) Else .BenMaskX1_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(16) Is Nothing) Then .BenMaskX1_17 = QSSHPNET.VBStrToHPStr(BenMaskX1(16).PadRight(1), 1) Else .BenMaskX1_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(17) Is Nothing) Then .BenMaskX1_18 = QSSHPNET.VBStrToHPStr(BenMaskX1(17).PadRight(1), 1) Else .BenMaskX1_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(18) Is Nothing) Then .BenMaskX1_19 = QSSHPNET.VBStrToHPStr(BenMaskX1(18).PadRight(1), 1) Else .BenMaskX1_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(19) Is Nothing) Then .BenMaskX1_20 = QSSHPNET.VBStrToHPStr(BenMaskX1(19).PadRight(1), 1) Else .BenMaskX1_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(20) Is Nothing) Then .BenMaskX1_21 = QSSHPNET.VBStrToHPStr(BenMaskX1(20).PadRight(1), 1) Else .BenMaskX1_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(21) Is Nothing) Then .BenMaskX1_22 = QSSHPNET.VBStrToHPStr(BenMaskX1(21).PadRight(1), 1) Else .BenMaskX1_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(22) Is Nothing) Then .BenMaskX1_23 = QSSHPNET.VBStrToHPStr(BenMaskX1(22).PadRight(1), 1) Else .BenMaskX1_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(23) Is Nothing) Then .BenMaskX1_24 = QSSHPNET.VBStrToHPStr(BenMaskX1(23).PadRight(1), 1) Else .BenMaskX1_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(24) Is Nothing) Then .BenMaskX1_25 = QSSHPNET.VBStrToHPStr(BenMaskX1(24).PadRight(1), 1) Else .BenMaskX1_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(25) Is Nothing) Then .BenMaskX1_26 = QSSHPNET.VBStrToHPStr(BenMaskX1(25).PadRight(1), 1) Else .BenMaskX1_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(26) Is Nothing) Then .BenMaskX1_27 = QSSHPNET.VBStrToHPStr(BenMaskX1(26).PadRight(1), 1) Else .BenMaskX1_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(27) Is Nothing) Then .BenMaskX1_28 = QSSHPNET.VBStrToHPStr(BenMaskX1(27).PadRight(1), 1) Else .BenMaskX1_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(28) Is Nothing) Then .BenMaskX1_29 = QSSHPNET.VBStrToHPStr(BenMaskX1(28).PadRight(1), 1) Else .BenMaskX1_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(29) Is Nothing) Then .BenMaskX1_30 = QSSHPNET.VBStrToHPStr(BenMaskX1(29).PadRight(1), 1) Else .BenMaskX1_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(30) Is Nothing) Then .BenMaskX1_31 = QSSHPNET.VBStrToHPStr(BenMaskX1(30).PadRight(1), 1) Else .BenMaskX1_31 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (BenMaskX1(31) Is Nothing) Then .BenMaskX1_32 = QSSHPNET.VBStrToHPStr(BenMaskX1(31).PadRight(1), 1) Else .BenMaskX1_32 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' FteMultiplier keeps the 3, 4 arguments, here through VarToCOMP3.
						.FteMultiplier = QSSHPNET.VarToCOMP3(FteMultiplier, 3, 4)
						If Not (DisallowJobSharing Is Nothing) Then .DisallowJobSharing = QSSHPNET.VBStrToHPStr(DisallowJobSharing.PadRight(1), 1) Else .DisallowJobSharing = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (UsePosForBens Is Nothing) Then .UsePosForBens = QSSHPNET.VBStrToHPStr(UsePosForBens.PadRight(1), 1) Else .UsePosForBens = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If Not (DontProjOpen Is Nothing) Then .DontProjOpen = QSSHPNET.VBStrToHPStr(DontProjOpen.PadRight(1), 1) Else .DontProjOpen = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' This is one of the few numeric conversions identical in both branches,
						' so changing it affects both layouts.
						.MaxOverlapDays = QSSHPNET.VarToHPUnsignedNum(MaxOverlapDays, 2, 0)
						' Rfu is a single character in this layout; a Nothing value becomes one
						' space.
						If Not (Rfu Is Nothing) Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(1), 1) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
						' The audit id is four characters here. The QDBI branch gives the same
						' field eight characters.
						If Not (AuditId Is Nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
						.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
						' AuditTime uses VarToCOMP with 8, 0, matching the arguments of the QDBI
						' branch's unsigned conversion.
						.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
						
						' The HP buffer's AsString produces the returned text for every non-QDBI
						' request.
						sReturnValue = .AsString()
						
					End With
					
				Catch ex As Exception
					
					' Uses the same wording as the QDBI handler, so the reported text alone does
					' not show which layout was being built.
					sMessage = "Error in public AsString.  Class>PERPAY and structure>D_DIST_POSITION.  "
					sMessage = sMessage & "message>" & ex.Message.ToString
					sMessage = sMessage & "<stacktrace>" & ex.StackTrace.ToString
					
					MsgBox(sMessage)
					' Rethrown as an ApplicationException whose message is the full text shown in
					' the dialog, including the original stack trace.
					Throw New ApplicationException(sMessage)
					
				End Try
			End If 'qdbi  hp format type
			
			' Assigning to the function name sets the return value. This line is reached only when
			' the chosen branch completed without throwing.
			AsString = sReturnValue
		End Function
	End Structure
End Class
