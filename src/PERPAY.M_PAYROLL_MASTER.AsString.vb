' Builds one fixed-layout string from the payroll master record held in this structure, in one of
' two layouts chosen by a format name. AsString trims and upper-cases the name: "QDBI" fills the
' sQDBIInt buffer, and any other name fills the sHPInt buffer. Each field goes through a QSSHPNET
' conversion picked by its kind (text, date, unsigned number or signed amount), and the chosen
' buffer's own AsString gives the result. The two layouts differ in which fields they carry and in
' the size arguments they pass, so a new or changed field must be written into both branches
' separately. An exception inside either branch is shown in a message box and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


	Partial Public Structure M_PAYROLL_MASTER
		Implements IMasterfileRetriever


		''' <summary>
		''' Interface entry point for IMasterfileRetriever. It reads the structure's own Ppm fields,
		''' writes converted copies into one of two buffer members, and returns that buffer rendered
		''' as a string. It changes no Ppm field, but it does overwrite the buffer's contents on
		''' every call. Because either buffer holds whatever the last call wrote, the returned
		''' string is the only value a caller should rely on.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
			' Left unassigned at declaration. Every path that reaches the Return assigns it as the
			' last step of a Try, and every other path throws, so the caller never receives an
			' unset value.
			Dim output As String

			' Trimming and upper-casing make the match forgiving, so " qdbi " becomes "QDBI" and
			' takes the first branch. Any other text, including an empty string or a misspelling
			' such as "QDB", falls to Case Else and silently gets the other layout rather than an
			' error.
			Select Case Trim(UCase(DataFormatString))
				' QDBI layout. Dates here go through VBDateToHPUnsignedNum, audit times through
				' VarToHPUnsignedNum, and money or counts through VarToQDBISignedNum. Most
				' cumulative amounts use the uniform size pair 7, 2.
				Case "QDBI"
					' The Try wraps the whole fill, including the final AsString call, so a
					' failure on any single field ends the call with no partial string returned.
					Try
						' All assignments below target members of sQDBIInt. The right-hand sides
						' read this structure's own Ppm fields, because names without a leading
						' dot resolve to the enclosing structure.
						With sQDBIInt
							' Only this field uses InflateString, with arguments 3, "0" and False,
							' and not VBStrToHPStr. A null value is replaced by three spaces
							' before the call, so InflateString always receives at least three
							' characters. For example, "A" is padded to "A  " first.
							If (PpmDiSsn IsNot Nothing) Then .PpmDiSsn = QSSHPNET.InflateString(((PpmDiSsn)).PadRight(3), 3, "0", False) Else .PpmDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
							' Numeric fields have no null guard here. Whatever PpmSsn holds is
							' handed directly to VarToHPUnsignedNum with 9, 0, and any exception
							' from that call lands in the Catch below.
							.PpmSsn = QSSHPNET.VarToHPUnsignedNum(PpmSsn, 9, 0)
							' The five audit dates are read from indices 0 to 4 and written to the
							' _1 to _5 members, so the array must have at least five elements. If
							' the array is Nothing or shorter, indexing throws, and the Catch
							' reports it.
							.PpmAuditDate_1 = QSSHPNET.VBDateToHPUnsignedNum(PpmAuditDate(0))
							.PpmAuditDate_2 = QSSHPNET.VBDateToHPUnsignedNum(PpmAuditDate(1))
							.PpmAuditDate_3 = QSSHPNET.VBDateToHPUnsignedNum(PpmAuditDate(2))
							.PpmAuditDate_4 = QSSHPNET.VBDateToHPUnsignedNum(PpmAuditDate(3))
							.PpmAuditDate_5 = QSSHPNET.VBDateToHPUnsignedNum(PpmAuditDate(4))
							' Only the first audit id is written in this layout, at width 8; the
							' HP branch writes it at width 4. Each text field follows the same
							' pattern: a non-null value is right-padded with spaces to the width,
							' and a null one becomes that many spaces. PadRight never shortens, so
							' a longer value reaches VBStrToHPStr at full length.
							If (PpmAuditId(0) IsNot Nothing) Then .PpmAuditId_1 = QSSHPNET.VBStrToHPStr(((PpmAuditId(0))).PadRight(8), 8) Else .PpmAuditId_1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
							' PpmAtaxFlag is read at six indices (0 to 5), one more than the other
							' repeating groups, so that array needs at least six elements. A null
							' element becomes a single space instead of failing.
							If (PpmAtaxFlag(0) IsNot Nothing) Then .PpmAtaxFlag_1 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(0))).PadRight(1), 1) Else .PpmAtaxFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(1) IsNot Nothing) Then .PpmAtaxFlag_2 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(1))).PadRight(1), 1) Else .PpmAtaxFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(2) IsNot Nothing) Then .PpmAtaxFlag_3 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(2))).PadRight(1), 1) Else .PpmAtaxFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(3) IsNot Nothing) Then .PpmAtaxFlag_4 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(3))).PadRight(1), 1) Else .PpmAtaxFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(4) IsNot Nothing) Then .PpmAtaxFlag_5 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(4))).PadRight(1), 1) Else .PpmAtaxFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(5) IsNot Nothing) Then .PpmAtaxFlag_6 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(5))).PadRight(1), 1) Else .PpmAtaxFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Single-value text fields use the same null-to-spaces rule as the
							' array elements. For example, a null PpmAccruePayrollFlag is sent as
							' Space(1), and "Y" is sent unchanged because it already fills the
							' width of 1.
							If (PpmAccruePayrollFlag IsNot Nothing) Then .PpmAccruePayrollFlag = QSSHPNET.VBStrToHPStr(((PpmAccruePayrollFlag)).PadRight(1), 1) Else .PpmAccruePayrollFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAccrueFinalCheck IsNot Nothing) Then .PpmAccrueFinalCheck = QSSHPNET.VBStrToHPStr(((PpmAccrueFinalCheck)).PadRight(1), 1) Else .PpmAccrueFinalCheck = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Width 2 here. For example, "7" becomes "7 " before conversion, and a
							' null becomes two spaces.
							If (PpmSecRsNo IsNot Nothing) Then .PpmSecRsNo = QSSHPNET.VBStrToHPStr(((PpmSecRsNo)).PadRight(2), 2) Else .PpmSecRsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmPriUnitCode IsNot Nothing) Then .PpmPriUnitCode = QSSHPNET.VBStrToHPStr(((PpmPriUnitCode)).PadRight(3), 3) Else .PpmPriUnitCode = QSSHPNET.VBStrToHPStr(Space(3), 3)
							If (PpmSecUnitCode IsNot Nothing) Then .PpmSecUnitCode = QSSHPNET.VBStrToHPStr(((PpmSecUnitCode)).PadRight(3), 3) Else .PpmSecUnitCode = QSSHPNET.VBStrToHPStr(Space(3), 3)
							' Audit times pass through VarToHPUnsignedNum with 8, 0 in this
							' layout; the HP branch uses VarToCOMP with the same arguments.
							' Indices 0 to 4 must exist.
							.PpmAuditTime_1 = QSSHPNET.VarToHPUnsignedNum(PpmAuditTime(0), 8, 0)
							.PpmAuditTime_2 = QSSHPNET.VarToHPUnsignedNum(PpmAuditTime(1), 8, 0)
							.PpmAuditTime_3 = QSSHPNET.VarToHPUnsignedNum(PpmAuditTime(2), 8, 0)
							.PpmAuditTime_4 = QSSHPNET.VarToHPUnsignedNum(PpmAuditTime(3), 8, 0)
							.PpmAuditTime_5 = QSSHPNET.VarToHPUnsignedNum(PpmAuditTime(4), 8, 0)
							' Five marital-status flags, one per index 0 to 4. Unlike the HP
							' branch, this layout has no sixth PpmMStat6 field.
							If (PpmMStat(0) IsNot Nothing) Then .PpmMStat_1 = QSSHPNET.VBStrToHPStr(((PpmMStat(0))).PadRight(1), 1) Else .PpmMStat_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(1) IsNot Nothing) Then .PpmMStat_2 = QSSHPNET.VBStrToHPStr(((PpmMStat(1))).PadRight(1), 1) Else .PpmMStat_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(2) IsNot Nothing) Then .PpmMStat_3 = QSSHPNET.VBStrToHPStr(((PpmMStat(2))).PadRight(1), 1) Else .PpmMStat_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(3) IsNot Nothing) Then .PpmMStat_4 = QSSHPNET.VBStrToHPStr(((PpmMStat(3))).PadRight(1), 1) Else .PpmMStat_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(4) IsNot Nothing) Then .PpmMStat_5 = QSSHPNET.VBStrToHPStr(((PpmMStat(4))).PadRight(1), 1) Else .PpmMStat_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Exemption counts for indices 0 to 4 use VarToHPUnsignedNum with 2,
							' 0, identical in both layouts. The PpmExemA group that follows uses
							' the same call and arguments.
							.PpmExem_1 = QSSHPNET.VarToHPUnsignedNum(PpmExem(0), 2, 0)
							.PpmExem_2 = QSSHPNET.VarToHPUnsignedNum(PpmExem(1), 2, 0)
							.PpmExem_3 = QSSHPNET.VarToHPUnsignedNum(PpmExem(2), 2, 0)
							.PpmExem_4 = QSSHPNET.VarToHPUnsignedNum(PpmExem(3), 2, 0)
							.PpmExem_5 = QSSHPNET.VarToHPUnsignedNum(PpmExem(4), 2, 0)
							.PpmExemA_1 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(0), 2, 0)
							.PpmExemA_2 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(1), 2, 0)
							.PpmExemA_3 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(2), 2, 0)
							.PpmExemA_4 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(3), 2, 0)
							.PpmExemA_5 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(4), 2, 0)
							' Two-character text codes, one per index 0 to 4. For example, "C"
							' becomes "C " and a null element becomes "  ".
							If (PpmTaxCc(0) IsNot Nothing) Then .PpmTaxCc_1 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(0))).PadRight(2), 2) Else .PpmTaxCc_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(1) IsNot Nothing) Then .PpmTaxCc_2 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(1))).PadRight(2), 2) Else .PpmTaxCc_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(2) IsNot Nothing) Then .PpmTaxCc_3 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(2))).PadRight(2), 2) Else .PpmTaxCc_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(3) IsNot Nothing) Then .PpmTaxCc_4 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(3))).PadRight(2), 2) Else .PpmTaxCc_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(4) IsNot Nothing) Then .PpmTaxCc_5 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(4))).PadRight(2), 2) Else .PpmTaxCc_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' One-character exempt flags for indices 0 to 4. As with PpmMStat, the
							' sixth PpmExempt6 field exists only in the HP layout.
							If (PpmExempt(0) IsNot Nothing) Then .PpmExempt_1 = QSSHPNET.VBStrToHPStr(((PpmExempt(0))).PadRight(1), 1) Else .PpmExempt_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(1) IsNot Nothing) Then .PpmExempt_2 = QSSHPNET.VBStrToHPStr(((PpmExempt(1))).PadRight(1), 1) Else .PpmExempt_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(2) IsNot Nothing) Then .PpmExempt_3 = QSSHPNET.VBStrToHPStr(((PpmExempt(2))).PadRight(1), 1) Else .PpmExempt_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(3) IsNot Nothing) Then .PpmExempt_4 = QSSHPNET.VBStrToHPStr(((PpmExempt(3))).PadRight(1), 1) Else .PpmExempt_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(4) IsNot Nothing) Then .PpmExempt_5 = QSSHPNET.VBStrToHPStr(((PpmExempt(4))).PadRight(1), 1) Else .PpmExempt_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Five special-rule flags; PpmSpecRule6 is written only in the HP
							' branch.
							If (PpmSpecRule(0) IsNot Nothing) Then .PpmSpecRule_1 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(0))).PadRight(1), 1) Else .PpmSpecRule_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(1) IsNot Nothing) Then .PpmSpecRule_2 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(1))).PadRight(1), 1) Else .PpmSpecRule_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(2) IsNot Nothing) Then .PpmSpecRule_3 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(2))).PadRight(1), 1) Else .PpmSpecRule_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(3) IsNot Nothing) Then .PpmSpecRule_4 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(3))).PadRight(1), 1) Else .PpmSpecRule_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(4) IsNot Nothing) Then .PpmSpecRule_5 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(4))).PadRight(1), 1) Else .PpmSpecRule_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Signed amounts use VarToQDBISignedNum here and VarToCOMP3 in the HP
							' branch. Both branches pass 5, 2 for PpmSpecAmt and PpmAtaxAmt, so
							' these two groups are sized the same in both layouts.
							.PpmSpecAmt_1 = QSSHPNET.VarToQDBISignedNum(PpmSpecAmt(0), 5, 2)
							.PpmSpecAmt_2 = QSSHPNET.VarToQDBISignedNum(PpmSpecAmt(1), 5, 2)
							.PpmSpecAmt_3 = QSSHPNET.VarToQDBISignedNum(PpmSpecAmt(2), 5, 2)
							.PpmSpecAmt_4 = QSSHPNET.VarToQDBISignedNum(PpmSpecAmt(3), 5, 2)
							.PpmSpecAmt_5 = QSSHPNET.VarToQDBISignedNum(PpmSpecAmt(4), 5, 2)
							.PpmAtaxAmt_1 = QSSHPNET.VarToQDBISignedNum(PpmAtaxAmt(0), 5, 2)
							.PpmAtaxAmt_2 = QSSHPNET.VarToQDBISignedNum(PpmAtaxAmt(1), 5, 2)
							.PpmAtaxAmt_3 = QSSHPNET.VarToQDBISignedNum(PpmAtaxAmt(2), 5, 2)
							.PpmAtaxAmt_4 = QSSHPNET.VarToQDBISignedNum(PpmAtaxAmt(3), 5, 2)
							.PpmAtaxAmt_5 = QSSHPNET.VarToQDBISignedNum(PpmAtaxAmt(4), 5, 2)
							' Width-2 text for indices 0 to 4, with the same null-to-spaces rule
							' as the other text arrays.
							If (PpmAtaxDs(0) IsNot Nothing) Then .PpmAtaxDs_1 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(0))).PadRight(2), 2) Else .PpmAtaxDs_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(1) IsNot Nothing) Then .PpmAtaxDs_2 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(1))).PadRight(2), 2) Else .PpmAtaxDs_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(2) IsNot Nothing) Then .PpmAtaxDs_3 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(2))).PadRight(2), 2) Else .PpmAtaxDs_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(3) IsNot Nothing) Then .PpmAtaxDs_4 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(3))).PadRight(2), 2) Else .PpmAtaxDs_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(4) IsNot Nothing) Then .PpmAtaxDs_5 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(4))).PadRight(2), 2) Else .PpmAtaxDs_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' From here to the bank fields, scalar text fields are written with
							' the width shown in each call: 1, 1, 2, 6, 6, 1, 1, 2, 2. The widths
							' match the HP branch field for field.
							If (PpmSubCode IsNot Nothing) Then .PpmSubCode = QSSHPNET.VBStrToHPStr(((PpmSubCode)).PadRight(1), 1) Else .PpmSubCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSuiCode IsNot Nothing) Then .PpmSuiCode = QSSHPNET.VBStrToHPStr(((PpmSuiCode)).PadRight(1), 1) Else .PpmSuiCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmDpoFlag IsNot Nothing) Then .PpmDpoFlag = QSSHPNET.VBStrToHPStr(((PpmDpoFlag)).PadRight(2), 2) Else .PpmDpoFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' Width 6. A null PpmPaySchedule becomes six spaces, and "WK" becomes
							' "WK" followed by four spaces.
							If (PpmPaySchedule IsNot Nothing) Then .PpmPaySchedule = QSSHPNET.VBStrToHPStr(((PpmPaySchedule)).PadRight(6), 6) Else .PpmPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmStaDedProfile IsNot Nothing) Then .PpmStaDedProfile = QSSHPNET.VBStrToHPStr(((PpmStaDedProfile)).PadRight(6), 6) Else .PpmStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmBankHoldFlag IsNot Nothing) Then .PpmBankHoldFlag = QSSHPNET.VBStrToHPStr(((PpmBankHoldFlag)).PadRight(1), 1) Else .PpmBankHoldFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmBankRfu IsNot Nothing) Then .PpmBankRfu = QSSHPNET.VBStrToHPStr(((PpmBankRfu)).PadRight(1), 1) Else .PpmBankRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmPendRet IsNot Nothing) Then .PpmPendRet = QSSHPNET.VBStrToHPStr(((PpmPendRet)).PadRight(2), 2) Else .PpmPendRet = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmSmfStatus IsNot Nothing) Then .PpmSmfStatus = QSSHPNET.VBStrToHPStr(((PpmSmfStatus)).PadRight(2), 2) Else .PpmSmfStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' A single date converted like the audit dates. The value is passed
							' without a Nothing check, so its handling of an empty date depends
							' entirely on VBDateToHPUnsignedNum.
							.PpmApdPrenoteDate = QSSHPNET.VBDateToHPUnsignedNum(PpmApdPrenoteDate)
							If (PpmBankTrType IsNot Nothing) Then .PpmBankTrType = QSSHPNET.VBStrToHPStr(((PpmBankTrType)).PadRight(2), 2) Else .PpmBankTrType = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' Bank routing and account text fields are widths 10, 18 and 18, the
							' same in both layouts. Values longer than these widths are not cut
							' here, because PadRight only lengthens.
							If (PpmBankAbaNo IsNot Nothing) Then .PpmBankAbaNo = QSSHPNET.VBStrToHPStr(((PpmBankAbaNo)).PadRight(10), 10) Else .PpmBankAbaNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
							If (PpmBankAcctNo IsNot Nothing) Then .PpmBankAcctNo = QSSHPNET.VBStrToHPStr(((PpmBankAcctNo)).PadRight(18), 18) Else .PpmBankAcctNo = QSSHPNET.VBStrToHPStr(Space(18), 18)
							If (PpmCuAcctNo IsNot Nothing) Then .PpmCuAcctNo = QSSHPNET.VBStrToHPStr(((PpmCuAcctNo)).PadRight(18), 18) Else .PpmCuAcctNo = QSSHPNET.VBStrToHPStr(Space(18), 18)
							If (PpmCheckSort1 IsNot Nothing) Then .PpmCheckSort1 = QSSHPNET.VBStrToHPStr(((PpmCheckSort1)).PadRight(4), 4) Else .PpmCheckSort1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
							If (PpmCheckSort2 IsNot Nothing) Then .PpmCheckSort2 = QSSHPNET.VBStrToHPStr(((PpmCheckSort2)).PadRight(4), 4) Else .PpmCheckSort2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
							' Unsigned with 2, 0 in both layouts. PpmRetSystem further down uses
							' the same call and arguments.
							.PpmPcNo = QSSHPNET.VarToHPUnsignedNum(PpmPcNo, 2, 0)
							If (PpmEicMethod IsNot Nothing) Then .PpmEicMethod = QSSHPNET.VBStrToHPStr(((PpmEicMethod)).PadRight(1), 1) Else .PpmEicMethod = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAccruePayroll IsNot Nothing) Then .PpmAccruePayroll = QSSHPNET.VBStrToHPStr(((PpmAccruePayroll)).PadRight(1), 1) Else .PpmAccruePayroll = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmControlGroup IsNot Nothing) Then .PpmControlGroup = QSSHPNET.VBStrToHPStr(((PpmControlGroup)).PadRight(4), 4) Else .PpmControlGroup = QSSHPNET.VBStrToHPStr(Space(4), 4)
							.PpmRetSystem = QSSHPNET.VarToHPUnsignedNum(PpmRetSystem, 2, 0)
							If (PpmRsAc IsNot Nothing) Then .PpmRsAc = QSSHPNET.VBStrToHPStr(((PpmRsAc)).PadRight(2), 2) Else .PpmRsAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmRsGroup IsNot Nothing) Then .PpmRsGroup = QSSHPNET.VBStrToHPStr(((PpmRsGroup)).PadRight(6), 6) Else .PpmRsGroup = QSSHPNET.VBStrToHPStr(Space(6), 6)
							' The only amount passed with 5, 6 rather than a pair ending in 2. The
							' HP branch passes the same pair to VarToCOMP3, so any change here
							' should be made in both branches.
							.PpmRetRate = QSSHPNET.VarToQDBISignedNum(PpmRetRate, 5, 6)
							' The widest text field, at 20 characters, identical in both layouts.
							If (PpmRetMemberId IsNot Nothing) Then .PpmRetMemberId = QSSHPNET.VBStrToHPStr(((PpmRetMemberId)).PadRight(20), 20) Else .PpmRetMemberId = QSSHPNET.VBStrToHPStr(Space(20), 20)
							' Five user-defined text slots, indices 0 to 4, each width 6. A null
							' element becomes six spaces.
							If (PpmUserDefined(0) IsNot Nothing) Then .PpmUserDefined_1 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(0))).PadRight(6), 6) Else .PpmUserDefined_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(1) IsNot Nothing) Then .PpmUserDefined_2 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(1))).PadRight(6), 6) Else .PpmUserDefined_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(2) IsNot Nothing) Then .PpmUserDefined_3 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(2))).PadRight(6), 6) Else .PpmUserDefined_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(3) IsNot Nothing) Then .PpmUserDefined_4 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(3))).PadRight(6), 6) Else .PpmUserDefined_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(4) IsNot Nothing) Then .PpmUserDefined_5 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(4))).PadRight(6), 6) Else .PpmUserDefined_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							' The last-check group mixes three conversions: a date, an unsigned
							' number with 8, 0, and a signed amount with 5, 2. The HP branch uses
							' the same arguments, but VBDateToCOMP and VarToCOMP3 replace the date
							' and amount calls.
							.PpmLastCheckDate = QSSHPNET.VBDateToHPUnsignedNum(PpmLastCheckDate)
							.PpmLastCheckNum = QSSHPNET.VarToHPUnsignedNum(PpmLastCheckNum, 8, 0)
							.PpmLastCheckAmt = QSSHPNET.VarToQDBISignedNum(PpmLastCheckAmt, 5, 2)
							' Each of these retirement total groups holds exactly three elements,
							' indices 0 to 2, unlike the five-element groups above. The arrays
							' must therefore have at least three elements.
							.PpmMtdRetSGross_1 = QSSHPNET.VarToQDBISignedNum(PpmMtdRetSGross(0), 5, 2)
							.PpmMtdRetSGross_2 = QSSHPNET.VarToQDBISignedNum(PpmMtdRetSGross(1), 5, 2)
							.PpmMtdRetSGross_3 = QSSHPNET.VarToQDBISignedNum(PpmMtdRetSGross(2), 5, 2)
							.PpmMtdRetSPaid_1 = QSSHPNET.VarToQDBISignedNum(PpmMtdRetSPaid(0), 5, 2)
							.PpmMtdRetSPaid_2 = QSSHPNET.VarToQDBISignedNum(PpmMtdRetSPaid(1), 5, 2)
							.PpmMtdRetSPaid_3 = QSSHPNET.VarToQDBISignedNum(PpmMtdRetSPaid(2), 5, 2)
							.PpmQtdRetSGross_1 = QSSHPNET.VarToQDBISignedNum(PpmQtdRetSGross(0), 5, 2)
							.PpmQtdRetSGross_2 = QSSHPNET.VarToQDBISignedNum(PpmQtdRetSGross(1), 5, 2)
							.PpmQtdRetSGross_3 = QSSHPNET.VarToQDBISignedNum(PpmQtdRetSGross(2), 5, 2)
							.PpmQtdRetSPaid_1 = QSSHPNET.VarToQDBISignedNum(PpmQtdRetSPaid(0), 5, 2)
							.PpmQtdRetSPaid_2 = QSSHPNET.VarToQDBISignedNum(PpmQtdRetSPaid(1), 5, 2)
							.PpmQtdRetSPaid_3 = QSSHPNET.VarToQDBISignedNum(PpmQtdRetSPaid(2), 5, 2)
							' PpmFtdRetSGross uses 9, 2, while the matching PpmFtdRetSPaid group
							' below uses 5, 2. The HP branch keeps the same split.
							.PpmFtdRetSGross_1 = QSSHPNET.VarToQDBISignedNum(PpmFtdRetSGross(0), 9, 2)
							.PpmFtdRetSGross_2 = QSSHPNET.VarToQDBISignedNum(PpmFtdRetSGross(1), 9, 2)
							.PpmFtdRetSGross_3 = QSSHPNET.VarToQDBISignedNum(PpmFtdRetSGross(2), 9, 2)
							.PpmFtdRetSPaid_1 = QSSHPNET.VarToQDBISignedNum(PpmFtdRetSPaid(0), 5, 2)
							.PpmFtdRetSPaid_2 = QSSHPNET.VarToQDBISignedNum(PpmFtdRetSPaid(1), 5, 2)
							.PpmFtdRetSPaid_3 = QSSHPNET.VarToQDBISignedNum(PpmFtdRetSPaid(2), 5, 2)
							' The Mtd totals use 5, 2, and the Ftd hours, days and gross use 9, 2.
							' These pairs are the same in both branches.
							.PpmMtdHours = QSSHPNET.VarToQDBISignedNum(PpmMtdHours, 5, 2)
							.PpmMtdDays = QSSHPNET.VarToQDBISignedNum(PpmMtdDays, 5, 2)
							.PpmMtdGross = QSSHPNET.VarToQDBISignedNum(PpmMtdGross, 5, 2)
							.PpmFtdHours = QSSHPNET.VarToQDBISignedNum(PpmFtdHours, 9, 2)
							.PpmFtdDays = QSSHPNET.VarToQDBISignedNum(PpmFtdDays, 9, 2)
							.PpmFtdGross = QSSHPNET.VarToQDBISignedNum(PpmFtdGross, 9, 2)
							' The two salary-reserve amounts use 5, 2, and the five
							' PpmOtherTotalsRfu elements below use 9, 2, in both layouts.
							.PpmFtdSalReserve = QSSHPNET.VarToQDBISignedNum(PpmFtdSalReserve, 5, 2)
							.PpmDueSalReserve = QSSHPNET.VarToQDBISignedNum(PpmDueSalReserve, 5, 2)
							.PpmOtherTotalsRfu_1 = QSSHPNET.VarToQDBISignedNum(PpmOtherTotalsRfu(0), 9, 2)
							.PpmOtherTotalsRfu_2 = QSSHPNET.VarToQDBISignedNum(PpmOtherTotalsRfu(1), 9, 2)
							.PpmOtherTotalsRfu_3 = QSSHPNET.VarToQDBISignedNum(PpmOtherTotalsRfu(2), 9, 2)
							.PpmOtherTotalsRfu_4 = QSSHPNET.VarToQDBISignedNum(PpmOtherTotalsRfu(3), 9, 2)
							.PpmOtherTotalsRfu_5 = QSSHPNET.VarToQDBISignedNum(PpmOtherTotalsRfu(4), 9, 2)
							' In this layout every cumulative Ctd amount through PpmCtdRfu2 is
							' sent with 7, 2. The HP branch instead passes 9, 2 or 5, 2 field by
							' field. For example, PpmCtdGross is 7, 2 here and 9, 2 there, and
							' PpmCtdCarGross is 7, 2 here and 5, 2 there.
							.PpmCtdGross = QSSHPNET.VarToQDBISignedNum(PpmCtdGross, 7, 2)
							.PpmCtdCarGross = QSSHPNET.VarToQDBISignedNum(PpmCtdCarGross, 7, 2)
							' The imputed, Tai gross, Tsa and non-taxable gross groups each read
							' indices 0 to 4, so each array must have at least five elements.
							.PpmCtdImputedGross_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdImputedGross(0), 7, 2)
							.PpmCtdImputedGross_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdImputedGross(1), 7, 2)
							.PpmCtdImputedGross_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdImputedGross(2), 7, 2)
							.PpmCtdImputedGross_4 = QSSHPNET.VarToQDBISignedNum(PpmCtdImputedGross(3), 7, 2)
							.PpmCtdImputedGross_5 = QSSHPNET.VarToQDBISignedNum(PpmCtdImputedGross(4), 7, 2)
							.PpmCtdTaiGross_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiGross(0), 7, 2)
							.PpmCtdTaiGross_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiGross(1), 7, 2)
							.PpmCtdTaiGross_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiGross(2), 7, 2)
							.PpmCtdTaiGross_4 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiGross(3), 7, 2)
							.PpmCtdTaiGross_5 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiGross(4), 7, 2)
							.PpmCtdTsa_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdTsa(0), 7, 2)
							.PpmCtdTsa_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdTsa(1), 7, 2)
							.PpmCtdTsa_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdTsa(2), 7, 2)
							.PpmCtdTsa_4 = QSSHPNET.VarToQDBISignedNum(PpmCtdTsa(3), 7, 2)
							.PpmCtdTsa_5 = QSSHPNET.VarToQDBISignedNum(PpmCtdTsa(4), 7, 2)
							.PpmCtdDefComp = QSSHPNET.VarToQDBISignedNum(PpmCtdDefComp, 7, 2)
							.PpmCtdNtxGross_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdNtxGross(0), 7, 2)
							.PpmCtdNtxGross_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdNtxGross(1), 7, 2)
							.PpmCtdNtxGross_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdNtxGross(2), 7, 2)
							.PpmCtdNtxGross_4 = QSSHPNET.VarToQDBISignedNum(PpmCtdNtxGross(3), 7, 2)
							.PpmCtdNtxGross_5 = QSSHPNET.VarToQDBISignedNum(PpmCtdNtxGross(4), 7, 2)
							' Five Tai tax amounts use 7, 2 here; the HP branch sends the same
							' group with 5, 2.
							.PpmCtdTaiTax_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiTax(0), 7, 2)
							.PpmCtdTaiTax_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiTax(1), 7, 2)
							.PpmCtdTaiTax_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiTax(2), 7, 2)
							.PpmCtdTaiTax_4 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiTax(3), 7, 2)
							.PpmCtdTaiTax_5 = QSSHPNET.VarToQDBISignedNum(PpmCtdTaiTax(4), 7, 2)
							' The payroll-tax totals from here to PpmCtdSui alternate gross and
							' tax fields, all at 7, 2 in this layout. In the HP branch each gross
							' field uses 9, 2 and each tax field uses 5, 2.
							.PpmCtdFicaGross = QSSHPNET.VarToQDBISignedNum(PpmCtdFicaGross, 7, 2)
							.PpmCtdFica = QSSHPNET.VarToQDBISignedNum(PpmCtdFica, 7, 2)
							.PpmCtdMedicareGross = QSSHPNET.VarToQDBISignedNum(PpmCtdMedicareGross, 7, 2)
							.PpmCtdMedicare = QSSHPNET.VarToQDBISignedNum(PpmCtdMedicare, 7, 2)
							.PpmCtdSurvBen = QSSHPNET.VarToQDBISignedNum(PpmCtdSurvBen, 7, 2)
							.PpmCtdSdiGross = QSSHPNET.VarToQDBISignedNum(PpmCtdSdiGross, 7, 2)
							.PpmCtdSdi = QSSHPNET.VarToQDBISignedNum(PpmCtdSdi, 7, 2)
							.PpmCtdSuiGross = QSSHPNET.VarToQDBISignedNum(PpmCtdSuiGross, 7, 2)
							.PpmCtdSui = QSSHPNET.VarToQDBISignedNum(PpmCtdSui, 7, 2)
							' Three-element group, indices 0 to 2, like PpmCtdRetSTs and
							' PpmCtdRetSEmpr below.
							.PpmCtdRetSPaid_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSPaid(0), 7, 2)
							.PpmCtdRetSPaid_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSPaid(1), 7, 2)
							.PpmCtdRetSPaid_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSPaid(2), 7, 2)
							.PpmCtdDed = QSSHPNET.VarToQDBISignedNum(PpmCtdDed, 7, 2)
							.PpmCtdEic = QSSHPNET.VarToQDBISignedNum(PpmCtdEic, 7, 2)
							.PpmCtdNetPay = QSSHPNET.VarToQDBISignedNum(PpmCtdNetPay, 7, 2)
							.PpmCtdRetSTs_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSTs(0), 7, 2)
							.PpmCtdRetSTs_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSTs(1), 7, 2)
							.PpmCtdRetSTs_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSTs(2), 7, 2)
							.PpmCtdRetSEmpr_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSEmpr(0), 7, 2)
							.PpmCtdRetSEmpr_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSEmpr(1), 7, 2)
							.PpmCtdRetSEmpr_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdRetSEmpr(2), 7, 2)
							' The employer Fica and Medicare totals use 7, 2 here and 9, 2 in the
							' HP branch.
							.PpmCtdFicaEmpr = QSSHPNET.VarToQDBISignedNum(PpmCtdFicaEmpr, 7, 2)
							.PpmCtdMediEmpr = QSSHPNET.VarToQDBISignedNum(PpmCtdMediEmpr, 7, 2)
							' Three reserved Ctd slots, indices 0 to 2, at 7, 2. The HP branch
							' writes the same three with 9, 2.
							.PpmCtdRfu_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdRfu(0), 7, 2)
							.PpmCtdRfu_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdRfu(1), 7, 2)
							.PpmCtdRfu_3 = QSSHPNET.VarToQDBISignedNum(PpmCtdRfu(2), 7, 2)
							' Only this layout has PpmCtdRfu2. It reads indices 0 and 1, so that
							' array needs only two elements, and the HP branch never touches it.
							.PpmCtdRfu2_1 = QSSHPNET.VarToQDBISignedNum(PpmCtdRfu2(0), 7, 2)
							.PpmCtdRfu2_2 = QSSHPNET.VarToQDBISignedNum(PpmCtdRfu2(1), 7, 2)
							' Three Tai2020 text fields of widths 1, 1 and 8, written identically
							' in both layouts with the usual null-to-spaces rule.
							If (PpmTai2020Flag IsNot Nothing) Then .PpmTai2020Flag = QSSHPNET.VBStrToHPStr(((PpmTai2020Flag)).PadRight(1), 1) Else .PpmTai2020Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmTai20202Jobs IsNot Nothing) Then .PpmTai20202Jobs = QSSHPNET.VBStrToHPStr(((PpmTai20202Jobs)).PadRight(1), 1) Else .PpmTai20202Jobs = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmTai2020RFUFlags IsNot Nothing) Then .PpmTai2020RFUFlags = QSSHPNET.VBStrToHPStr(((PpmTai2020RFUFlags)).PadRight(8), 8) Else .PpmTai2020RFUFlags = QSSHPNET.VBStrToHPStr(Space(8), 8)
							' The three Ppm2020 amount groups each read indices 0 to 4 and use 7,
							' 2 here. The HP branch uses 5, 2 for all fifteen.
							.Ppm2020RTaxAmt_1 = QSSHPNET.VarToQDBISignedNum(Ppm2020RTaxAmt(0), 7, 2)
							.Ppm2020RTaxAmt_2 = QSSHPNET.VarToQDBISignedNum(Ppm2020RTaxAmt(1), 7, 2)
							.Ppm2020RTaxAmt_3 = QSSHPNET.VarToQDBISignedNum(Ppm2020RTaxAmt(2), 7, 2)
							.Ppm2020RTaxAmt_4 = QSSHPNET.VarToQDBISignedNum(Ppm2020RTaxAmt(3), 7, 2)
							.Ppm2020RTaxAmt_5 = QSSHPNET.VarToQDBISignedNum(Ppm2020RTaxAmt(4), 7, 2)
							.Ppm2020AWageAmt_1 = QSSHPNET.VarToQDBISignedNum(Ppm2020AWageAmt(0), 7, 2)
							.Ppm2020AWageAmt_2 = QSSHPNET.VarToQDBISignedNum(Ppm2020AWageAmt(1), 7, 2)
							.Ppm2020AWageAmt_3 = QSSHPNET.VarToQDBISignedNum(Ppm2020AWageAmt(2), 7, 2)
							.Ppm2020AWageAmt_4 = QSSHPNET.VarToQDBISignedNum(Ppm2020AWageAmt(3), 7, 2)
							.Ppm2020AWageAmt_5 = QSSHPNET.VarToQDBISignedNum(Ppm2020AWageAmt(4), 7, 2)
							.Ppm2020RWageAmt_1 = QSSHPNET.VarToQDBISignedNum(Ppm2020RWageAmt(0), 7, 2)
							.Ppm2020RWageAmt_2 = QSSHPNET.VarToQDBISignedNum(Ppm2020RWageAmt(1), 7, 2)
							.Ppm2020RWageAmt_3 = QSSHPNET.VarToQDBISignedNum(Ppm2020RWageAmt(2), 7, 2)
							.Ppm2020RWageAmt_4 = QSSHPNET.VarToQDBISignedNum(Ppm2020RWageAmt(3), 7, 2)
							.Ppm2020RWageAmt_5 = QSSHPNET.VarToQDBISignedNum(Ppm2020RWageAmt(4), 7, 2)
							' The text returned comes from the filled buffer's own AsString, not
							' from the Ppm fields, so a field assigned above but left out of that
							' buffer's layout would not appear.
							output = sQDBIInt.AsString()
						End With
					Catch ex As Exception
						' MsgBox opens a modal dialog and blocks until it is dismissed, so a
						' non-interactive caller stalls here before the exception is raised. The
						' text names the class and structure and includes the original message and
						' stack trace.
						MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						' The new ApplicationException carries the original details only as text
						' in its message, built the same way as the dialog text. Callers catching
						' it therefore see ApplicationException rather than the original exception
						' type.
						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				' HP layout, taken for any name other than QDBI. Dates go through VBDateToCOMP,
				' audit times through VarToCOMP, and amounts through VarToCOMP3. This branch adds
				' PpmSsn0 and the sixth PpmMStat6, PpmExempt6 and PpmSpecRule6 fields, and it
				' omits PpmCtdRfu2.
				Case Else
					Try
						' Fills the sHPInt buffer, leaving sQDBIInt untouched for this call.
						With sHPInt
							' PpmDiSsn is written as plain text of width 2 here, without the
							' InflateString call and width 3 used in the QDBI branch. For example,
							' "A" becomes "A " and a null becomes two spaces.
							If (PpmDiSsn IsNot Nothing) Then .PpmDiSsn = QSSHPNET.VBStrToHPStr(((PpmDiSsn)).PadRight(2), 2) Else .PpmDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' PpmSsn0 is written only in this layout, as an unsigned number with
							' 1, 0, just before the nine-digit PpmSsn.
							.PpmSsn0 = QSSHPNET.VarToHPUnsignedNum(PpmSsn0, 1, 0)
							.PpmSsn = QSSHPNET.VarToHPUnsignedNum(PpmSsn, 9, 0)
							' The same five audit dates as in the QDBI branch, now passed through
							' VBDateToCOMP. Indices 0 to 4 must exist.
							.PpmAuditDate_1 = QSSHPNET.VBDateToCOMP(PpmAuditDate(0))
							.PpmAuditDate_2 = QSSHPNET.VBDateToCOMP(PpmAuditDate(1))
							.PpmAuditDate_3 = QSSHPNET.VBDateToCOMP(PpmAuditDate(2))
							.PpmAuditDate_4 = QSSHPNET.VBDateToCOMP(PpmAuditDate(3))
							.PpmAuditDate_5 = QSSHPNET.VBDateToCOMP(PpmAuditDate(4))
							' The audit id is written at width 4 here against 8 in QDBI. Padding
							' stops at 4, but a longer value is still passed to VBStrToHPStr in
							' full.
							If (PpmAuditId(0) IsNot Nothing) Then .PpmAuditId_1 = QSSHPNET.VBStrToHPStr(((PpmAuditId(0))).PadRight(4), 4) Else .PpmAuditId_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
							If (PpmAtaxFlag(0) IsNot Nothing) Then .PpmAtaxFlag_1 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(0))).PadRight(1), 1) Else .PpmAtaxFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(1) IsNot Nothing) Then .PpmAtaxFlag_2 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(1))).PadRight(1), 1) Else .PpmAtaxFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(2) IsNot Nothing) Then .PpmAtaxFlag_3 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(2))).PadRight(1), 1) Else .PpmAtaxFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(3) IsNot Nothing) Then .PpmAtaxFlag_4 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(3))).PadRight(1), 1) Else .PpmAtaxFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(4) IsNot Nothing) Then .PpmAtaxFlag_5 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(4))).PadRight(1), 1) Else .PpmAtaxFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAtaxFlag(5) IsNot Nothing) Then .PpmAtaxFlag_6 = QSSHPNET.VBStrToHPStr(((PpmAtaxFlag(5))).PadRight(1), 1) Else .PpmAtaxFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAccruePayrollFlag IsNot Nothing) Then .PpmAccruePayrollFlag = QSSHPNET.VBStrToHPStr(((PpmAccruePayrollFlag)).PadRight(1), 1) Else .PpmAccruePayrollFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAccrueFinalCheck IsNot Nothing) Then .PpmAccrueFinalCheck = QSSHPNET.VBStrToHPStr(((PpmAccrueFinalCheck)).PadRight(1), 1) Else .PpmAccrueFinalCheck = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSecRsNo IsNot Nothing) Then .PpmSecRsNo = QSSHPNET.VBStrToHPStr(((PpmSecRsNo)).PadRight(2), 2) Else .PpmSecRsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmPriUnitCode IsNot Nothing) Then .PpmPriUnitCode = QSSHPNET.VBStrToHPStr(((PpmPriUnitCode)).PadRight(3), 3) Else .PpmPriUnitCode = QSSHPNET.VBStrToHPStr(Space(3), 3)
							If (PpmSecUnitCode IsNot Nothing) Then .PpmSecUnitCode = QSSHPNET.VBStrToHPStr(((PpmSecUnitCode)).PadRight(3), 3) Else .PpmSecUnitCode = QSSHPNET.VBStrToHPStr(Space(3), 3)
							' Audit times use VarToCOMP with 8, 0, the only fields converted by
							' that call.
							.PpmAuditTime_1 = QSSHPNET.VarToCOMP(PpmAuditTime(0), 8, 0)
							.PpmAuditTime_2 = QSSHPNET.VarToCOMP(PpmAuditTime(1), 8, 0)
							.PpmAuditTime_3 = QSSHPNET.VarToCOMP(PpmAuditTime(2), 8, 0)
							.PpmAuditTime_4 = QSSHPNET.VarToCOMP(PpmAuditTime(3), 8, 0)
							.PpmAuditTime_5 = QSSHPNET.VarToCOMP(PpmAuditTime(4), 8, 0)
							If (PpmMStat(0) IsNot Nothing) Then .PpmMStat_1 = QSSHPNET.VBStrToHPStr(((PpmMStat(0))).PadRight(1), 1) Else .PpmMStat_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(1) IsNot Nothing) Then .PpmMStat_2 = QSSHPNET.VBStrToHPStr(((PpmMStat(1))).PadRight(1), 1) Else .PpmMStat_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(2) IsNot Nothing) Then .PpmMStat_3 = QSSHPNET.VBStrToHPStr(((PpmMStat(2))).PadRight(1), 1) Else .PpmMStat_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(3) IsNot Nothing) Then .PpmMStat_4 = QSSHPNET.VBStrToHPStr(((PpmMStat(3))).PadRight(1), 1) Else .PpmMStat_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmMStat(4) IsNot Nothing) Then .PpmMStat_5 = QSSHPNET.VBStrToHPStr(((PpmMStat(4))).PadRight(1), 1) Else .PpmMStat_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' A scalar sixth status flag that follows the five array elements,
							' width 1. It is not part of the PpmMStat array and is not written in
							' the QDBI branch.
							If (PpmMStat6 IsNot Nothing) Then .PpmMStat6 = QSSHPNET.VBStrToHPStr(((PpmMStat6)).PadRight(1), 1) Else .PpmMStat6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							.PpmExem_1 = QSSHPNET.VarToHPUnsignedNum(PpmExem(0), 2, 0)
							.PpmExem_2 = QSSHPNET.VarToHPUnsignedNum(PpmExem(1), 2, 0)
							.PpmExem_3 = QSSHPNET.VarToHPUnsignedNum(PpmExem(2), 2, 0)
							.PpmExem_4 = QSSHPNET.VarToHPUnsignedNum(PpmExem(3), 2, 0)
							.PpmExem_5 = QSSHPNET.VarToHPUnsignedNum(PpmExem(4), 2, 0)
							.PpmExemA_1 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(0), 2, 0)
							.PpmExemA_2 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(1), 2, 0)
							.PpmExemA_3 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(2), 2, 0)
							.PpmExemA_4 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(3), 2, 0)
							.PpmExemA_5 = QSSHPNET.VarToHPUnsignedNum(PpmExemA(4), 2, 0)
							If (PpmTaxCc(0) IsNot Nothing) Then .PpmTaxCc_1 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(0))).PadRight(2), 2) Else .PpmTaxCc_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(1) IsNot Nothing) Then .PpmTaxCc_2 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(1))).PadRight(2), 2) Else .PpmTaxCc_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(2) IsNot Nothing) Then .PpmTaxCc_3 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(2))).PadRight(2), 2) Else .PpmTaxCc_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(3) IsNot Nothing) Then .PpmTaxCc_4 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(3))).PadRight(2), 2) Else .PpmTaxCc_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmTaxCc(4) IsNot Nothing) Then .PpmTaxCc_5 = QSSHPNET.VBStrToHPStr(((PpmTaxCc(4))).PadRight(2), 2) Else .PpmTaxCc_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmExempt(0) IsNot Nothing) Then .PpmExempt_1 = QSSHPNET.VBStrToHPStr(((PpmExempt(0))).PadRight(1), 1) Else .PpmExempt_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(1) IsNot Nothing) Then .PpmExempt_2 = QSSHPNET.VBStrToHPStr(((PpmExempt(1))).PadRight(1), 1) Else .PpmExempt_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(2) IsNot Nothing) Then .PpmExempt_3 = QSSHPNET.VBStrToHPStr(((PpmExempt(2))).PadRight(1), 1) Else .PpmExempt_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(3) IsNot Nothing) Then .PpmExempt_4 = QSSHPNET.VBStrToHPStr(((PpmExempt(3))).PadRight(1), 1) Else .PpmExempt_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmExempt(4) IsNot Nothing) Then .PpmExempt_5 = QSSHPNET.VBStrToHPStr(((PpmExempt(4))).PadRight(1), 1) Else .PpmExempt_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' A scalar sixth exempt flag, width 1, present only in this layout.
							If (PpmExempt6 IsNot Nothing) Then .PpmExempt6 = QSSHPNET.VBStrToHPStr(((PpmExempt6)).PadRight(1), 1) Else .PpmExempt6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(0) IsNot Nothing) Then .PpmSpecRule_1 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(0))).PadRight(1), 1) Else .PpmSpecRule_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(1) IsNot Nothing) Then .PpmSpecRule_2 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(1))).PadRight(1), 1) Else .PpmSpecRule_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(2) IsNot Nothing) Then .PpmSpecRule_3 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(2))).PadRight(1), 1) Else .PpmSpecRule_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(3) IsNot Nothing) Then .PpmSpecRule_4 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(3))).PadRight(1), 1) Else .PpmSpecRule_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSpecRule(4) IsNot Nothing) Then .PpmSpecRule_5 = QSSHPNET.VBStrToHPStr(((PpmSpecRule(4))).PadRight(1), 1) Else .PpmSpecRule_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' A scalar sixth special-rule flag, width 1, present only in this
							' layout.
							If (PpmSpecRule6 IsNot Nothing) Then .PpmSpecRule6 = QSSHPNET.VBStrToHPStr(((PpmSpecRule6)).PadRight(1), 1) Else .PpmSpecRule6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
							' Amounts in this branch use VarToCOMP3. The size pairs for PpmSpecAmt
							' and PpmAtaxAmt match the QDBI branch at 5, 2.
							.PpmSpecAmt_1 = QSSHPNET.VarToCOMP3(PpmSpecAmt(0), 5, 2)
							.PpmSpecAmt_2 = QSSHPNET.VarToCOMP3(PpmSpecAmt(1), 5, 2)
							.PpmSpecAmt_3 = QSSHPNET.VarToCOMP3(PpmSpecAmt(2), 5, 2)
							.PpmSpecAmt_4 = QSSHPNET.VarToCOMP3(PpmSpecAmt(3), 5, 2)
							.PpmSpecAmt_5 = QSSHPNET.VarToCOMP3(PpmSpecAmt(4), 5, 2)
							.PpmAtaxAmt_1 = QSSHPNET.VarToCOMP3(PpmAtaxAmt(0), 5, 2)
							.PpmAtaxAmt_2 = QSSHPNET.VarToCOMP3(PpmAtaxAmt(1), 5, 2)
							.PpmAtaxAmt_3 = QSSHPNET.VarToCOMP3(PpmAtaxAmt(2), 5, 2)
							.PpmAtaxAmt_4 = QSSHPNET.VarToCOMP3(PpmAtaxAmt(3), 5, 2)
							.PpmAtaxAmt_5 = QSSHPNET.VarToCOMP3(PpmAtaxAmt(4), 5, 2)
							If (PpmAtaxDs(0) IsNot Nothing) Then .PpmAtaxDs_1 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(0))).PadRight(2), 2) Else .PpmAtaxDs_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(1) IsNot Nothing) Then .PpmAtaxDs_2 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(1))).PadRight(2), 2) Else .PpmAtaxDs_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(2) IsNot Nothing) Then .PpmAtaxDs_3 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(2))).PadRight(2), 2) Else .PpmAtaxDs_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(3) IsNot Nothing) Then .PpmAtaxDs_4 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(3))).PadRight(2), 2) Else .PpmAtaxDs_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmAtaxDs(4) IsNot Nothing) Then .PpmAtaxDs_5 = QSSHPNET.VBStrToHPStr(((PpmAtaxDs(4))).PadRight(2), 2) Else .PpmAtaxDs_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmSubCode IsNot Nothing) Then .PpmSubCode = QSSHPNET.VBStrToHPStr(((PpmSubCode)).PadRight(1), 1) Else .PpmSubCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmSuiCode IsNot Nothing) Then .PpmSuiCode = QSSHPNET.VBStrToHPStr(((PpmSuiCode)).PadRight(1), 1) Else .PpmSuiCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmDpoFlag IsNot Nothing) Then .PpmDpoFlag = QSSHPNET.VBStrToHPStr(((PpmDpoFlag)).PadRight(2), 2) Else .PpmDpoFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmPaySchedule IsNot Nothing) Then .PpmPaySchedule = QSSHPNET.VBStrToHPStr(((PpmPaySchedule)).PadRight(6), 6) Else .PpmPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmStaDedProfile IsNot Nothing) Then .PpmStaDedProfile = QSSHPNET.VBStrToHPStr(((PpmStaDedProfile)).PadRight(6), 6) Else .PpmStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmBankHoldFlag IsNot Nothing) Then .PpmBankHoldFlag = QSSHPNET.VBStrToHPStr(((PpmBankHoldFlag)).PadRight(1), 1) Else .PpmBankHoldFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmBankRfu IsNot Nothing) Then .PpmBankRfu = QSSHPNET.VBStrToHPStr(((PpmBankRfu)).PadRight(1), 1) Else .PpmBankRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmPendRet IsNot Nothing) Then .PpmPendRet = QSSHPNET.VBStrToHPStr(((PpmPendRet)).PadRight(2), 2) Else .PpmPendRet = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmSmfStatus IsNot Nothing) Then .PpmSmfStatus = QSSHPNET.VBStrToHPStr(((PpmSmfStatus)).PadRight(2), 2) Else .PpmSmfStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
							' A single date converted with VBDateToCOMP. As in the QDBI branch,
							' there is no Nothing check before the call.
							.PpmApdPrenoteDate = QSSHPNET.VBDateToCOMP(PpmApdPrenoteDate)
							If (PpmBankTrType IsNot Nothing) Then .PpmBankTrType = QSSHPNET.VBStrToHPStr(((PpmBankTrType)).PadRight(2), 2) Else .PpmBankTrType = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmBankAbaNo IsNot Nothing) Then .PpmBankAbaNo = QSSHPNET.VBStrToHPStr(((PpmBankAbaNo)).PadRight(10), 10) Else .PpmBankAbaNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
							If (PpmBankAcctNo IsNot Nothing) Then .PpmBankAcctNo = QSSHPNET.VBStrToHPStr(((PpmBankAcctNo)).PadRight(18), 18) Else .PpmBankAcctNo = QSSHPNET.VBStrToHPStr(Space(18), 18)
							If (PpmCuAcctNo IsNot Nothing) Then .PpmCuAcctNo = QSSHPNET.VBStrToHPStr(((PpmCuAcctNo)).PadRight(18), 18) Else .PpmCuAcctNo = QSSHPNET.VBStrToHPStr(Space(18), 18)
							If (PpmCheckSort1 IsNot Nothing) Then .PpmCheckSort1 = QSSHPNET.VBStrToHPStr(((PpmCheckSort1)).PadRight(4), 4) Else .PpmCheckSort1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
							If (PpmCheckSort2 IsNot Nothing) Then .PpmCheckSort2 = QSSHPNET.VBStrToHPStr(((PpmCheckSort2)).PadRight(4), 4) Else .PpmCheckSort2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
							.PpmPcNo = QSSHPNET.VarToHPUnsignedNum(PpmPcNo, 2, 0)
							If (PpmEicMethod IsNot Nothing) Then .PpmEicMethod = QSSHPNET.VBStrToHPStr(((PpmEicMethod)).PadRight(1), 1) Else .PpmEicMethod = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmAccruePayroll IsNot Nothing) Then .PpmAccruePayroll = QSSHPNET.VBStrToHPStr(((PpmAccruePayroll)).PadRight(1), 1) Else .PpmAccruePayroll = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmControlGroup IsNot Nothing) Then .PpmControlGroup = QSSHPNET.VBStrToHPStr(((PpmControlGroup)).PadRight(4), 4) Else .PpmControlGroup = QSSHPNET.VBStrToHPStr(Space(4), 4)
							.PpmRetSystem = QSSHPNET.VarToHPUnsignedNum(PpmRetSystem, 2, 0)
							If (PpmRsAc IsNot Nothing) Then .PpmRsAc = QSSHPNET.VBStrToHPStr(((PpmRsAc)).PadRight(2), 2) Else .PpmRsAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
							If (PpmRsGroup IsNot Nothing) Then .PpmRsGroup = QSSHPNET.VBStrToHPStr(((PpmRsGroup)).PadRight(6), 6) Else .PpmRsGroup = QSSHPNET.VBStrToHPStr(Space(6), 6)
							' The same 5, 6 pair as the QDBI branch, passed to VarToCOMP3.
							.PpmRetRate = QSSHPNET.VarToCOMP3(PpmRetRate, 5, 6)
							If (PpmRetMemberId IsNot Nothing) Then .PpmRetMemberId = QSSHPNET.VBStrToHPStr(((PpmRetMemberId)).PadRight(20), 20) Else .PpmRetMemberId = QSSHPNET.VBStrToHPStr(Space(20), 20)
							If (PpmUserDefined(0) IsNot Nothing) Then .PpmUserDefined_1 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(0))).PadRight(6), 6) Else .PpmUserDefined_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(1) IsNot Nothing) Then .PpmUserDefined_2 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(1))).PadRight(6), 6) Else .PpmUserDefined_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(2) IsNot Nothing) Then .PpmUserDefined_3 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(2))).PadRight(6), 6) Else .PpmUserDefined_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(3) IsNot Nothing) Then .PpmUserDefined_4 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(3))).PadRight(6), 6) Else .PpmUserDefined_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							If (PpmUserDefined(4) IsNot Nothing) Then .PpmUserDefined_5 = QSSHPNET.VBStrToHPStr(((PpmUserDefined(4))).PadRight(6), 6) Else .PpmUserDefined_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
							' The last-check date uses VBDateToCOMP; the check number and amount
							' keep the QDBI arguments 8, 0 and 5, 2.
							.PpmLastCheckDate = QSSHPNET.VBDateToCOMP(PpmLastCheckDate)
							.PpmLastCheckNum = QSSHPNET.VarToHPUnsignedNum(PpmLastCheckNum, 8, 0)
							.PpmLastCheckAmt = QSSHPNET.VarToCOMP3(PpmLastCheckAmt, 5, 2)
							' The Mtd, Qtd and Ftd retirement groups keep the same index ranges (0
							' to 2) and size pairs as the QDBI branch; only the conversion call
							' changes.
							.PpmMtdRetSGross_1 = QSSHPNET.VarToCOMP3(PpmMtdRetSGross(0), 5, 2)
							.PpmMtdRetSGross_2 = QSSHPNET.VarToCOMP3(PpmMtdRetSGross(1), 5, 2)
							.PpmMtdRetSGross_3 = QSSHPNET.VarToCOMP3(PpmMtdRetSGross(2), 5, 2)
							.PpmMtdRetSPaid_1 = QSSHPNET.VarToCOMP3(PpmMtdRetSPaid(0), 5, 2)
							.PpmMtdRetSPaid_2 = QSSHPNET.VarToCOMP3(PpmMtdRetSPaid(1), 5, 2)
							.PpmMtdRetSPaid_3 = QSSHPNET.VarToCOMP3(PpmMtdRetSPaid(2), 5, 2)
							.PpmQtdRetSGross_1 = QSSHPNET.VarToCOMP3(PpmQtdRetSGross(0), 5, 2)
							.PpmQtdRetSGross_2 = QSSHPNET.VarToCOMP3(PpmQtdRetSGross(1), 5, 2)
							.PpmQtdRetSGross_3 = QSSHPNET.VarToCOMP3(PpmQtdRetSGross(2), 5, 2)
							.PpmQtdRetSPaid_1 = QSSHPNET.VarToCOMP3(PpmQtdRetSPaid(0), 5, 2)
							.PpmQtdRetSPaid_2 = QSSHPNET.VarToCOMP3(PpmQtdRetSPaid(1), 5, 2)
							.PpmQtdRetSPaid_3 = QSSHPNET.VarToCOMP3(PpmQtdRetSPaid(2), 5, 2)
							.PpmFtdRetSGross_1 = QSSHPNET.VarToCOMP3(PpmFtdRetSGross(0), 9, 2)
							.PpmFtdRetSGross_2 = QSSHPNET.VarToCOMP3(PpmFtdRetSGross(1), 9, 2)
							.PpmFtdRetSGross_3 = QSSHPNET.VarToCOMP3(PpmFtdRetSGross(2), 9, 2)
							.PpmFtdRetSPaid_1 = QSSHPNET.VarToCOMP3(PpmFtdRetSPaid(0), 5, 2)
							.PpmFtdRetSPaid_2 = QSSHPNET.VarToCOMP3(PpmFtdRetSPaid(1), 5, 2)
							.PpmFtdRetSPaid_3 = QSSHPNET.VarToCOMP3(PpmFtdRetSPaid(2), 5, 2)
							.PpmMtdHours = QSSHPNET.VarToCOMP3(PpmMtdHours, 5, 2)
							.PpmMtdDays = QSSHPNET.VarToCOMP3(PpmMtdDays, 5, 2)
							.PpmMtdGross = QSSHPNET.VarToCOMP3(PpmMtdGross, 5, 2)
							.PpmFtdHours = QSSHPNET.VarToCOMP3(PpmFtdHours, 9, 2)
							.PpmFtdDays = QSSHPNET.VarToCOMP3(PpmFtdDays, 9, 2)
							.PpmFtdGross = QSSHPNET.VarToCOMP3(PpmFtdGross, 9, 2)
							.PpmFtdSalReserve = QSSHPNET.VarToCOMP3(PpmFtdSalReserve, 5, 2)
							.PpmDueSalReserve = QSSHPNET.VarToCOMP3(PpmDueSalReserve, 5, 2)
							.PpmOtherTotalsRfu_1 = QSSHPNET.VarToCOMP3(PpmOtherTotalsRfu(0), 9, 2)
							.PpmOtherTotalsRfu_2 = QSSHPNET.VarToCOMP3(PpmOtherTotalsRfu(1), 9, 2)
							.PpmOtherTotalsRfu_3 = QSSHPNET.VarToCOMP3(PpmOtherTotalsRfu(2), 9, 2)
							.PpmOtherTotalsRfu_4 = QSSHPNET.VarToCOMP3(PpmOtherTotalsRfu(3), 9, 2)
							.PpmOtherTotalsRfu_5 = QSSHPNET.VarToCOMP3(PpmOtherTotalsRfu(4), 9, 2)
							' The Ctd sizes begin to differ from QDBI here. PpmCtdGross gets 9, 2
							' and PpmCtdCarGross gets 5, 2, where QDBI passes 7, 2 for both.
							.PpmCtdGross = QSSHPNET.VarToCOMP3(PpmCtdGross, 9, 2)
							.PpmCtdCarGross = QSSHPNET.VarToCOMP3(PpmCtdCarGross, 5, 2)
							' Imputed gross uses 5, 2 for indices 0 to 4, against 7, 2 in QDBI.
							.PpmCtdImputedGross_1 = QSSHPNET.VarToCOMP3(PpmCtdImputedGross(0), 5, 2)
							.PpmCtdImputedGross_2 = QSSHPNET.VarToCOMP3(PpmCtdImputedGross(1), 5, 2)
							.PpmCtdImputedGross_3 = QSSHPNET.VarToCOMP3(PpmCtdImputedGross(2), 5, 2)
							.PpmCtdImputedGross_4 = QSSHPNET.VarToCOMP3(PpmCtdImputedGross(3), 5, 2)
							.PpmCtdImputedGross_5 = QSSHPNET.VarToCOMP3(PpmCtdImputedGross(4), 5, 2)
							' Tai gross uses 9, 2 for indices 0 to 4, against 7, 2 in QDBI.
							.PpmCtdTaiGross_1 = QSSHPNET.VarToCOMP3(PpmCtdTaiGross(0), 9, 2)
							.PpmCtdTaiGross_2 = QSSHPNET.VarToCOMP3(PpmCtdTaiGross(1), 9, 2)
							.PpmCtdTaiGross_3 = QSSHPNET.VarToCOMP3(PpmCtdTaiGross(2), 9, 2)
							.PpmCtdTaiGross_4 = QSSHPNET.VarToCOMP3(PpmCtdTaiGross(3), 9, 2)
							.PpmCtdTaiGross_5 = QSSHPNET.VarToCOMP3(PpmCtdTaiGross(4), 9, 2)
							' The Tsa group, PpmCtdDefComp, the non-taxable gross group and the
							' Tai tax group all use 5, 2 in this layout.
							.PpmCtdTsa_1 = QSSHPNET.VarToCOMP3(PpmCtdTsa(0), 5, 2)
							.PpmCtdTsa_2 = QSSHPNET.VarToCOMP3(PpmCtdTsa(1), 5, 2)
							.PpmCtdTsa_3 = QSSHPNET.VarToCOMP3(PpmCtdTsa(2), 5, 2)
							.PpmCtdTsa_4 = QSSHPNET.VarToCOMP3(PpmCtdTsa(3), 5, 2)
							.PpmCtdTsa_5 = QSSHPNET.VarToCOMP3(PpmCtdTsa(4), 5, 2)
							.PpmCtdDefComp = QSSHPNET.VarToCOMP3(PpmCtdDefComp, 5, 2)
							.PpmCtdNtxGross_1 = QSSHPNET.VarToCOMP3(PpmCtdNtxGross(0), 5, 2)
							.PpmCtdNtxGross_2 = QSSHPNET.VarToCOMP3(PpmCtdNtxGross(1), 5, 2)
							.PpmCtdNtxGross_3 = QSSHPNET.VarToCOMP3(PpmCtdNtxGross(2), 5, 2)
							.PpmCtdNtxGross_4 = QSSHPNET.VarToCOMP3(PpmCtdNtxGross(3), 5, 2)
							.PpmCtdNtxGross_5 = QSSHPNET.VarToCOMP3(PpmCtdNtxGross(4), 5, 2)
							.PpmCtdTaiTax_1 = QSSHPNET.VarToCOMP3(PpmCtdTaiTax(0), 5, 2)
							.PpmCtdTaiTax_2 = QSSHPNET.VarToCOMP3(PpmCtdTaiTax(1), 5, 2)
							.PpmCtdTaiTax_3 = QSSHPNET.VarToCOMP3(PpmCtdTaiTax(2), 5, 2)
							.PpmCtdTaiTax_4 = QSSHPNET.VarToCOMP3(PpmCtdTaiTax(3), 5, 2)
							.PpmCtdTaiTax_5 = QSSHPNET.VarToCOMP3(PpmCtdTaiTax(4), 5, 2)
							' Gross totals here use 9, 2 and their matching tax totals use 5, 2,
							' so PpmCtdFicaGross gets 9, 2 while PpmCtdFica gets 5, 2. The
							' Medicare, Sdi and Sui pairs below follow the same split.
							.PpmCtdFicaGross = QSSHPNET.VarToCOMP3(PpmCtdFicaGross, 9, 2)
							.PpmCtdFica = QSSHPNET.VarToCOMP3(PpmCtdFica, 5, 2)
							.PpmCtdMedicareGross = QSSHPNET.VarToCOMP3(PpmCtdMedicareGross, 9, 2)
							.PpmCtdMedicare = QSSHPNET.VarToCOMP3(PpmCtdMedicare, 5, 2)
							.PpmCtdSurvBen = QSSHPNET.VarToCOMP3(PpmCtdSurvBen, 5, 2)
							.PpmCtdSdiGross = QSSHPNET.VarToCOMP3(PpmCtdSdiGross, 9, 2)
							.PpmCtdSdi = QSSHPNET.VarToCOMP3(PpmCtdSdi, 5, 2)
							.PpmCtdSuiGross = QSSHPNET.VarToCOMP3(PpmCtdSuiGross, 9, 2)
							.PpmCtdSui = QSSHPNET.VarToCOMP3(PpmCtdSui, 5, 2)
							' The retirement paid, deduction, Eic, net pay, RetSTs and RetSEmpr
							' totals all use 5, 2 in this layout; the three-element groups still
							' read indices 0 to 2.
							.PpmCtdRetSPaid_1 = QSSHPNET.VarToCOMP3(PpmCtdRetSPaid(0), 5, 2)
							.PpmCtdRetSPaid_2 = QSSHPNET.VarToCOMP3(PpmCtdRetSPaid(1), 5, 2)
							.PpmCtdRetSPaid_3 = QSSHPNET.VarToCOMP3(PpmCtdRetSPaid(2), 5, 2)
							.PpmCtdDed = QSSHPNET.VarToCOMP3(PpmCtdDed, 5, 2)
							.PpmCtdEic = QSSHPNET.VarToCOMP3(PpmCtdEic, 5, 2)
							.PpmCtdNetPay = QSSHPNET.VarToCOMP3(PpmCtdNetPay, 5, 2)
							.PpmCtdRetSTs_1 = QSSHPNET.VarToCOMP3(PpmCtdRetSTs(0), 5, 2)
							.PpmCtdRetSTs_2 = QSSHPNET.VarToCOMP3(PpmCtdRetSTs(1), 5, 2)
							.PpmCtdRetSTs_3 = QSSHPNET.VarToCOMP3(PpmCtdRetSTs(2), 5, 2)
							.PpmCtdRetSEmpr_1 = QSSHPNET.VarToCOMP3(PpmCtdRetSEmpr(0), 5, 2)
							.PpmCtdRetSEmpr_2 = QSSHPNET.VarToCOMP3(PpmCtdRetSEmpr(1), 5, 2)
							.PpmCtdRetSEmpr_3 = QSSHPNET.VarToCOMP3(PpmCtdRetSEmpr(2), 5, 2)
							' The employer Fica and Medicare totals use 9, 2 here, against 7, 2 in
							' QDBI.
							.PpmCtdFicaEmpr = QSSHPNET.VarToCOMP3(PpmCtdFicaEmpr, 9, 2)
							.PpmCtdMediEmpr = QSSHPNET.VarToCOMP3(PpmCtdMediEmpr, 9, 2)
							' Three reserved slots at 9, 2. This layout ends the Ctd block here
							' and writes no PpmCtdRfu2 elements.
							.PpmCtdRfu_1 = QSSHPNET.VarToCOMP3(PpmCtdRfu(0), 9, 2)
							.PpmCtdRfu_2 = QSSHPNET.VarToCOMP3(PpmCtdRfu(1), 9, 2)
							.PpmCtdRfu_3 = QSSHPNET.VarToCOMP3(PpmCtdRfu(2), 9, 2)
							' The Tai2020 text fields have the same widths of 1, 1 and 8 as in the
							' QDBI branch.
							If (PpmTai2020Flag IsNot Nothing) Then .PpmTai2020Flag = QSSHPNET.VBStrToHPStr(((PpmTai2020Flag)).PadRight(1), 1) Else .PpmTai2020Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmTai20202Jobs IsNot Nothing) Then .PpmTai20202Jobs = QSSHPNET.VBStrToHPStr(((PpmTai20202Jobs)).PadRight(1), 1) Else .PpmTai20202Jobs = QSSHPNET.VBStrToHPStr(Space(1), 1)
							If (PpmTai2020RFUFlags IsNot Nothing) Then .PpmTai2020RFUFlags = QSSHPNET.VBStrToHPStr(((PpmTai2020RFUFlags)).PadRight(8), 8) Else .PpmTai2020RFUFlags = QSSHPNET.VBStrToHPStr(Space(8), 8)
							' The Ppm2020 amount groups use 5, 2 here against 7, 2 in QDBI. Each
							' still reads indices 0 to 4 of its array.
							.Ppm2020RTaxAmt_1 = QSSHPNET.VarToCOMP3(Ppm2020RTaxAmt(0), 5, 2)
							.Ppm2020RTaxAmt_2 = QSSHPNET.VarToCOMP3(Ppm2020RTaxAmt(1), 5, 2)
							.Ppm2020RTaxAmt_3 = QSSHPNET.VarToCOMP3(Ppm2020RTaxAmt(2), 5, 2)
							.Ppm2020RTaxAmt_4 = QSSHPNET.VarToCOMP3(Ppm2020RTaxAmt(3), 5, 2)
							.Ppm2020RTaxAmt_5 = QSSHPNET.VarToCOMP3(Ppm2020RTaxAmt(4), 5, 2)
							.Ppm2020AWageAmt_1 = QSSHPNET.VarToCOMP3(Ppm2020AWageAmt(0), 5, 2)
							.Ppm2020AWageAmt_2 = QSSHPNET.VarToCOMP3(Ppm2020AWageAmt(1), 5, 2)
							.Ppm2020AWageAmt_3 = QSSHPNET.VarToCOMP3(Ppm2020AWageAmt(2), 5, 2)
							.Ppm2020AWageAmt_4 = QSSHPNET.VarToCOMP3(Ppm2020AWageAmt(3), 5, 2)
							.Ppm2020AWageAmt_5 = QSSHPNET.VarToCOMP3(Ppm2020AWageAmt(4), 5, 2)
							.Ppm2020RWageAmt_1 = QSSHPNET.VarToCOMP3(Ppm2020RWageAmt(0), 5, 2)
							.Ppm2020RWageAmt_2 = QSSHPNET.VarToCOMP3(Ppm2020RWageAmt(1), 5, 2)
							.Ppm2020RWageAmt_3 = QSSHPNET.VarToCOMP3(Ppm2020RWageAmt(2), 5, 2)
							.Ppm2020RWageAmt_4 = QSSHPNET.VarToCOMP3(Ppm2020RWageAmt(3), 5, 2)
							.Ppm2020RWageAmt_5 = QSSHPNET.VarToCOMP3(Ppm2020RWageAmt(4), 5, 2)
							' The result comes from sHPInt's own AsString, which reflects only the
							' members assigned above together with whatever that buffer already
							' held.
							output = sHPInt.AsString()
						End With
					Catch ex As Exception
						' The same modal dialog and message text as the QDBI branch, so the two
						' failures cannot be told apart by message alone.
						MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select

			' Reached only after one branch has assigned output, because both Catch blocks end by
			' throwing.
			Return output
		End Function


	End Structure

End Class
