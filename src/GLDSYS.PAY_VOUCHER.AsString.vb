' Builds a fixed-width string from one PAY_VOUCHER record in one of two layouts, chosen by a
' format code: "QDBI" fills the sQDBIInt layout and any other code fills sHPInt. Each field of the
' structure is copied onto the member of the same name in the chosen layout through a QSSHPNET
' converter. Text is right-padded to the layout's width, or replaced by blanks of that width when
' it is Nothing, while dates and numbers go through converters whose arguments differ between the
' layouts. Once every member is set, the layout's own AsString produces the result, so a member
' added to either layout must also be filled here. Any failure is shown in a message box and then
' rethrown as an ApplicationException.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


Partial Public Structure PAY_VOUCHER
	Implements IMasterfileRetriever

	''' <summary>
	''' Implements the interface member, so callers holding an IMasterfileRetriever reach this code
	''' without knowing the record type. The only choice the caller makes is the layout code, and
	''' every other input comes from the structure's own fields.
	''' </summary>
	Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
		' Trim and UCase make the match ignore case and surrounding spaces, so " qdbi " selects
		' the QDBI layout. Nothing, an empty string and any unknown code all fall through to the
		' sHPInt branch. No code is rejected.
		Dim DataFormat As String = Trim(UCase(DataFormatString))
		' The two branches write different member sets, because some members exist in only one
		' layout. Widths also differ for the same field: Acctclass is 50 here and 40 below,
		' DescRfu is 31 and 12, and AuditId is 8 and 4. A change to one branch therefore must not
		' be copied blindly into the other.
		If DataFormat = "QDBI" Then
			Try
				' Inside the With block, a name with a leading dot is the layout member being
				' written, and a bare name is this structure's own field being read. Because
				' assignments only touch the layout, each IsNot Nothing / Is Nothing pair tests
				' the same unchanged value, and exactly one line of each pair runs.
				With sQDBIInt
					' This layout takes RefDist at width 3 through InflateString with "0" and
					' False, instead of the plain string converter used for most text. For
					' example, "7" is padded to "7  " before InflateString receives it. The sHPInt
					' branch stores the same field at width 2.
					If RefDist IsNot Nothing Then .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
					If RefDist Is Nothing Then .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
					' RefYear goes through the year converter at width 4 with "XXXX" as its second
					' argument, so "24" reaches it as "24  ". The sHPInt branch keeps RefYear as
					' plain 2-character text.
					If RefYear IsNot Nothing Then .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
					If RefYear Is Nothing Then .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
					' PadRight only lengthens a string and never cuts it. "123" becomes "123   ",
					' but a value longer than 6 reaches VBStrToHPStr unchanged, and the width
					' argument is then all that bounds it.
					If No IsNot Nothing Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
					If No Is Nothing Then .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
					' Dates are passed without a Nothing check because they are not tested like
					' the strings. In this layout every date uses VBDateToHPUnsignedNum.
					.DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt)
					.DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)
					If WrNo IsNot Nothing Then .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
					If WrNo Is Nothing Then .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
					.InvDate = QSSHPNET.VBDateToHPUnsignedNum(InvDate)
					If InvNo IsNot Nothing Then .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
					If InvNo Is Nothing Then .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If VeNo IsNot Nothing Then .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
					If VeNo Is Nothing Then .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
					If Acctclass1 IsNot Nothing Then .Acctclass1 = QSSHPNET.VBStrToHPStr(Acctclass1.PadRight(50), 50)
					If Acctclass1 Is Nothing Then .Acctclass1 = QSSHPNET.VBStrToHPStr(Space(50), 50)
					' Each of the four amounts uses the arguments 13 and 2 in both layouts. Only
					' the converter differs: VarToQDBISignedNum here and VarToCOMP3 in the other
					' branch.
					.Amount1 = QSSHPNET.VarToQDBISignedNum(Amount1, 13, 2)
					If Acctclass2 IsNot Nothing Then .Acctclass2 = QSSHPNET.VBStrToHPStr(Acctclass2.PadRight(50), 50)
					If Acctclass2 Is Nothing Then .Acctclass2 = QSSHPNET.VBStrToHPStr(Space(50), 50)
					.Amount2 = QSSHPNET.VarToQDBISignedNum(Amount2, 13, 2)
					If Acctclass3 IsNot Nothing Then .Acctclass3 = QSSHPNET.VBStrToHPStr(Acctclass3.PadRight(50), 50)
					If Acctclass3 Is Nothing Then .Acctclass3 = QSSHPNET.VBStrToHPStr(Space(50), 50)
					.Amount3 = QSSHPNET.VarToQDBISignedNum(Amount3, 13, 2)
					If Acctclass4 IsNot Nothing Then .Acctclass4 = QSSHPNET.VBStrToHPStr(Acctclass4.PadRight(50), 50)
					If Acctclass4 Is Nothing Then .Acctclass4 = QSSHPNET.VBStrToHPStr(Space(50), 50)
					.Amount4 = QSSHPNET.VarToQDBISignedNum(Amount4, 13, 2)
					' Batch takes the unsigned converter with 4 and 0, unlike the signed one used
					' for amounts.
					.Batch = QSSHPNET.VarToHPUnsignedNum(Batch, 4, 0)
					If Flag IsNot Nothing Then .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
					If Flag Is Nothing Then .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Hold IsNot Nothing Then .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
					If Hold Is Nothing Then .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If TransSeq IsNot Nothing Then .TransSeq = QSSHPNET.VBStrToHPStr(TransSeq.PadRight(2), 2)
					If TransSeq Is Nothing Then .TransSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
					' The four-element arrays are read at indexes 0 to 3 and stored in members
					' suffixed _1 to _4. If any such array is Nothing or has fewer than four
					' elements, indexing throws, and the Catch below reports it. This holds for
					' UFlag, UTrate, UAmount, Pv1099, OverrideTrans, Velposted, DiscountFlag and
					' AcctDesc.
					If UFlag(0) IsNot Nothing Then .UFlag_1 = QSSHPNET.VBStrToHPStr(UFlag(0).PadRight(1), 1)
					If UFlag(0) Is Nothing Then .UFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If UFlag(1) IsNot Nothing Then .UFlag_2 = QSSHPNET.VBStrToHPStr(UFlag(1).PadRight(1), 1)
					If UFlag(1) Is Nothing Then .UFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If UFlag(2) IsNot Nothing Then .UFlag_3 = QSSHPNET.VBStrToHPStr(UFlag(2).PadRight(1), 1)
					If UFlag(2) Is Nothing Then .UFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If UFlag(3) IsNot Nothing Then .UFlag_4 = QSSHPNET.VBStrToHPStr(UFlag(3).PadRight(1), 1)
					If UFlag(3) Is Nothing Then .UFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' UTrate uses the arguments 2 and 4 here, but 1 and 3 with VarToCOMP in the
					' sHPInt branch. The same rate value is therefore written with different
					' numeric arguments depending on the layout.
					.UTrate_1 = QSSHPNET.VarToQDBISignedNum(UTrate(0), 2, 4)
					.UTrate_2 = QSSHPNET.VarToQDBISignedNum(UTrate(1), 2, 4)
					.UTrate_3 = QSSHPNET.VarToQDBISignedNum(UTrate(2), 2, 4)
					.UTrate_4 = QSSHPNET.VarToQDBISignedNum(UTrate(3), 2, 4)
					' UAmount uses the same 13 and 2 arguments as Amount1 to Amount4.
					.UAmount_1 = QSSHPNET.VarToQDBISignedNum(UAmount(0), 13, 2)
					.UAmount_2 = QSSHPNET.VarToQDBISignedNum(UAmount(1), 13, 2)
					.UAmount_3 = QSSHPNET.VarToQDBISignedNum(UAmount(2), 13, 2)
					.UAmount_4 = QSSHPNET.VarToQDBISignedNum(UAmount(3), 13, 2)
					' The UOb fields are filled in the order 41, 21, 42, 22 and so on. Each line
					' writes only its own member, so the order affects nothing, and every one of
					' them is 8 wide in both layouts.
					If UOb41 IsNot Nothing Then .UOb41 = QSSHPNET.VBStrToHPStr(UOb41.PadRight(8), 8)
					If UOb41 Is Nothing Then .UOb41 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb21 IsNot Nothing Then .UOb21 = QSSHPNET.VBStrToHPStr(UOb21.PadRight(8), 8)
					If UOb21 Is Nothing Then .UOb21 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb42 IsNot Nothing Then .UOb42 = QSSHPNET.VBStrToHPStr(UOb42.PadRight(8), 8)
					If UOb42 Is Nothing Then .UOb42 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb22 IsNot Nothing Then .UOb22 = QSSHPNET.VBStrToHPStr(UOb22.PadRight(8), 8)
					If UOb22 Is Nothing Then .UOb22 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb43 IsNot Nothing Then .UOb43 = QSSHPNET.VBStrToHPStr(UOb43.PadRight(8), 8)
					If UOb43 Is Nothing Then .UOb43 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb23 IsNot Nothing Then .UOb23 = QSSHPNET.VBStrToHPStr(UOb23.PadRight(8), 8)
					If UOb23 Is Nothing Then .UOb23 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb44 IsNot Nothing Then .UOb44 = QSSHPNET.VBStrToHPStr(UOb44.PadRight(8), 8)
					If UOb44 Is Nothing Then .UOb44 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb24 IsNot Nothing Then .UOb24 = QSSHPNET.VBStrToHPStr(UOb24.PadRight(8), 8)
					If UOb24 Is Nothing Then .UOb24 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If Pv1099(0) IsNot Nothing Then .Pv1099_1 = QSSHPNET.VBStrToHPStr(Pv1099(0).PadRight(1), 1)
					If Pv1099(0) Is Nothing Then .Pv1099_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Pv1099(1) IsNot Nothing Then .Pv1099_2 = QSSHPNET.VBStrToHPStr(Pv1099(1).PadRight(1), 1)
					If Pv1099(1) Is Nothing Then .Pv1099_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Pv1099(2) IsNot Nothing Then .Pv1099_3 = QSSHPNET.VBStrToHPStr(Pv1099(2).PadRight(1), 1)
					If Pv1099(2) Is Nothing Then .Pv1099_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Pv1099(3) IsNot Nothing Then .Pv1099_4 = QSSHPNET.VBStrToHPStr(Pv1099(3).PadRight(1), 1)
					If Pv1099(3) Is Nothing Then .Pv1099_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' DiscountPct uses 2 and 2 here, against 0 and 2 with VarToCOMP in the other
					' branch.
					.DiscountPct = QSSHPNET.VarToQDBISignedNum(DiscountPct, 2, 2)
					If OverrideTrans(0) IsNot Nothing Then .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(OverrideTrans(0).PadRight(1), 1)
					If OverrideTrans(0) Is Nothing Then .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If OverrideTrans(1) IsNot Nothing Then .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(OverrideTrans(1).PadRight(1), 1)
					If OverrideTrans(1) Is Nothing Then .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If OverrideTrans(2) IsNot Nothing Then .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(OverrideTrans(2).PadRight(1), 1)
					If OverrideTrans(2) Is Nothing Then .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If OverrideTrans(3) IsNot Nothing Then .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(OverrideTrans(3).PadRight(1), 1)
					If OverrideTrans(3) Is Nothing Then .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(0) IsNot Nothing Then .Velposted_1 = QSSHPNET.VBStrToHPStr(Velposted(0).PadRight(1), 1)
					If Velposted(0) Is Nothing Then .Velposted_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(1) IsNot Nothing Then .Velposted_2 = QSSHPNET.VBStrToHPStr(Velposted(1).PadRight(1), 1)
					If Velposted(1) Is Nothing Then .Velposted_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(2) IsNot Nothing Then .Velposted_3 = QSSHPNET.VBStrToHPStr(Velposted(2).PadRight(1), 1)
					If Velposted(2) Is Nothing Then .Velposted_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(3) IsNot Nothing Then .Velposted_4 = QSSHPNET.VBStrToHPStr(Velposted(3).PadRight(1), 1)
					If Velposted(3) Is Nothing Then .Velposted_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(0) IsNot Nothing Then .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(DiscountFlag(0).PadRight(1), 1)
					If DiscountFlag(0) Is Nothing Then .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(1) IsNot Nothing Then .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(DiscountFlag(1).PadRight(1), 1)
					If DiscountFlag(1) Is Nothing Then .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(2) IsNot Nothing Then .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(DiscountFlag(2).PadRight(1), 1)
					If DiscountFlag(2) Is Nothing Then .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(3) IsNot Nothing Then .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(DiscountFlag(3).PadRight(1), 1)
					If DiscountFlag(3) Is Nothing Then .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' The AcctDesc entries are 30 wide in both layouts. A Nothing entry becomes 30
					' spaces.
					If AcctDesc(0) IsNot Nothing Then .AcctDesc_1 = QSSHPNET.VBStrToHPStr(AcctDesc(0).PadRight(30), 30)
					If AcctDesc(0) Is Nothing Then .AcctDesc_1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If AcctDesc(1) IsNot Nothing Then .AcctDesc_2 = QSSHPNET.VBStrToHPStr(AcctDesc(1).PadRight(30), 30)
					If AcctDesc(1) Is Nothing Then .AcctDesc_2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If AcctDesc(2) IsNot Nothing Then .AcctDesc_3 = QSSHPNET.VBStrToHPStr(AcctDesc(2).PadRight(30), 30)
					If AcctDesc(2) Is Nothing Then .AcctDesc_3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If AcctDesc(3) IsNot Nothing Then .AcctDesc_4 = QSSHPNET.VBStrToHPStr(AcctDesc(3).PadRight(30), 30)
					If AcctDesc(3) Is Nothing Then .AcctDesc_4 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					' VeAddrNo, LocalUse and SeparateCheckFlag have the same widths in both
					' branches.
					If VeAddrNo IsNot Nothing Then .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
					If VeAddrNo Is Nothing Then .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
					If LocalUse IsNot Nothing Then .LocalUse = QSSHPNET.VBStrToHPStr(LocalUse.PadRight(8), 8)
					If LocalUse Is Nothing Then .LocalUse = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If SeparateCheckFlag IsNot Nothing Then .SeparateCheckFlag = QSSHPNET.VBStrToHPStr(SeparateCheckFlag.PadRight(1), 1)
					If SeparateCheckFlag Is Nothing Then .SeparateCheckFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' PaymentDueDate uses the same unsigned date converter as the other dates in
					' this layout.
					.PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
					If DescRfu IsNot Nothing Then .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(31), 31)
					If DescRfu Is Nothing Then .DescRfu = QSSHPNET.VBStrToHPStr(Space(31), 31)
					' AuditDate and AuditId are the last text and date members here. AuditId is 8
					' wide in this layout and 4 wide in the other.
					.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
					If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
					If AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
					' AuditTime goes through the unsigned converter with 8 and 0. The sHPInt
					' branch passes the same 8 and 0 to VarToCOMP instead.
					.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
					' The result is whatever the layout's own AsString builds from the members set
					' above. A member skipped here keeps whatever value it already held in
					' sQDBIInt.
					AsString = .AsString
				End With
			Catch ex As Exception
				' The message box blocks until it is dismissed and shows the original message and
				' stack trace. It appears before the exception below is raised, so a caller that
				' catches that exception still leaves the user having seen the box.
				MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString & _
					   "<stacktrace>" & ex.StackTrace.ToString)
				' The new ApplicationException carries the same text as the message box. The
				' original exception is not passed as its inner exception, so callers get only its
				' message and stack trace as text. The first branch's result is never returned
				' after this point.
				Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString & _
					   "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		Else
			' This branch serves every code except QDBI. It also writes members that the QDBI
			' branch never sets: DiNo, YrNo, ViDi, ViVe, ViInv and the XDd fields.
			Try
				With sHPInt
					' RefDist here is plain 2-character text, with no InflateString step. For
					' example, "7" is stored as "7 ".
					If RefDist IsNot Nothing Then .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
					If RefDist Is Nothing Then .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
					' RefYear is stored as 2-character text, so "24" passes through unchanged. A
					' four-digit year such as "2024" is not shortened by PadRight and reaches
					' VBStrToHPStr with a width of 2.
					If RefYear IsNot Nothing Then .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
					If RefYear Is Nothing Then .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
					If No IsNot Nothing Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
					If No Is Nothing Then .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
					' DiNo and YrNo exist only in this layout and follow the usual pattern: padded
					' to 2, or two spaces when Nothing.
					If DiNo IsNot Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
					If DiNo Is Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
					If YrNo IsNot Nothing Then .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
					If YrNo Is Nothing Then .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
					' In this layout DateEnt, DatePaid, InvDate and AuditDate use VBDateToCOMP,
					' while PaymentDueDate and XDdAuditDate use VBDateToHPUnsignedNum. Keep each
					' date on the converter its member is written with.
					.DateEnt = QSSHPNET.VBDateToCOMP(DateEnt)
					.DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)
					If WrNo IsNot Nothing Then .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
					If WrNo Is Nothing Then .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
					.InvDate = QSSHPNET.VBDateToCOMP(InvDate)
					If InvNo IsNot Nothing Then .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
					If InvNo Is Nothing Then .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If VeNo IsNot Nothing Then .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
					If VeNo Is Nothing Then .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
					' The account class is 40 wide here, against 50 in the QDBI branch. A
					' 45-character value is padded to 50 there but passed here at its full 45
					' characters with a width of 40.
					If Acctclass1 IsNot Nothing Then .Acctclass1 = QSSHPNET.VBStrToHPStr(Acctclass1.PadRight(40), 40)
					If Acctclass1 Is Nothing Then .Acctclass1 = QSSHPNET.VBStrToHPStr(Space(40), 40)
					' VarToCOMP3 gets the same 13 and 2 as the QDBI amounts, so only the encoding
					' function differs between the layouts.
					.Amount1 = QSSHPNET.VarToCOMP3(Amount1, 13, 2)
					If Acctclass2 IsNot Nothing Then .Acctclass2 = QSSHPNET.VBStrToHPStr(Acctclass2.PadRight(40), 40)
					If Acctclass2 Is Nothing Then .Acctclass2 = QSSHPNET.VBStrToHPStr(Space(40), 40)
					.Amount2 = QSSHPNET.VarToCOMP3(Amount2, 13, 2)
					If Acctclass3 IsNot Nothing Then .Acctclass3 = QSSHPNET.VBStrToHPStr(Acctclass3.PadRight(40), 40)
					If Acctclass3 Is Nothing Then .Acctclass3 = QSSHPNET.VBStrToHPStr(Space(40), 40)
					.Amount3 = QSSHPNET.VarToCOMP3(Amount3, 13, 2)
					If Acctclass4 IsNot Nothing Then .Acctclass4 = QSSHPNET.VBStrToHPStr(Acctclass4.PadRight(40), 40)
					If Acctclass4 Is Nothing Then .Acctclass4 = QSSHPNET.VBStrToHPStr(Space(40), 40)
					.Amount4 = QSSHPNET.VarToCOMP3(Amount4, 13, 2)
					' Batch uses VarToCOMP with 4 and 0, where the QDBI branch uses
					' VarToHPUnsignedNum.
					.Batch = QSSHPNET.VarToCOMP(Batch, 4, 0)
					If Flag IsNot Nothing Then .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
					If Flag Is Nothing Then .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Hold IsNot Nothing Then .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
					If Hold Is Nothing Then .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If TransSeq IsNot Nothing Then .TransSeq = QSSHPNET.VBStrToHPStr(TransSeq.PadRight(2), 2)
					If TransSeq Is Nothing Then .TransSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
					If UFlag(0) IsNot Nothing Then .UFlag_1 = QSSHPNET.VBStrToHPStr(UFlag(0).PadRight(1), 1)
					If UFlag(0) Is Nothing Then .UFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If UFlag(1) IsNot Nothing Then .UFlag_2 = QSSHPNET.VBStrToHPStr(UFlag(1).PadRight(1), 1)
					If UFlag(1) Is Nothing Then .UFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If UFlag(2) IsNot Nothing Then .UFlag_3 = QSSHPNET.VBStrToHPStr(UFlag(2).PadRight(1), 1)
					If UFlag(2) Is Nothing Then .UFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If UFlag(3) IsNot Nothing Then .UFlag_4 = QSSHPNET.VBStrToHPStr(UFlag(3).PadRight(1), 1)
					If UFlag(3) Is Nothing Then .UFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' The rates take 1 and 3 in this layout, against 2 and 4 with the signed
					' converter in the QDBI branch.
					.UTrate_1 = QSSHPNET.VarToCOMP(UTrate(0), 1, 3)
					.UTrate_2 = QSSHPNET.VarToCOMP(UTrate(1), 1, 3)
					.UTrate_3 = QSSHPNET.VarToCOMP(UTrate(2), 1, 3)
					.UTrate_4 = QSSHPNET.VarToCOMP(UTrate(3), 1, 3)
					' The four UAmount entries share the amounts' 13 and 2 arguments and their
					' converter.
					.UAmount_1 = QSSHPNET.VarToCOMP3(UAmount(0), 13, 2)
					.UAmount_2 = QSSHPNET.VarToCOMP3(UAmount(1), 13, 2)
					.UAmount_3 = QSSHPNET.VarToCOMP3(UAmount(2), 13, 2)
					.UAmount_4 = QSSHPNET.VarToCOMP3(UAmount(3), 13, 2)
					If UOb41 IsNot Nothing Then .UOb41 = QSSHPNET.VBStrToHPStr(UOb41.PadRight(8), 8)
					If UOb41 Is Nothing Then .UOb41 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb21 IsNot Nothing Then .UOb21 = QSSHPNET.VBStrToHPStr(UOb21.PadRight(8), 8)
					If UOb21 Is Nothing Then .UOb21 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb42 IsNot Nothing Then .UOb42 = QSSHPNET.VBStrToHPStr(UOb42.PadRight(8), 8)
					If UOb42 Is Nothing Then .UOb42 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb22 IsNot Nothing Then .UOb22 = QSSHPNET.VBStrToHPStr(UOb22.PadRight(8), 8)
					If UOb22 Is Nothing Then .UOb22 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb43 IsNot Nothing Then .UOb43 = QSSHPNET.VBStrToHPStr(UOb43.PadRight(8), 8)
					If UOb43 Is Nothing Then .UOb43 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb23 IsNot Nothing Then .UOb23 = QSSHPNET.VBStrToHPStr(UOb23.PadRight(8), 8)
					If UOb23 Is Nothing Then .UOb23 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb44 IsNot Nothing Then .UOb44 = QSSHPNET.VBStrToHPStr(UOb44.PadRight(8), 8)
					If UOb44 Is Nothing Then .UOb44 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If UOb24 IsNot Nothing Then .UOb24 = QSSHPNET.VBStrToHPStr(UOb24.PadRight(8), 8)
					If UOb24 Is Nothing Then .UOb24 = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If Pv1099(0) IsNot Nothing Then .Pv1099_1 = QSSHPNET.VBStrToHPStr(Pv1099(0).PadRight(1), 1)
					If Pv1099(0) Is Nothing Then .Pv1099_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Pv1099(1) IsNot Nothing Then .Pv1099_2 = QSSHPNET.VBStrToHPStr(Pv1099(1).PadRight(1), 1)
					If Pv1099(1) Is Nothing Then .Pv1099_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Pv1099(2) IsNot Nothing Then .Pv1099_3 = QSSHPNET.VBStrToHPStr(Pv1099(2).PadRight(1), 1)
					If Pv1099(2) Is Nothing Then .Pv1099_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Pv1099(3) IsNot Nothing Then .Pv1099_4 = QSSHPNET.VBStrToHPStr(Pv1099(3).PadRight(1), 1)
					If Pv1099(3) Is Nothing Then .Pv1099_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' DiscountPct takes 0 and 2 here.
					.DiscountPct = QSSHPNET.VarToCOMP(DiscountPct, 0, 2)
					If OverrideTrans(0) IsNot Nothing Then .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(OverrideTrans(0).PadRight(1), 1)
					If OverrideTrans(0) Is Nothing Then .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If OverrideTrans(1) IsNot Nothing Then .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(OverrideTrans(1).PadRight(1), 1)
					If OverrideTrans(1) Is Nothing Then .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If OverrideTrans(2) IsNot Nothing Then .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(OverrideTrans(2).PadRight(1), 1)
					If OverrideTrans(2) Is Nothing Then .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If OverrideTrans(3) IsNot Nothing Then .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(OverrideTrans(3).PadRight(1), 1)
					If OverrideTrans(3) Is Nothing Then .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(0) IsNot Nothing Then .Velposted_1 = QSSHPNET.VBStrToHPStr(Velposted(0).PadRight(1), 1)
					If Velposted(0) Is Nothing Then .Velposted_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(1) IsNot Nothing Then .Velposted_2 = QSSHPNET.VBStrToHPStr(Velposted(1).PadRight(1), 1)
					If Velposted(1) Is Nothing Then .Velposted_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(2) IsNot Nothing Then .Velposted_3 = QSSHPNET.VBStrToHPStr(Velposted(2).PadRight(1), 1)
					If Velposted(2) Is Nothing Then .Velposted_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If Velposted(3) IsNot Nothing Then .Velposted_4 = QSSHPNET.VBStrToHPStr(Velposted(3).PadRight(1), 1)
					If Velposted(3) Is Nothing Then .Velposted_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(0) IsNot Nothing Then .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(DiscountFlag(0).PadRight(1), 1)
					If DiscountFlag(0) Is Nothing Then .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(1) IsNot Nothing Then .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(DiscountFlag(1).PadRight(1), 1)
					If DiscountFlag(1) Is Nothing Then .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(2) IsNot Nothing Then .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(DiscountFlag(2).PadRight(1), 1)
					If DiscountFlag(2) Is Nothing Then .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If DiscountFlag(3) IsNot Nothing Then .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(DiscountFlag(3).PadRight(1), 1)
					If DiscountFlag(3) Is Nothing Then .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' The AcctDesc entries keep the 30 width used in the QDBI branch.
					If AcctDesc(0) IsNot Nothing Then .AcctDesc_1 = QSSHPNET.VBStrToHPStr(AcctDesc(0).PadRight(30), 30)
					If AcctDesc(0) Is Nothing Then .AcctDesc_1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If AcctDesc(1) IsNot Nothing Then .AcctDesc_2 = QSSHPNET.VBStrToHPStr(AcctDesc(1).PadRight(30), 30)
					If AcctDesc(1) Is Nothing Then .AcctDesc_2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If AcctDesc(2) IsNot Nothing Then .AcctDesc_3 = QSSHPNET.VBStrToHPStr(AcctDesc(2).PadRight(30), 30)
					If AcctDesc(2) Is Nothing Then .AcctDesc_3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If AcctDesc(3) IsNot Nothing Then .AcctDesc_4 = QSSHPNET.VBStrToHPStr(AcctDesc(3).PadRight(30), 30)
					If AcctDesc(3) Is Nothing Then .AcctDesc_4 = QSSHPNET.VBStrToHPStr(Space(30), 30)
					' ViDi, ViVe and ViInv are filled only in this branch, at widths 2, 6 and 30.
					' These match the widths used for DiNo, VeNo and InvNo.
					If ViDi IsNot Nothing Then .ViDi = QSSHPNET.VBStrToHPStr(ViDi.PadRight(2), 2)
					If ViDi Is Nothing Then .ViDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
					If ViVe IsNot Nothing Then .ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6)
					If ViVe Is Nothing Then .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
					If ViInv IsNot Nothing Then .ViInv = QSSHPNET.VBStrToHPStr(ViInv.PadRight(30), 30)
					If ViInv Is Nothing Then .ViInv = QSSHPNET.VBStrToHPStr(Space(30), 30)
					If VeAddrNo IsNot Nothing Then .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
					If VeAddrNo Is Nothing Then .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
					If LocalUse IsNot Nothing Then .LocalUse = QSSHPNET.VBStrToHPStr(LocalUse.PadRight(8), 8)
					If LocalUse Is Nothing Then .LocalUse = QSSHPNET.VBStrToHPStr(Space(8), 8)
					If SeparateCheckFlag IsNot Nothing Then .SeparateCheckFlag = QSSHPNET.VBStrToHPStr(SeparateCheckFlag.PadRight(1), 1)
					If SeparateCheckFlag Is Nothing Then .SeparateCheckFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
					' PaymentDueDate is the one voucher date in this branch that uses
					' VBDateToHPUnsignedNum rather than VBDateToCOMP.
					.PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
					' The XDd group exists only in this layout. Its status is 1 wide, its id 4,
					' its date goes through the unsigned date converter, and its time through the
					' unsigned numeric converter.
					If XDdStatus IsNot Nothing Then .XDdStatus = QSSHPNET.VBStrToHPStr(XDdStatus.PadRight(1), 1)
					If XDdStatus Is Nothing Then .XDdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
					If XDdAuditId IsNot Nothing Then .XDdAuditId = QSSHPNET.VBStrToHPStr(XDdAuditId.PadRight(4), 4)
					If XDdAuditId Is Nothing Then .XDdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
					.XDdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(XDdAuditDate)
					' XDdAuditTime uses 6 and 0, where AuditTime below uses 8 and 0.
					.XDdAuditTime = QSSHPNET.VarToHPUnsignedNum(XDdAuditTime, 6, 0)
					' DescRfu is 12 wide here, against 31 in the QDBI branch.
					If DescRfu IsNot Nothing Then .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(12), 12)
					If DescRfu Is Nothing Then .DescRfu = QSSHPNET.VBStrToHPStr(Space(12), 12)
					.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
					' AuditId is 4 wide in this layout, half the width used in the QDBI branch.
					If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
					If AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
					' AuditTime uses VarToCOMP with the same 8 and 0 that the QDBI branch passes
					' to the unsigned converter.
					.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
					' As in the other branch, the returned text comes from the layout's AsString
					' after all members above are set.
					AsString = .AsString
				End With
			Catch ex As Exception
				' This handler repeats the first branch's handling word for word, with the same
				' wording in the message. Text alone therefore cannot tell which layout was being
				' built when the failure happened.
				MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString & _
					   "<stacktrace>" & ex.StackTrace.ToString)
				' As above, the original exception is not attached as the inner exception. The
				' caller receives only an ApplicationException whose message embeds the original
				' message and stack trace.
				Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString & _
					   "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End If
	End Function


End Structure ' PAY_VOUCHER

End Class ' GLDSYS
