' Builds a fixed-layout text record from one PO_REQ_HEADER for one of two layouts, picked by the
' format name passed in. Each field of the structure is converted by a QSSHPNET helper to a fixed
' width and written into a layout holder: sQDBIInt for "QDBI", sHPInt for any other name. The
' holder's own AsString then produces the returned string. String fields that are Nothing are
' replaced by blanks of the field's width before conversion. The two layouts hold different field
' sets and, for some shared fields, different widths and conversions. Any failure is shown in a
' message box and rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class GLDSYS
    Partial Public Structure PO_REQ_HEADER
        Implements TELTANORNetBase.IMasterfileRetriever


		''' <summary>
		''' The format name is trimmed and uppercased before matching, so " qdbi " selects the QDBI
		''' layout. Every other value falls to Case Else and gets the second layout. The function
		''' writes into the sQDBIInt or sHPInt holder in place, so calling it changes that holder's
		''' state on this structure instance.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' Str is set only on the success path of each branch; each Catch rethrows, so the
			' Return at the end is reached only after a layout was built.
			Dim Str As String

			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try
						With sQDBIInt
							If RefDist IsNot Nothing Then
								' RefDist is three wide in this layout and goes through
								' InflateString with "0", not the plain string conversion.
								' PadRight(3) first pads a short value with spaces, so "7" reaches
								' the helper as "7  ". PadRight never shortens, so a longer value
								' reaches the helper at full length. The other layout stores
								' RefDist two wide as a plain string.
								.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
							Else
								' A Nothing value is replaced by three spaces, so a missing
								' RefDist goes through the same conversion as an all-blank one.
								.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
							End If
							If PrRefYear IsNot Nothing Then
								' PrRefYear is four wide here and goes through VBStrToQDBIYear
								' with the "XXXX" argument. The other layout stores it as a plain
								' two-wide string, so the same value produces different text in
								' the two formats.
								.PrRefYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(PrRefYear.PadRight(4), "XXXX")
							Else
								.PrRefYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
							End If
							If PrNo IsNot Nothing Then
								' Every plain string field uses the same pattern: pad to the
								' width, then call VBStrToHPStr with that same width; Nothing
								' becomes Space(width). If a width changes, the PadRight count,
								' the helper argument and the Space count must all change
								' together, or blank and filled values will produce different
								' lengths.
								.PrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), 6)
							Else
								.PrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If PoNo IsNot Nothing Then
								.PoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6)
							Else
								.PoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If ConfMsg IsNot Nothing Then
								.ConfMsg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ConfMsg.PadRight(2), 2)
							Else
								.ConfMsg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If BoardDesc IsNot Nothing Then
								.BoardDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BoardDesc.PadRight(30), 30)
							Else
								.BoardDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							' Numeric and date fields are passed straight to their helpers with no
							' Nothing check. How an empty value is handled is left to QSSHPNET.
							' ShipAddress and Site use the same numeric arguments in both layouts.
							.ShipAddress = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ShipAddress, 4, 0)
							' All three dates here use VBDateToHPUnsignedNum, while the other
							' layout uses VBDateToCOMP for the same fields. Date handling
							' therefore has to be kept in step separately in each branch.
							.DatePrinted = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DatePrinted)
							.DateAdded = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
							.DateChged = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateChged)
							.Site = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Site, 4, 0)
							If SoNo IsNot Nothing Then
								.SoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SoNo.PadRight(6), 6)
							Else
								.SoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If Status IsNot Nothing Then
								.Status = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1)
							Else
								.Status = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If RemoteReqStatus IsNot Nothing Then
								.RemoteReqStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteReqStatus.PadRight(1), 1)
							Else
								.RemoteReqStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If Requestor IsNot Nothing Then
								.Requestor = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Requestor.PadRight(30), 30)
							Else
								.Requestor = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							If FinApprovedFlag IsNot Nothing Then
								.FinApprovedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FinApprovedFlag.PadRight(1), 1)
							Else
								.FinApprovedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If HoldBudFlag IsNot Nothing Then
								.HoldBudFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(HoldBudFlag.PadRight(1), 1)
							Else
								.HoldBudFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If HoldBoardFlag IsNot Nothing Then
								.HoldBoardFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(HoldBoardFlag.PadRight(1), 1)
							Else
								.HoldBoardFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If ReleasedFlag IsNot Nothing Then
								.ReleasedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReleasedFlag.PadRight(1), 1)
							Else
								.ReleasedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							' RequiredDeliveryDate uses the same date conversion as the other
							' dates in this branch.
							.RequiredDeliveryDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RequiredDeliveryDate)
							If BuyerCode IsNot Nothing Then
								.BuyerCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BuyerCode.PadRight(4), 4)
							Else
								.BuyerCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
							End If
							If RemoteAdminAppFlag IsNot Nothing Then
								.RemoteAdminAppFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteAdminAppFlag.PadRight(1), 1)
							Else
								.RemoteAdminAppFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If Filler IsNot Nothing Then
								' Filler is copied from the structure like any other one-wide
								' field, not forced to a fixed value.
								.Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
							Else
								.Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If RemoteVeNo IsNot Nothing Then
								.RemoteVeNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteVeNo.PadRight(6), 6)
							Else
								.RemoteVeNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							' RemoteDate follows the same unsigned date conversion as DatePrinted
							' and the other dates.
							.RemoteDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RemoteDate)
							' TaxPct is the first field in this branch to use the signed
							' conversion, with arguments 2 and 4. The other layout passes the same
							' field to VarToCOMP with 1 and 3, so the two formats encode it
							' differently.
							.TaxPct = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(TaxPct, 2, 4)
							If Kind IsNot Nothing Then
								.Kind = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
							Else
								.Kind = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If SignedOffToPurch IsNot Nothing Then
								.SignedOffToPurch = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SignedOffToPurch.PadRight(8), 8)
							Else
								.SignedOffToPurch = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
							End If
							If WarehouseNo IsNot Nothing Then
								.WarehouseNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(WarehouseNo.PadRight(2), 2)
							Else
								.WarehouseNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If CreatedFromReqNo IsNot Nothing Then
								.CreatedFromReqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CreatedFromReqNo.PadRight(6), 6)
							Else
								.CreatedFromReqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If RemoteVeAddrNo IsNot Nothing Then
								.RemoteVeAddrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteVeAddrNo.PadRight(2), 2)
							Else
								.RemoteVeAddrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PoType IsNot Nothing Then
								.PoType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PoType.PadRight(2), 2)
							Else
								.PoType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PrintCount IsNot Nothing Then
								' PrintCount is treated as a two-wide string, not a number, even
								' though a numeric helper is available.
								.PrintCount = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrintCount.PadRight(2), 2)
							Else
								.PrintCount = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							' OrigPrintDate is the only date converted to an eight-wide string
							' with VBDateToHPStr instead of a numeric form. This line is identical
							' in both branches.
							.OrigPrintDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPStr(OrigPrintDate, 8)
							If CommodityCode IsNot Nothing Then
								.CommodityCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CommodityCode.PadRight(12), 12)
							Else
								.CommodityCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
							End If
							If CoNo IsNot Nothing Then
								.CoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CoNo.PadRight(2), 2)
							Else
								.CoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If VeCoNo IsNot Nothing Then
								.VeCoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeCoNo.PadRight(3), 3)
							Else
								.VeCoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 3)
							End If
							If Rfu3 IsNot Nothing Then
								.Rfu3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu3.PadRight(3), 3)
							Else
								.Rfu3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 3)
							End If
							If AuditId IsNot Nothing Then
								' AuditId is eight wide in this layout but four wide in the other,
								' so a value longer than four characters fits here but meets the
								' four-wide limit there.
								.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
							Else
								.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
							End If
							' AuditTime uses the unsigned numeric helper with arguments 8 and 0.
							' The other layout passes the same arguments to VarToCOMP.
							.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
							' DiscountPct, ControlNo and Queue appear only in this layout; the
							' other branch never reads them. DiscountPct uses the signed helper
							' like TaxPct, with arguments 3 and 4.
							.DiscountPct = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DiscountPct, 3, 4)
							If ControlNo IsNot Nothing Then
								.ControlNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ControlNo.PadRight(10), 10)
							Else
								.ControlNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
							End If
							If Queue IsNot Nothing Then
								.Queue = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Queue.PadRight(12), 12)
							Else
								.Queue = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
							End If
							' The string comes from the holder's own AsString, after all the
							' assignments above. Any holder field not assigned in this With block
							' keeps whatever value it held before this call.
							Str = sQDBIInt.AsString
						End With
					Catch E As Exception
						' The message box shows before the exception is rethrown, so the call
						' waits until the box is dismissed. The new exception carries the original
						' message and stack trace as text only; the original exception is not
						' attached as its inner exception.
						MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" + E.Message.ToString + "<stacktrace>" + E.StackTrace.ToString())
						Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" + E.Message.ToString + "<stacktrace>" + E.StackTrace.ToString())
					End Try

				' This branch writes to sHPInt. It holds Zero, PoRefDist, PoRefYear, DiNo and
				' YrNo, which the QDBI layout lacks, and it omits DiscountPct, ControlNo and
				' Queue.
				Case Else
					Try
						With sHPInt
							If RefDist IsNot Nothing Then
								' Here RefDist is a plain two-wide string. It is not inflated with
								' "0" as in the QDBI branch, so "7" becomes "7 " padded with
								' spaces.
								.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
							Else
								.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PrRefYear IsNot Nothing Then
								' PrRefYear is only two wide here and uses the plain string
								' helper, not the year conversion with "XXXX".
								.PrRefYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrRefYear.PadRight(2), 2)
							Else
								.PrRefYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PrNo IsNot Nothing Then
								.PrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), 6)
							Else
								.PrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							' Zero is a string field on the structure and goes through the same
							' pad-and-convert pattern as the others. Its name implies no fixed
							' content in this code.
							If Zero IsNot Nothing Then
								.Zero = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Zero.PadRight(2), 2)
							Else
								.Zero = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							' PoRefDist, PoRefYear, DiNo and YrNo exist only in this layout; each
							' is two wide.
							If PoRefDist IsNot Nothing Then
								.PoRefDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PoRefDist.PadRight(2), 2)
							Else
								.PoRefDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PoRefYear IsNot Nothing Then
								.PoRefYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PoRefYear.PadRight(2), 2)
							Else
								.PoRefYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PoNo IsNot Nothing Then
								.PoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6)
							Else
								.PoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If DiNo IsNot Nothing Then
								.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
							Else
								.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If YrNo IsNot Nothing Then
								.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
							Else
								.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If ConfMsg IsNot Nothing Then
								.ConfMsg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ConfMsg.PadRight(2), 2)
							Else
								.ConfMsg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If BoardDesc IsNot Nothing Then
								.BoardDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BoardDesc.PadRight(30), 30)
							Else
								.BoardDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							' Numeric fields in this branch use VarToCOMP. The arguments for
							' ShipAddress and Site match those in the QDBI branch.
							.ShipAddress = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(ShipAddress, 4, 0)
							' Dates in this branch go through VBDateToCOMP, except OrigPrintDate,
							' which still uses the string form below.
							.DatePrinted = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(DatePrinted)
							.DateAdded = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(DateAdded)
							.DateChged = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(DateChged)
							.Site = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Site, 4, 0)
							If SoNo IsNot Nothing Then
								.SoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SoNo.PadRight(6), 6)
							Else
								.SoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If Status IsNot Nothing Then
								.Status = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1)
							Else
								.Status = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If RemoteReqStatus IsNot Nothing Then
								.RemoteReqStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteReqStatus.PadRight(1), 1)
							Else
								.RemoteReqStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If Requestor IsNot Nothing Then
								.Requestor = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Requestor.PadRight(30), 30)
							Else
								.Requestor = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
							End If
							If FinApprovedFlag IsNot Nothing Then
								.FinApprovedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FinApprovedFlag.PadRight(1), 1)
							Else
								.FinApprovedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If HoldBudFlag IsNot Nothing Then
								.HoldBudFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(HoldBudFlag.PadRight(1), 1)
							Else
								.HoldBudFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If HoldBoardFlag IsNot Nothing Then
								.HoldBoardFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(HoldBoardFlag.PadRight(1), 1)
							Else
								.HoldBoardFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If ReleasedFlag IsNot Nothing Then
								.ReleasedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReleasedFlag.PadRight(1), 1)
							Else
								.ReleasedFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							' RequiredDeliveryDate uses the same conversion as the other dates in
							' this branch, so any change to date encoding here must cover all five
							' VBDateToCOMP calls.
							.RequiredDeliveryDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(RequiredDeliveryDate)
							If BuyerCode IsNot Nothing Then
								.BuyerCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BuyerCode.PadRight(4), 4)
							Else
								.BuyerCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
							End If
							If RemoteAdminAppFlag IsNot Nothing Then
								.RemoteAdminAppFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteAdminAppFlag.PadRight(1), 1)
							Else
								.RemoteAdminAppFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If Filler IsNot Nothing Then
								.Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
							Else
								.Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
							End If
							If RemoteVeNo IsNot Nothing Then
								.RemoteVeNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteVeNo.PadRight(6), 6)
							Else
								.RemoteVeNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							' RemoteDate follows the same VBDateToCOMP conversion as the other
							' dates in this branch.
							.RemoteDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(RemoteDate)
							' TaxPct passes 1 and 3 here, against 2 and 4 with the signed helper
							' in the QDBI branch. Output for the same percentage therefore differs
							' between formats.
							.TaxPct = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(TaxPct, 1, 3)
							If Kind IsNot Nothing Then
								.Kind = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
							Else
								.Kind = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If SignedOffToPurch IsNot Nothing Then
								.SignedOffToPurch = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SignedOffToPurch.PadRight(8), 8)
							Else
								.SignedOffToPurch = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
							End If
							If WarehouseNo IsNot Nothing Then
								.WarehouseNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(WarehouseNo.PadRight(2), 2)
							Else
								.WarehouseNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If CreatedFromReqNo IsNot Nothing Then
								.CreatedFromReqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CreatedFromReqNo.PadRight(6), 6)
							Else
								.CreatedFromReqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
							End If
							If RemoteVeAddrNo IsNot Nothing Then
								.RemoteVeAddrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RemoteVeAddrNo.PadRight(2), 2)
							Else
								.RemoteVeAddrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PoType IsNot Nothing Then
								.PoType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PoType.PadRight(2), 2)
							Else
								.PoType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If PrintCount IsNot Nothing Then
								.PrintCount = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrintCount.PadRight(2), 2)
							Else
								.PrintCount = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							' This line matches the QDBI branch, so OrigPrintDate has the same
							' eight-wide string form in both layouts.
							.OrigPrintDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPStr(OrigPrintDate, 8)
							If CommodityCode IsNot Nothing Then
								.CommodityCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CommodityCode.PadRight(12), 12)
							Else
								.CommodityCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
							End If
							If CoNo IsNot Nothing Then
								.CoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CoNo.PadRight(2), 2)
							Else
								.CoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
							End If
							If VeCoNo IsNot Nothing Then
								.VeCoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeCoNo.PadRight(3), 3)
							Else
								.VeCoNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 3)
							End If
							If Rfu3 IsNot Nothing Then
								.Rfu3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu3.PadRight(3), 3)
							Else
								.Rfu3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 3)
							End If
							If AuditId IsNot Nothing Then
								' AuditId is cut to four wide in this layout. PadRight(4) pads
								' short values, and the same width is passed to the helper.
								.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
							Else
								.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
							End If
							' AuditTime is the last field set before the record is built. It uses
							' the same arguments as in the QDBI branch.
							.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)
							' As in the other branch, the holder builds the final string from its
							' current field values, including any it kept from earlier calls.
							Str = sHPInt.AsString
						End With
					Catch E As Exception
						' This handler is the same as the QDBI one, so the message text does not
						' show which layout was being built.
						MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" + E.Message.ToString + "<stacktrace>" + E.StackTrace.ToString())
						Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" + E.Message.ToString + "<stacktrace>" + E.StackTrace.ToString())
					End Try
			End Select
			' Str holds whichever layout string was built. Because both error handlers throw, no
			' path reaches this line with Str left unset.
			Return Str
		End Function
	End Structure
End Class
