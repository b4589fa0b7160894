' Builds a fixed-width record string from the LIABILITY fields in one of two layouts, picked by
' the format argument. The QDBI layout fills sQDBIInt and the other layout fills sHPInt. Each
' string field is blank-filled or right-padded to its width. Dates and numbers go through QSSHPNET
' converters. The filled structure's own AsString then produces the returned text, and any
' conversion error is shown in a message box and rethrown as an ApplicationException.
Option Strict Off
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

	'structure for masterfile - LIABILITY
	Partial Public Structure LIABILITY
		Implements TELTANORNetBase.IMasterfileRetriever

		Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
			Dim Temp As String
			' The argument is upper-cased and trimmed before the comparison, so " qdbi " selects
			' the QDBI layout. Any other text, including an empty string, falls through to the HP
			' layout.
			Temp = Trim(UCase(DataFormatString))
			If Temp = "QDBI" Then
				Try
					With sQDBIInt
						' Every string field follows the same pattern. Nothing becomes spaces of
						' the field width; otherwise PadRight lengthens a short value to that
						' width. PadRight never shortens, so a longer value reaches the converter
						' at its full length.
						If RefDist Is Nothing Then
							' In this layout RefDist is three wide and goes through InflateString
							' with a "0" argument. The HP branch below stores it as a plain
							' two-character string.
							.RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
						Else
							.RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
						End If
						If RefYear Is Nothing Then
							' RefYear here is four wide and converted by VBStrToQDBIYear with the
							' "XXXX" argument, while the HP branch keeps a two-character string.
							.RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						Else
							.RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
						End If
						If No Is Nothing Then
							.No = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
						End If
						' Date fields get no Nothing check and are passed straight to the
						' converter.
						.DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt)
						.DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)
						If WrNo Is Nothing Then
							.WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
						End If
						.InvDate = QSSHPNET.VBDateToHPUnsignedNum(InvDate)
						If InvNo Is Nothing Then
							.InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
						Else
							.InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
						End If
						If VeNo Is Nothing Then
							' VeNo is held as text but stored numerically in this layout, with
							' width 6 and 0 decimals. A missing VeNo therefore passes six spaces
							' to a numeric converter. The HP branch stores it as six characters of
							' text.
							.VeNo = QSSHPNET.VarToHPUnsignedNum(Space(6), 6, 0)
						Else
							.VeNo = QSSHPNET.VarToHPUnsignedNum(VeNo.PadRight(6), 6, 0)
						End If
						If Acctclass Is Nothing Then
							' Acctclass is 50 wide here but 40 wide in the HP layout, so the two
							' layouts cannot share a width constant.
							.Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
						Else
							.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
						End If
						' Amount and UAmount both use the (13, 2) pair with the signed converter.
						' The HP branch passes the same pair to VarToCOMP3.
						.Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
						.Batch = QSSHPNET.VarToHPUnsignedNum(Batch, 4, 0)
						If Flag Is Nothing Then
							.Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
						End If
						If Hold Is Nothing Then
							.Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
						End If
						' The numeric arguments differ per layout: UTrate is (2, 4) here and (1,
						' 3) in HP, and DiscountPct is (2, 2) here and (0, 2) in HP. Editing one
						' branch does not change the other.
						.UTrate = QSSHPNET.VarToQDBISignedNum(UTrate, 2, 4)
						.UAmount = QSSHPNET.VarToQDBISignedNum(UAmount, 13, 2)
						If UOb4 Is Nothing Then
							.UOb4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.UOb4 = QSSHPNET.VBStrToHPStr(UOb4.PadRight(8), 8)
						End If
						If UOb2 Is Nothing Then
							.UOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.UOb2 = QSSHPNET.VBStrToHPStr(UOb2.PadRight(8), 8)
						End If
						If Lb1099 Is Nothing Then
							.Lb1099 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.Lb1099 = QSSHPNET.VBStrToHPStr(Lb1099.PadRight(2), 2)
						End If
						.DiscountPct = QSSHPNET.VarToQDBISignedNum(DiscountPct, 2, 2)
						If OverrideTrans Is Nothing Then
							.OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.OverrideTrans = QSSHPNET.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
						End If
						If Velposted Is Nothing Then
							.Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
						End If
						If DiscountFlag Is Nothing Then
							.DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DiscountFlag = QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
						End If
						If Filler Is Nothing Then
							.Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
						End If
						' This layout has no DiNo, YrNo, ViDi, ViVe, ViInv or XDd fields, so
						' values set in those fields only affect the HP output.
						If VeAddrNo Is Nothing Then
							.VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
						End If
						.PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
						' DescRfu is 20 wide here and 1 wide in HP. AuditId is likewise 8 here and
						' 4 in HP.
						If DescRfu Is Nothing Then
							.DescRfu = QSSHPNET.VBStrToHPStr(Space(20), 20)
						Else
							.DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(20), 20)
						End If
						.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
						If AuditId Is Nothing Then
							.AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
						End If
						' AuditTime is written unsigned with width 8 and no decimals.
						.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
						' The result is read only after every field has been assigned. A throw
						' from any converter skips this line and goes to the handler.
						AsString = sQDBIInt.AsString()
					End With 'sQDBIInt
				Catch ex As Exception
					' MsgBox blocks until the user dismisses it. The rethrow then copies the
					' message and stack trace into the text of a new ApplicationException, and the
					' original exception is not attached as its inner exception.
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				' HP layout, used for every format string other than QDBI.
				Try
					With sHPInt
						If RefDist Is Nothing Then
							.RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
						End If
						If RefYear Is Nothing Then
							.RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
						End If
						If No Is Nothing Then
							.No = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
						End If
						' DiNo and YrNo exist only in this layout.
						If DiNo Is Nothing Then
							.DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
						End If
						If YrNo Is Nothing Then
							.YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
						End If
						' Most dates in this layout go through VBDateToCOMP, but PaymentDueDate
						' and XDdAuditDate still use VBDateToHPUnsignedNum.
						.DateEnt = QSSHPNET.VBDateToCOMP(DateEnt)
						.DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)
						If WrNo Is Nothing Then
							.WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
						End If
						.InvDate = QSSHPNET.VBDateToCOMP(InvDate)
						If InvNo Is Nothing Then
							.InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
						Else
							.InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
						End If
						If VeNo Is Nothing Then
							' Here VeNo stays text, six characters wide, unlike the numeric form
							' in the QDBI branch.
							.VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
						End If
						If Acctclass Is Nothing Then
							.Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
						Else
							.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
						End If
						.Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
						' Batch uses VarToCOMP with (4, 0), where the QDBI branch uses
						' VarToHPUnsignedNum with the same arguments.
						.Batch = QSSHPNET.VarToCOMP(Batch, 4, 0)
						If Flag Is Nothing Then
							.Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
						End If
						If Hold Is Nothing Then
							.Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
						End If
						.UTrate = QSSHPNET.VarToCOMP(UTrate, 1, 3)
						.UAmount = QSSHPNET.VarToCOMP3(UAmount, 13, 2)
						If UOb4 Is Nothing Then
							.UOb4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.UOb4 = QSSHPNET.VBStrToHPStr(UOb4.PadRight(8), 8)
						End If
						If UOb2 Is Nothing Then
							.UOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.UOb2 = QSSHPNET.VBStrToHPStr(UOb2.PadRight(8), 8)
						End If
						If Lb1099 Is Nothing Then
							.Lb1099 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.Lb1099 = QSSHPNET.VBStrToHPStr(Lb1099.PadRight(2), 2)
						End If
						.DiscountPct = QSSHPNET.VarToCOMP(DiscountPct, 0, 2)
						If OverrideTrans Is Nothing Then
							.OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.OverrideTrans = QSSHPNET.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
						End If
						If Velposted Is Nothing Then
							.Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
						End If
						If DiscountFlag Is Nothing Then
							.DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DiscountFlag = QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
						End If
						If Filler Is Nothing Then
							.Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
						End If
						' ViDi, ViVe and ViInv have widths 2, 6 and 30, the same widths this
						' layout gives RefDist, No and InvNo.
						If ViDi Is Nothing Then
							.ViDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.ViDi = QSSHPNET.VBStrToHPStr(ViDi.PadRight(2), 2)
						End If
						If ViVe Is Nothing Then
							.ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6)
						End If
						If ViInv Is Nothing Then
							.ViInv = QSSHPNET.VBStrToHPStr(Space(30), 30)
						Else
							.ViInv = QSSHPNET.VBStrToHPStr(ViInv.PadRight(30), 30)
						End If
						If VeAddrNo Is Nothing Then
							.VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
						End If
						' PaymentDueDate is the one entry date here converted with
						' VBDateToHPUnsignedNum instead of VBDateToCOMP.
						.PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
						' The XDd status, audit id, date and time fields appear only in this
						' layout. XDdAuditTime is six wide, while AuditTime is eight.
						If XDdStatus Is Nothing Then
							.XDdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.XDdStatus = QSSHPNET.VBStrToHPStr(XDdStatus.PadRight(1), 1)
						End If
						If XDdAuditId Is Nothing Then
							.XDdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
						Else
							.XDdAuditId = QSSHPNET.VBStrToHPStr(XDdAuditId.PadRight(4), 4)
						End If
						.XDdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(XDdAuditDate)
						.XDdAuditTime = QSSHPNET.VarToHPUnsignedNum(XDdAuditTime, 6, 0)
						If DescRfu Is Nothing Then
							.DescRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(1), 1)
						End If
						' AuditDate and AuditTime use the COMP converters here, compared with the
						' HP unsigned converters in the QDBI branch.
						.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
						If AuditId Is Nothing Then
							.AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
						End If
						.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
						' As in the QDBI branch, the string comes from the filled structure's own
						' AsString.
						AsString = sHPInt.AsString()
					End With 'sHPInt
				Catch ex As Exception
					' Error handling matches the QDBI branch: a blocking message box, then a new
					' ApplicationException carrying the text.
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function

	End Structure

End Class
