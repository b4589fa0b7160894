' Defines the fixed-width layout of one record as a private structure nested in PCAREC, where
' every field is a character array of declared length. Because the layout is sequential and each
' field gives its width through SizeConst, a field's position is the sum of the widths declared
' before it, and the whole record comes to 2560 characters. Every value is held as raw characters,
' dates and amounts included, so any conversion to numbers or dates happens outside this type. The
' structure is Private, so only code inside PCAREC can name it, even though its fields are Friend.
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Partial Public Class PERPAY

	Partial Public Structure PCAREC

		''' <summary>
		''' Sequential layout makes the marshaler place fields in declared order with nothing
		''' between them, since every member is a Char array. Inserting, removing or resizing any
		''' field therefore moves every field after it. The attribute leaves CharSet at its default
		''' of Ansi, so each Char marshals as one byte and Marshal.SizeOf reports 2560. In managed
		''' memory each field is only an array reference, so a newly declared QDBIStruct has every
		''' field set to Nothing until arrays are assigned.
		''' </summary>
		<StructLayout(LayoutKind.Sequential)> _
   Private Structure QDBIStruct
			''' <summary>
			''' Offsets start at 0: PcaDiNo covers characters 0–2, PcaSsn 3–11 and PcaYrNo 12–15.
			''' SizeConst sets the width only for marshaling, and an array assigned on the managed
			''' side can be any length. Code that fills a field has to keep it at exactly the
			''' declared width, or the offsets worked out here no longer hold.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcaDiNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaYrNo() As Char
			''' <summary>
			''' PcaWrNoPrefix (16–17) and PcaWrNo (18–25) sit side by side as separate fields, so
			''' together they span ten characters and each keeps its own width.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaWrNoPrefix() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaWrNo() As Char
			''' <summary>
			''' Three 8-character fields follow at 26–33, 34–41 and 42–49. Their text format is not
			''' set here, because the structure only reserves eight characters for each.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaDatePaid() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaDatePerStart() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaDatePerEnd() As Char
			''' <summary>
			''' The three name fields are 20 characters each, at 50–69, 70–89 and 90–109. PcaMidInit
			''' gets the same width as the other two. This type does no padding or trimming, so
			''' shorter text has to be padded to 20 before marshaling.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PcaLastName() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PcaFirstName() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PcaMidInit() As Char
			''' <summary>
			''' Address fields run from 110 to 169: PcaStreet 30 characters, PcaCity 18 at 140,
			''' PcaState 2 at 158 and PcaZipCode 10 at 160.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PcaStreet() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PcaCity() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaState() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaZipCode() As Char
			''' <summary>
			''' Four 2-character code fields fill 170–177.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaSex() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaEthnic() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaEmpType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaBuNo() As Char
			''' <summary>
			''' Ten 10-character PcaLeaveBal fields fill 178–277, so PcaLeaveBal_n starts at 178 +
			''' 10 × (n − 1). For example, PcaLeaveBal_4 starts at 208 and PcaLeaveBal_10 at 268.
			''' The numbered fields are declared one by one so that each keeps its own fixed slot in
			''' sequence.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaLeaveBal_10() As Char
			''' <summary>
			''' A single character at 278. One-character fields are still arrays, so their value is
			''' element (0).
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveUnitType() As Char
			''' <summary>
			''' Ten one-character PcaLeaveActive fields occupy 279–288, so PcaLeaveActive_n is at
			''' 278 + n. They are numbered 1 to 10 like the PcaLeaveBal set above and the
			''' PcaLeaveOverrideFlag set near the end of the record.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveActive_10() As Char
			''' <summary>
			''' Five one-character PcaMStat fields occupy 289–293, the first of several sets
			''' numbered 1 to 5.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaMStat_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaMStat_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaMStat_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaMStat_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaMStat_5() As Char
			''' <summary>
			''' Three 2-character sets of five follow: PcaExem at 294–303, PcaExemA at 304–313 and
			''' PcaTaxCc at 314–323. The same index sits at a fixed distance in each set. For
			''' example, PcaExem_3 is at 298, PcaExemA_3 at 308 and PcaTaxCc_3 at 318.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExem_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExem_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExem_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExem_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExem_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExemA_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExemA_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExemA_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExemA_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaExemA_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaTaxCc_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaTaxCc_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaTaxCc_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaTaxCc_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaTaxCc_5() As Char
			''' <summary>
			''' PcaExempt_1–5 occupy 324–328 and PcaSpecRule_1–5 occupy 329–333, one character each.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaExempt_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaExempt_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaExempt_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaExempt_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaExempt_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaSpecRule_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaSpecRule_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaSpecRule_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaSpecRule_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaSpecRule_5() As Char
			''' <summary>
			''' PcaSpecAmt_1–5 take 8 characters each at 334–373, PcaAtaxAmt_1–5 take 8 each at
			''' 374–413, and the 2-character PcaAtaxDs_1–5 take 414–423. Amounts are stored as text,
			''' so their sign and decimal handling is decided by whoever writes or reads them.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaSpecAmt_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaSpecAmt_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaSpecAmt_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaSpecAmt_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaSpecAmt_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAtaxAmt_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAtaxAmt_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAtaxAmt_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAtaxAmt_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAtaxAmt_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaAtaxDs_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaAtaxDs_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaAtaxDs_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaAtaxDs_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaAtaxDs_5() As Char
			''' <summary>
			''' Two single characters at 424 and 425 come before the 2-character PcaPendRet at 426
			''' and PcaSmfStatus at 428.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaBankHoldFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaBankRfu() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaPendRet() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaSmfStatus() As Char
			''' <summary>
			''' PcaApdPrenoteDate spans 430–437 and PcaBankTrType 438–439.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaApdPrenoteDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaBankTrType() As Char
			''' <summary>
			''' PcaBankAbaNo takes 10 characters at 440, PcaBankAcctNo 18 at 450, and PcaCuAcctNo 18
			''' at 468–485.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaBankAbaNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PcaBankAcctNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend PcaCuAcctNo() As Char
			''' <summary>
			''' PcaCheckSort1 and PcaCheckSort2 cover 486–493, then PcaPcNo 494–495, PcaEicMethod
			''' 496 and PcaAccruePayroll 497.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaCheckSort1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaCheckSort2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaPcNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaEicMethod() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaAccruePayroll() As Char
			''' <summary>
			''' Positions 498–543 hold PcaControlGroup (4), PcaRetSystem (2), PcaRsAc (2),
			''' PcaRsGroup (6 at 506), PcaRetRate (12 at 512) and PcaRetMemberId (20 at 524).
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaControlGroup() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaRetSystem() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaRsAc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaRsGroup() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PcaRetRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PcaRetMemberId() As Char
			''' <summary>
			''' Five 6-character PcaUserDefined fields fill 544–573, with PcaUserDefined_n at 544 +
			''' 6 × (n − 1).
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaUserDefined_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaUserDefined_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaUserDefined_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaUserDefined_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaUserDefined_5() As Char
			''' <summary>
			''' Three 8-character fields sit at 574, 582 and 590, ending at 597.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaLastCheckDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaLastCheckNum() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaLastCheckAmt() As Char
			''' <summary>
			''' Sixteen 9-character fields fill 598–741 in Beg/Cnt pairs, each pair taking 18
			''' characters: B at 598/607, D at 616/625, F at 634/643, H at 652/661, then 1, 2 and 3.
			''' The last pair is Pca4RecBeg at 724 and PcaRecCnt at 733, as the names stand.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaBRecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaBRecCnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaDRecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaDRecCnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaFRecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaFRecCnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaHRecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaHRecCnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca1RecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca1RecCnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca2RecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca2RecCnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca3RecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca3RecCnt() As Char
			''' <summary>
			''' Pca4RecBeg is paired here with PcaRecCnt, which closes the 9-character block at 741.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Pca4RecBeg() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaRecCnt() As Char
			''' <summary>
			''' A block of 56 ten-character Ctd fields spans 742–1301. In order these are gross, car
			''' gross, five imputed, five Tai gross, five Tsa, one DefComp, five Ntx, five TaiTax,
			''' then single and three-part totals ending in five Rfu fields. For example,
			''' PcaCtdImputedGross_1 sits at 762 and PcaCtdTaiTax_1 at 972.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdCarGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdImputedGross_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdImputedGross_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdImputedGross_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdImputedGross_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdImputedGross_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiGross_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiGross_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiGross_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiGross_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiGross_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTsa_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTsa_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTsa_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTsa_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTsa_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdDefComp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdNtxGross_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdNtxGross_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdNtxGross_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdNtxGross_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdNtxGross_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiTax_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiTax_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiTax_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiTax_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdTaiTax_5() As Char
			''' <summary>
			''' Inside the Ctd block each gross field comes before its matching tax field, for
			''' example PcaCtdFicaGross at 1022 before PcaCtdFica at 1032. PcaCtdMedicareGross at
			''' 1042 comes before PcaCtdMedicare at 1052.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdFicaGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdFica() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdMedicareGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdMedicare() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdSurvBen() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdSdiGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdSdi() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdSuiGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdSui() As Char
			''' <summary>
			''' PcaCtdRetSPaid_1–3 are at 1112, 1122 and 1132. The three-part sets PcaCtdRetSTs at
			''' 1172 and PcaCtdRetSEmpr at 1202 follow the same pattern.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSPaid_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSPaid_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSPaid_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdDed() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdEic() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdNetPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSTs_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSTs_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSTs_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSEmpr_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSEmpr_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRetSEmpr_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdFicaEmpr() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdMediEmpr() As Char
			''' <summary>
			''' PcaCtdRfu_1–5 close the Ctd block at 1252–1301.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRfu_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRfu_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRfu_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRfu_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCtdRfu_5() As Char
			''' <summary>
			''' A second run of ten-character fields starts at 1302 and mirrors the Ctd block
			''' without the Ctd prefix. Up to PcaTaiTax_5, each field sits exactly 560 after its Ctd
			''' counterpart. For example, PcaGross is at 1302 against 742, and PcaTaiTax_1 is at
			''' 1532 against 972.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaCarGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaImputedGross_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaImputedGross_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaImputedGross_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaImputedGross_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaImputedGross_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiGross_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiGross_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiGross_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiGross_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiGross_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTsa_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTsa_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTsa_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTsa_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTsa_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaDefComp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNtxGross_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNtxGross_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNtxGross_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNtxGross_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNtxGross_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiTax_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiTax_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiTax_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiTax_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaTaiTax_5() As Char
			''' <summary>
			''' PcaAtax_1–5 (1582–1631) have no Ctd counterpart. From PcaFicaGross onward the
			''' distance to the matching Ctd field grows to 610, so PcaFicaGross sits at 1632
			''' against 1022.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAtax_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAtax_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAtax_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAtax_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAtax_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaFicaGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaFica() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMedicareGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMedicare() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaSurvBen() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaSdiGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaSdi() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaSuiGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaSui() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSPaid_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSPaid_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSPaid_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaDed() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaEic() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNetPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSTs_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSTs_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSTs_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSEmpr_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSEmpr_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSEmpr_3() As Char
			''' <summary>
			''' PcaRetSEmprEmpr_1–3 (1842–1871) and PcaRetSSubj_1–3 (1872–1901) are also absent from
			''' the Ctd block. This widens the distance again, so PcaFicaEmpr sits at 1902, 670 past
			''' PcaCtdFicaEmpr at 1232.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSEmprEmpr_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSEmprEmpr_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSEmprEmpr_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSSubj_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSSubj_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRetSSubj_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaFicaEmpr() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMediEmpr() As Char
			''' <summary>
			''' PcaComputedRfu_1–5 fill 1922–1971 and end the second run, which holds 67 fields, or
			''' 670 characters.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaComputedRfu_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaComputedRfu_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaComputedRfu_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaComputedRfu_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaComputedRfu_5() As Char
			''' <summary>
			''' PcaPayLoc spans 1972–1975, followed by six one-character fields at 1976 through
			''' 1981, ending with PcaVersion.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaPayLoc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaStrsOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaPersOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaFicaOption() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaRegSup() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaDefMediFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaVersion() As Char
			''' <summary>
			''' A third ten-character run of 25 fields spans 1982–2231. The three-part
			''' PcaAddRetSPaid, PcaAddRetSTs and PcaAddRetSEmpr sets start at 1982, 2012 and 2042.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSPaid_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSPaid_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSPaid_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSTs_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSTs_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSTs_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSEmpr_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSEmpr_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRetSEmpr_3() As Char
			''' <summary>
			''' Here each tax field comes before its gross field, for example PcaAddFica at 2072
			''' then PcaAddFicaGross at 2082. This is the reverse of the earlier blocks, so the Add
			''' fields cannot be copied from the other runs by position.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddFica() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddFicaGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddMedicare() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddMedicareGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddSdi() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddSdiGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddSui() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddSuiGross() As Char
			''' <summary>
			''' PcaAddRfu_1–5 take 2152–2201. PcaDeferPay (2202), PcaFtdDeferPay (2212) and
			''' PcaDeferRefund (2222) complete the run at 2231.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRfu_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRfu_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRfu_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRfu_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaAddRfu_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaDeferPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaFtdDeferPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaDeferRefund() As Char
			''' <summary>
			''' PcaBirthDate takes 2232–2239, followed by single characters at 2240 and 2241 and two
			''' 2-character fields at 2242 and 2244.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaBirthDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaTrs373b() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaRetOverride() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaDpoFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaErrorCode() As Char
			''' <summary>
			''' Three 8-character fields sit at 2246, 2254 and 2262. PcaFuNo has the same width as
			''' the two dates around it.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaTermDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaHireDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaFuNo() As Char
			''' <summary>
			''' Positions 2270–2286 hold two one-character flags, PcaPaySchedule (6 at 2272),
			''' PcaWcDays (4 at 2278), two 2-character fields at 2282 and 2284, and PcaTaxCalcType
			''' at 2286.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaBalOfContract() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaOkToPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaPaySchedule() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaWcDays() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaSuiWeeks() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaAnnTaxFactor() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaTaxCalcType() As Char
			''' <summary>
			''' Twelve ten-character fields fill 2287–2406. This block starts on an odd offset,
			''' which is fine because Char arrays need no alignment. It ends with PcaMiscRfu_1–5 at
			''' 2357–2406.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaOrSuipersHrs() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNvCtdSuiSubj() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaOrWcHours() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaNvCtdWcSubj() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRegFedGross() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRegFedTax() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaRegStxTax() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMiscRfu_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMiscRfu_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMiscRfu_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMiscRfu_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaMiscRfu_5() As Char
			''' <summary>
			''' PcaHcFlag is at 2407. PcaOldWrNo (2408–2415) has the same 8-character width as
			''' PcaWrNo at 18, and PcaHwSeq takes 2416–2417.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaHcFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaOldWrNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaHwSeq() As Char
			''' <summary>
			''' The S125 group fills 2418–2450: two ten-character amounts at 2418 and 2428, the
			''' 8-character PcaS125CapFte at 2438, one flag at 2446, the 3-character
			''' PcaS125EmpVdPlan at 2447, and PcaS125EmpFteOveride at 2450.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaS125EmprTotal() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcaS125CapAmount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaS125CapFte() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaS125EmpEnabledFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcaS125EmpVdPlan() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaS125EmpFteOveride() As Char
			''' <summary>
			''' PcaEmpPersGroup takes 2451–2452 and PcaEmpNo takes 6 characters at 2453–2458.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaEmpPersGroup() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaEmpNo() As Char
			''' <summary>
			''' Ten one-character PcaLeaveOverrideFlag fields fill 2459–2468, so
			''' PcaLeaveOverrideFlag_n is at 2458 + n. Index n matches the numbering of
			''' PcaLeaveBal_n and PcaLeaveActive_n.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_7() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_8() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_9() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaLeaveOverrideFlag_10() As Char
			''' <summary>
			''' PcaAuditValidFlag is at 2469, followed by four 8-character fields at 2470, 2478,
			''' 2486 and 2494 that end at 2501.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaAuditValidFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAuditIdPp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAuditDatePp() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAuditIdPpm() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaAuditDatePpm() As Char
			''' <summary>
			''' PcaSecRsNo takes 2502–2503, and the two 3-character unit codes take 2504–2506 and
			''' 2507–2509.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaSecRsNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcaPriUnitCode() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcaSecUnitCode() As Char
			''' <summary>
			''' PcaRfu is the last field, covering 2510–2559, so the record totals 2560 characters.
			''' A field added after it lengthens the record without moving anything, while a change
			''' in width anywhere above shifts PcaRfu and changes the total.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PcaRfu() As Char
		End Structure

	End Structure

End Class
