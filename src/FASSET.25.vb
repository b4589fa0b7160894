' Serializes one fixed-asset record into a single fixed-width text record, in one of two layouts
' chosen by a format name. AsString copies each property of FIXED_ASSET into the matching
' character-array field of a layout structure: sQDBIInt for the QDBI layout, sHPInt for every
' other name. It then asks that structure for its own AsString. Text fields are space-padded to a
' set width before conversion, and numbers and dates go through QSSHPNET helpers specific to each
' layout. The layout structure is written in place, so it holds the latest encoding after each
' call. Its AsString must come only after all fields are assigned.
#Region " Imports "

Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class FASSET

#Region " Structures "

	Partial Public Structure FIXED_ASSET
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region " Public Methods "

		''' <summary>
		''' Builds the record text through two steps that must run in order: fill every field of the
		''' chosen layout structure, then read that structure's AsString. Both branches cover the
		''' shared fields in the same sequence, but they differ in some widths and helpers. Only the
		''' non-QDBI layout has the DiNo, InvDi, LastInvDi and Rfu50 fields. Any exception raised
		''' while filling fields is reported and rethrown as ApplicationException, so no partly
		''' built string is ever returned.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			Dim ReturnValue As String
			' Makes the format match ignore case and surrounding blanks, so " qdbi " becomes
			' "QDBI". A Nothing argument ends up as an empty string through Trim, so it never
			' matches and takes the second layout.
			Dim DataFormat As String = Trim(UCase(DataFormatString))

			' Only the exact text QDBI, after normalising, selects this layout. "HP", an empty
			' string or a misspelling all fall through to the Else branch, and no error is raised
			' for an unknown name.
			If (DataFormat = "QDBI") Then
				Try
					' The With block targets sQDBIInt itself, so each assignment below overwrites
					' that structure's previous contents. Fields not assigned here would keep
					' whatever an earlier call left in them.
					With sQDBIInt
						' RefDi is the one text field in this layout that goes through
						' InflateString, with width 3, fill "0" and False. The other layout
						' converts it with VBStrToHPStr at width 2. A Nothing RefDi is replaced by
						' three spaces before the same call.
						If (Not (RefDi Is Nothing)) Then
							.RefDi = QSSHPNET.InflateString(RefDi.PadRight(3), 3, "0", False).ToCharArray
						Else
							.RefDi = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
						End If
						' Each text field follows one pattern: a Nothing value becomes Space(n),
						' and anything else is PadRight(n). Both go to VBStrToHPStr with the same
						' n. For example, IdNo "A12" becomes "A12" plus 7 spaces, which is 10
						' characters. PadRight never shortens, so a value longer than n reaches
						' the helper at full length.
						If (Not (IdNo Is Nothing)) Then
							.IdNo = QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10).ToCharArray
						Else
							.IdNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (CaNo Is Nothing)) Then
							.CaNo = QSSHPNET.VBStrToHPStr(CaNo.PadRight(2), 2).ToCharArray
						Else
							.CaNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (TyNo Is Nothing)) Then
							.TyNo = QSSHPNET.VBStrToHPStr(TyNo.PadRight(4), 4).ToCharArray
						Else
							.TyNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						' With Desc Nothing, the helper receives 30 spaces. With "PUMP", it
						' receives "PUMP" plus 26 spaces. Either way, the field is built from a
						' 30-character input.
						If (Not (Desc Is Nothing)) Then
							.Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
						Else
							.Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If (Not (Serial Is Nothing)) Then
							.Serial = QSSHPNET.VBStrToHPStr(Serial.PadRight(20), 20).ToCharArray
						Else
							.Serial = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						If (Not (DataTag Is Nothing)) Then
							.DataTag = QSSHPNET.VBStrToHPStr(DataTag.PadRight(10), 10).ToCharArray
						Else
							.DataTag = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (SiNo Is Nothing)) Then
							.SiNo = QSSHPNET.VBStrToHPStr(SiNo.PadRight(4), 4).ToCharArray
						Else
							.SiNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (Department Is Nothing)) Then
							.Department = QSSHPNET.VBStrToHPStr(Department.PadRight(8), 8).ToCharArray
						Else
							.Department = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (Bldg Is Nothing)) Then
							.Bldg = QSSHPNET.VBStrToHPStr(Bldg.PadRight(8), 8).ToCharArray
						Else
							.Bldg = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (Floor Is Nothing)) Then
							.Floor = QSSHPNET.VBStrToHPStr(Floor.PadRight(8), 8).ToCharArray
						Else
							.Floor = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (Room Is Nothing)) Then
							.Room = QSSHPNET.VBStrToHPStr(Room.PadRight(8), 8).ToCharArray
						Else
							.Room = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (LocDescriptor Is Nothing)) Then
							.LocDescriptor = QSSHPNET.VBStrToHPStr(LocDescriptor.PadRight(30), 30).ToCharArray
						Else
							.LocDescriptor = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If (Not (GlFund Is Nothing)) Then
							.GlFund = QSSHPNET.VBStrToHPStr(GlFund.PadRight(8), 8).ToCharArray
						Else
							.GlFund = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (GlSubfund Is Nothing)) Then
							.GlSubfund = QSSHPNET.VBStrToHPStr(GlSubfund.PadRight(8), 8).ToCharArray
						Else
							.GlSubfund = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (GlObject Is Nothing)) Then
							.GlObject = QSSHPNET.VBStrToHPStr(GlObject.PadRight(8), 8).ToCharArray
						Else
							.GlObject = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ProjectLoc Is Nothing)) Then
							.ProjectLoc = QSSHPNET.VBStrToHPStr(ProjectLoc.PadRight(8), 8).ToCharArray
						Else
							.ProjectLoc = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ProjectSta Is Nothing)) Then
							.ProjectSta = QSSHPNET.VBStrToHPStr(ProjectSta.PadRight(8), 8).ToCharArray
						Else
							.ProjectSta = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ProjectFed Is Nothing)) Then
							.ProjectFed = QSSHPNET.VBStrToHPStr(ProjectFed.PadRight(8), 8).ToCharArray
						Else
							.ProjectFed = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						' Money amounts in this layout go through VarToQDBISignedNum with
						' arguments 9 and 2. The other layout passes the same 9 and 2 to
						' VarToCOMP3, so the same value is encoded differently per layout.
						.UnitCost = QSSHPNET.VarToQDBISignedNum(UnitCost, 9, 2).ToCharArray
						' Quantity uses the unsigned helper with 11 and 0 here. In the other
						' layout it shares the COMP3 helper used for the money fields.
						.Quantity = QSSHPNET.VarToHPUnsignedNum(Quantity, 11, 0).ToCharArray
						.Salvage = QSSHPNET.VarToQDBISignedNum(Salvage, 9, 2).ToCharArray
						.Replace = QSSHPNET.VarToQDBISignedNum(Replace, 9, 2).ToCharArray
						.Market = QSSHPNET.VarToQDBISignedNum(Market, 9, 2).ToCharArray
						If (Not (Model Is Nothing)) Then
							.Model = QSSHPNET.VBStrToHPStr(Model.PadRight(10), 10).ToCharArray
						Else
							.Model = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (Color Is Nothing)) Then
							.Color = QSSHPNET.VBStrToHPStr(Color.PadRight(8), 8).ToCharArray
						Else
							.Color = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (License Is Nothing)) Then
							.License = QSSHPNET.VBStrToHPStr(License.PadRight(10), 10).ToCharArray
						Else
							.License = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						' Every date in this layout is converted with VBDateToHPUnsignedNum. The
						' other layout uses VBDateToCOMP for the same date properties.
						.RegExpireDate = QSSHPNET.VBDateToHPUnsignedNum(RegExpireDate).ToCharArray
						.InsExpireDate = QSSHPNET.VBDateToHPUnsignedNum(InsExpireDate).ToCharArray
						If (Not (VehicleNo Is Nothing)) Then
							.VehicleNo = QSSHPNET.VBStrToHPStr(VehicleNo.PadRight(10), 10).ToCharArray
						Else
							.VehicleNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (Manufacturer Is Nothing)) Then
							.Manufacturer = QSSHPNET.VBStrToHPStr(Manufacturer.PadRight(20), 20).ToCharArray
						Else
							.Manufacturer = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						.ManuDate = QSSHPNET.VBDateToHPUnsignedNum(ManuDate).ToCharArray
						If (Not (ManuPartNo Is Nothing)) Then
							.ManuPartNo = QSSHPNET.VBStrToHPStr(ManuPartNo.PadRight(20), 20).ToCharArray
						Else
							.ManuPartNo = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						If (Not (InsuranceCode Is Nothing)) Then
							.InsuranceCode = QSSHPNET.VBStrToHPStr(InsuranceCode.PadRight(4), 4).ToCharArray
						Else
							.InsuranceCode = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (AcqReason Is Nothing)) Then
							.AcqReason = QSSHPNET.VBStrToHPStr(AcqReason.PadRight(2), 2).ToCharArray
						Else
							.AcqReason = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.DateAcq = QSSHPNET.VBDateToHPUnsignedNum(DateAcq).ToCharArray
						If (Not (VendorNo Is Nothing)) Then
							.VendorNo = QSSHPNET.VBStrToHPStr(VendorNo.PadRight(6), 6).ToCharArray
						Else
							.VendorNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						If (Not (VendorName Is Nothing)) Then
							.VendorName = QSSHPNET.VBStrToHPStr(VendorName.PadRight(30), 30).ToCharArray
						Else
							.VendorName = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If (Not (WarrantNo Is Nothing)) Then
							.WarrantNo = QSSHPNET.VBStrToHPStr(WarrantNo.PadRight(8), 8).ToCharArray
						Else
							.WarrantNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						.WarrantDate = QSSHPNET.VBDateToHPUnsignedNum(WarrantDate).ToCharArray
						If (Not (PoNo Is Nothing)) Then
							.PoNo = QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6).ToCharArray
						Else
							.PoNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						If (Not (InvoiceNo Is Nothing)) Then
							.InvoiceNo = QSSHPNET.VBStrToHPStr(InvoiceNo.PadRight(12), 12).ToCharArray
						Else
							.InvoiceNo = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
						End If
						' Acctclass is sized 50 in this layout, but only 40 in the other. A
						' 45-character value fits here but reaches the other layout's helper
						' longer than its width.
						If (Not (Acctclass Is Nothing)) Then
							.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50).ToCharArray
						Else
							.Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
						End If
						.WarrantyDate = QSSHPNET.VBDateToHPUnsignedNum(WarrantyDate).ToCharArray
						' Warranty years, months and days are each passed to the unsigned helper
						' with 4 and 0. The other layout uses VarToCOMP with the same arguments.
						.WarrantyYears = QSSHPNET.VarToHPUnsignedNum(WarrantyYears, 4, 0).ToCharArray
						.WarrantyMonths = QSSHPNET.VarToHPUnsignedNum(WarrantyMonths, 4, 0).ToCharArray
						.WarrantyDays = QSSHPNET.VarToHPUnsignedNum(WarrantyDays, 4, 0).ToCharArray
						If (Not (Condition Is Nothing)) Then
							.Condition = QSSHPNET.VBStrToHPStr(Condition.PadRight(2), 2).ToCharArray
						Else
							.Condition = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (DispReason Is Nothing)) Then
							.DispReason = QSSHPNET.VBStrToHPStr(DispReason.PadRight(2), 2).ToCharArray
						Else
							.DispReason = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.DispDate = QSSHPNET.VBDateToHPUnsignedNum(DispDate).ToCharArray
						.DateChgd = QSSHPNET.VBDateToHPUnsignedNum(DateChgd).ToCharArray
						If (Not (Status Is Nothing)) Then
							.Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2).ToCharArray
						Else
							.Status = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						' OprId is 8 wide in this layout and 4 wide in the other. An operator id
						' like "ABCDEF" is padded to 8 here but passed unpadded at six characters
						' there.
						If (Not (OprId Is Nothing)) Then
							.OprId = QSSHPNET.VBStrToHPStr(OprId.PadRight(8), 8).ToCharArray
						Else
							.OprId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (BcLocn Is Nothing)) Then
							.BcLocn = QSSHPNET.VBStrToHPStr(BcLocn.PadRight(8), 8).ToCharArray
						Else
							.BcLocn = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (InvSet Is Nothing)) Then
							.InvSet = QSSHPNET.VBStrToHPStr(InvSet.PadRight(1), 6).ToCharArray
						Else
							.InvSet = QSSHPNET.VBStrToHPStr(Space(1), 6).ToCharArray
						End If
						' Add, update, last-inventory and rollback stamps each pair a date,
						' converted by the date helper, with a time passed to the unsigned helper
						' with 8 and 0.
						.InvAddDate = QSSHPNET.VBDateToHPUnsignedNum(InvAddDate).ToCharArray
						.InvAddTime = QSSHPNET.VarToHPUnsignedNum(InvAddTime, 8, 0).ToCharArray
						' The audit fields InvAddAudit, InvUpdAudit, LastInvAudit and
						' RollbackAudit are 8 wide here and 4 wide in the other layout.
						If (Not (InvAddAudit Is Nothing)) Then
							.InvAddAudit = QSSHPNET.VBStrToHPStr(InvAddAudit.PadRight(8), 8).ToCharArray
						Else
							.InvAddAudit = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (InvAddMode Is Nothing)) Then
							.InvAddMode = QSSHPNET.VBStrToHPStr(InvAddMode.PadRight(2), 2).ToCharArray
						Else
							.InvAddMode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.InvUpdDate = QSSHPNET.VBDateToHPUnsignedNum(InvUpdDate).ToCharArray
						.InvUpdTime = QSSHPNET.VarToHPUnsignedNum(InvUpdTime, 8, 0).ToCharArray
						If (Not (InvUpdAudit Is Nothing)) Then
							.InvUpdAudit = QSSHPNET.VBStrToHPStr(InvUpdAudit.PadRight(8), 8).ToCharArray
						Else
							.InvUpdAudit = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (InvUpdMode Is Nothing)) Then
							.InvUpdMode = QSSHPNET.VBStrToHPStr(InvUpdMode.PadRight(2), 2).ToCharArray
						Else
							.InvUpdMode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (LastInvSet Is Nothing)) Then
							.LastInvSet = QSSHPNET.VBStrToHPStr(LastInvSet.PadRight(6), 6).ToCharArray
						Else
							.LastInvSet = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						.LastInvDate = QSSHPNET.VBDateToHPUnsignedNum(LastInvDate).ToCharArray
						.LastInvTime = QSSHPNET.VarToHPUnsignedNum(LastInvTime, 8, 0).ToCharArray
						If (Not (LastInvAudit Is Nothing)) Then
							.LastInvAudit = QSSHPNET.VBStrToHPStr(LastInvAudit.PadRight(8), 8).ToCharArray
						Else
							.LastInvAudit = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						.RollbackDate = QSSHPNET.VBDateToHPUnsignedNum(RollbackDate).ToCharArray
						.RollbackTime = QSSHPNET.VarToHPUnsignedNum(RollbackTime, 8, 0).ToCharArray
						If (Not (RollbackAudit Is Nothing)) Then
							.RollbackAudit = QSSHPNET.VBStrToHPStr(RollbackAudit.PadRight(8), 8).ToCharArray
						Else
							.RollbackAudit = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ManuModel Is Nothing)) Then
							.ManuModel = QSSHPNET.VBStrToHPStr(ManuModel.PadRight(20), 20).ToCharArray
						Else
							.ManuModel = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						' The result comes from sQDBIInt's own AsString, which joins the arrays
						' filled above. The field order and total length are decided by that
						' structure, not by this method.
						ReturnValue = sQDBIInt.AsString
					End With
				Catch E As Exception
					' A message box showing the error text and stack trace is displayed first.
					' Because MsgBox is modal, the rethrow waits until it is dismissed. The new
					' ApplicationException carries the same text, and the caller sees that
					' exception, not the original type.
					MsgBox("Error in public AsString.  Class>FASSET and structure>FIXED_ASSET.  message>" & E.Message.ToString() & "<stacktrace>" & E.StackTrace.ToString())
					Throw New System.ApplicationException("Error in public AsString.  Class>FASSET and structure>FIXED_ASSET.  message>" & E.Message.ToString() & "<stacktrace>" & E.StackTrace.ToString())
				End Try
			Else
				' This branch handles every format name other than QDBI. It fills sHPInt in place
				' with the same properties, plus DiNo, InvDi, LastInvDi and Rfu50. Numbers and
				' dates use the COMP helpers here.
				Try
					With sHPInt
						' RefDi is handled here like any other text field: padded to 2 and
						' converted with VBStrToHPStr, with no InflateString step.
						If (Not (RefDi Is Nothing)) Then
							.RefDi = QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2).ToCharArray
						Else
							.RefDi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (IdNo Is Nothing)) Then
							.IdNo = QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10).ToCharArray
						Else
							.IdNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						' DiNo appears only in this layout. The QDBI branch never reads it, so a
						' DiNo value has no effect on QDBI output.
						If (Not (DiNo Is Nothing)) Then
							.DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
						Else
							.DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (CaNo Is Nothing)) Then
							.CaNo = QSSHPNET.VBStrToHPStr(CaNo.PadRight(2), 2).ToCharArray
						Else
							.CaNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (TyNo Is Nothing)) Then
							.TyNo = QSSHPNET.VBStrToHPStr(TyNo.PadRight(4), 4).ToCharArray
						Else
							.TyNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (Desc Is Nothing)) Then
							.Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
						Else
							.Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If (Not (Serial Is Nothing)) Then
							.Serial = QSSHPNET.VBStrToHPStr(Serial.PadRight(20), 20).ToCharArray
						Else
							.Serial = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						If (Not (DataTag Is Nothing)) Then
							.DataTag = QSSHPNET.VBStrToHPStr(DataTag.PadRight(10), 10).ToCharArray
						Else
							.DataTag = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (SiNo Is Nothing)) Then
							.SiNo = QSSHPNET.VBStrToHPStr(SiNo.PadRight(4), 4).ToCharArray
						Else
							.SiNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (Department Is Nothing)) Then
							.Department = QSSHPNET.VBStrToHPStr(Department.PadRight(8), 8).ToCharArray
						Else
							.Department = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (Bldg Is Nothing)) Then
							.Bldg = QSSHPNET.VBStrToHPStr(Bldg.PadRight(8), 8).ToCharArray
						Else
							.Bldg = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (Floor Is Nothing)) Then
							.Floor = QSSHPNET.VBStrToHPStr(Floor.PadRight(8), 8).ToCharArray
						Else
							.Floor = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (Room Is Nothing)) Then
							.Room = QSSHPNET.VBStrToHPStr(Room.PadRight(8), 8).ToCharArray
						Else
							.Room = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (LocDescriptor Is Nothing)) Then
							.LocDescriptor = QSSHPNET.VBStrToHPStr(LocDescriptor.PadRight(30), 30).ToCharArray
						Else
							.LocDescriptor = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If (Not (GlFund Is Nothing)) Then
							.GlFund = QSSHPNET.VBStrToHPStr(GlFund.PadRight(8), 8).ToCharArray
						Else
							.GlFund = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (GlSubfund Is Nothing)) Then
							.GlSubfund = QSSHPNET.VBStrToHPStr(GlSubfund.PadRight(8), 8).ToCharArray
						Else
							.GlSubfund = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (GlObject Is Nothing)) Then
							.GlObject = QSSHPNET.VBStrToHPStr(GlObject.PadRight(8), 8).ToCharArray
						Else
							.GlObject = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ProjectLoc Is Nothing)) Then
							.ProjectLoc = QSSHPNET.VBStrToHPStr(ProjectLoc.PadRight(8), 8).ToCharArray
						Else
							.ProjectLoc = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ProjectSta Is Nothing)) Then
							.ProjectSta = QSSHPNET.VBStrToHPStr(ProjectSta.PadRight(8), 8).ToCharArray
						Else
							.ProjectSta = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (ProjectFed Is Nothing)) Then
							.ProjectFed = QSSHPNET.VBStrToHPStr(ProjectFed.PadRight(8), 8).ToCharArray
						Else
							.ProjectFed = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						' Money fields and Quantity are all encoded with VarToCOMP3. Here 9 and 2
						' are used for amounts, and 11 and 0 for Quantity, matching the arguments
						' the QDBI branch gives its own helpers.
						.UnitCost = QSSHPNET.VarToCOMP3(UnitCost, 9, 2).ToCharArray
						.Quantity = QSSHPNET.VarToCOMP3(Quantity, 11, 0).ToCharArray
						.Salvage = QSSHPNET.VarToCOMP3(Salvage, 9, 2).ToCharArray
						.Replace = QSSHPNET.VarToCOMP3(Replace, 9, 2).ToCharArray
						.Market = QSSHPNET.VarToCOMP3(Market, 9, 2).ToCharArray
						If (Not (Model Is Nothing)) Then
							.Model = QSSHPNET.VBStrToHPStr(Model.PadRight(10), 10).ToCharArray
						Else
							.Model = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (Color Is Nothing)) Then
							.Color = QSSHPNET.VBStrToHPStr(Color.PadRight(8), 8).ToCharArray
						Else
							.Color = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If (Not (License Is Nothing)) Then
							.License = QSSHPNET.VBStrToHPStr(License.PadRight(10), 10).ToCharArray
						Else
							.License = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						' Dates in this layout are converted with VBDateToCOMP, which accepts the
						' same date properties the QDBI branch converts with
						' VBDateToHPUnsignedNum.
						.RegExpireDate = QSSHPNET.VBDateToCOMP(RegExpireDate).ToCharArray
						.InsExpireDate = QSSHPNET.VBDateToCOMP(InsExpireDate).ToCharArray
						If (Not (VehicleNo Is Nothing)) Then
							.VehicleNo = QSSHPNET.VBStrToHPStr(VehicleNo.PadRight(10), 10).ToCharArray
						Else
							.VehicleNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
						End If
						If (Not (Manufacturer Is Nothing)) Then
							.Manufacturer = QSSHPNET.VBStrToHPStr(Manufacturer.PadRight(20), 20).ToCharArray
						Else
							.Manufacturer = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						.ManuDate = QSSHPNET.VBDateToCOMP(ManuDate).ToCharArray
						If (Not (ManuPartNo Is Nothing)) Then
							.ManuPartNo = QSSHPNET.VBStrToHPStr(ManuPartNo.PadRight(20), 20).ToCharArray
						Else
							.ManuPartNo = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						If (Not (InsuranceCode Is Nothing)) Then
							.InsuranceCode = QSSHPNET.VBStrToHPStr(InsuranceCode.PadRight(4), 4).ToCharArray
						Else
							.InsuranceCode = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (AcqReason Is Nothing)) Then
							.AcqReason = QSSHPNET.VBStrToHPStr(AcqReason.PadRight(2), 2).ToCharArray
						Else
							.AcqReason = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.DateAcq = QSSHPNET.VBDateToCOMP(DateAcq).ToCharArray
						If (Not (VendorNo Is Nothing)) Then
							.VendorNo = QSSHPNET.VBStrToHPStr(VendorNo.PadRight(6), 6).ToCharArray
						Else
							.VendorNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						If (Not (VendorName Is Nothing)) Then
							.VendorName = QSSHPNET.VBStrToHPStr(VendorName.PadRight(30), 30).ToCharArray
						Else
							.VendorName = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If (Not (WarrantNo Is Nothing)) Then
							.WarrantNo = QSSHPNET.VBStrToHPStr(WarrantNo.PadRight(8), 8).ToCharArray
						Else
							.WarrantNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						.WarrantDate = QSSHPNET.VBDateToCOMP(WarrantDate).ToCharArray
						If (Not (PoNo Is Nothing)) Then
							.PoNo = QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6).ToCharArray
						Else
							.PoNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						If (Not (InvoiceNo Is Nothing)) Then
							.InvoiceNo = QSSHPNET.VBStrToHPStr(InvoiceNo.PadRight(12), 12).ToCharArray
						Else
							.InvoiceNo = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
						End If
						' At 40 characters, this Acctclass field is narrower than the 50 used by
						' the QDBI layout.
						If (Not (Acctclass Is Nothing)) Then
							.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40).ToCharArray
						Else
							.Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
						End If
						.WarrantyDate = QSSHPNET.VBDateToCOMP(WarrantyDate).ToCharArray
						' Small counts and times in this layout use VarToCOMP. This is a different
						' helper from the VarToCOMP3 used for money and Quantity just above.
						.WarrantyYears = QSSHPNET.VarToCOMP(WarrantyYears, 4, 0).ToCharArray
						.WarrantyMonths = QSSHPNET.VarToCOMP(WarrantyMonths, 4, 0).ToCharArray
						.WarrantyDays = QSSHPNET.VarToCOMP(WarrantyDays, 4, 0).ToCharArray
						If (Not (Condition Is Nothing)) Then
							.Condition = QSSHPNET.VBStrToHPStr(Condition.PadRight(2), 2).ToCharArray
						Else
							.Condition = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (DispReason Is Nothing)) Then
							.DispReason = QSSHPNET.VBStrToHPStr(DispReason.PadRight(2), 2).ToCharArray
						Else
							.DispReason = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.DispDate = QSSHPNET.VBDateToCOMP(DispDate).ToCharArray
						.DateChgd = QSSHPNET.VBDateToCOMP(DateChgd).ToCharArray
						If (Not (Status Is Nothing)) Then
							.Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2).ToCharArray
						Else
							.Status = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						' OprId is 4 wide in this layout, half the QDBI width.
						If (Not (OprId Is Nothing)) Then
							.OprId = QSSHPNET.VBStrToHPStr(OprId.PadRight(4), 4).ToCharArray
						Else
							.OprId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (BcLocn Is Nothing)) Then
							.BcLocn = QSSHPNET.VBStrToHPStr(BcLocn.PadRight(8), 8).ToCharArray
						Else
							.BcLocn = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						' InvDi and the later LastInvDi are two-character fields present only in
						' this layout. They follow the same Nothing-to-spaces pattern as the other
						' text fields.
						If (Not (InvDi Is Nothing)) Then
							.InvDi = QSSHPNET.VBStrToHPStr(InvDi.PadRight(2), 2).ToCharArray
						Else
							.InvDi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						' InvSet is padded to 6 and converted at 6 in this layout. For example,
						' "A1" becomes "A1" plus 4 spaces.
						If (Not (InvSet Is Nothing)) Then
							.InvSet = QSSHPNET.VBStrToHPStr(InvSet.PadRight(6), 6).ToCharArray
						Else
							.InvSet = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						.InvAddDate = QSSHPNET.VBDateToCOMP(InvAddDate).ToCharArray
						' Inventory-add time goes to VarToCOMP with 8 and 0, the same pair used
						' for the update, last-inventory and rollback times.
						.InvAddTime = QSSHPNET.VarToCOMP(InvAddTime, 8, 0).ToCharArray
						If (Not (InvAddAudit Is Nothing)) Then
							' Audit fields here are 4 wide. An 8-character value valid for the
							' QDBI layout is passed at full length, because PadRight does not
							' truncate.
							.InvAddAudit = QSSHPNET.VBStrToHPStr(InvAddAudit.PadRight(4), 4).ToCharArray
						Else
							.InvAddAudit = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (InvAddMode Is Nothing)) Then
							.InvAddMode = QSSHPNET.VBStrToHPStr(InvAddMode.PadRight(2), 2).ToCharArray
						Else
							.InvAddMode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.InvUpdDate = QSSHPNET.VBDateToCOMP(InvUpdDate).ToCharArray
						.InvUpdTime = QSSHPNET.VarToCOMP(InvUpdTime, 8, 0).ToCharArray
						If (Not (InvUpdAudit Is Nothing)) Then
							.InvUpdAudit = QSSHPNET.VBStrToHPStr(InvUpdAudit.PadRight(4), 4).ToCharArray
						Else
							.InvUpdAudit = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (InvUpdMode Is Nothing)) Then
							.InvUpdMode = QSSHPNET.VBStrToHPStr(InvUpdMode.PadRight(2), 2).ToCharArray
						Else
							.InvUpdMode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						' LastInvDi exists only in this layout, next to LastInvSet, and is ignored
						' by the QDBI branch.
						If (Not (LastInvDi Is Nothing)) Then
							.LastInvDi = QSSHPNET.VBStrToHPStr(LastInvDi.PadRight(2), 2).ToCharArray
						Else
							.LastInvDi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If (Not (LastInvSet Is Nothing)) Then
							.LastInvSet = QSSHPNET.VBStrToHPStr(LastInvSet.PadRight(6), 6).ToCharArray
						Else
							.LastInvSet = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
						End If
						.LastInvDate = QSSHPNET.VBDateToCOMP(LastInvDate).ToCharArray
						.LastInvTime = QSSHPNET.VarToCOMP(LastInvTime, 8, 0).ToCharArray
						If (Not (LastInvAudit Is Nothing)) Then
							.LastInvAudit = QSSHPNET.VBStrToHPStr(LastInvAudit.PadRight(4), 4).ToCharArray
						Else
							.LastInvAudit = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						.RollbackDate = QSSHPNET.VBDateToCOMP(RollbackDate).ToCharArray
						.RollbackTime = QSSHPNET.VarToCOMP(RollbackTime, 8, 0).ToCharArray
						If (Not (RollbackAudit Is Nothing)) Then
							.RollbackAudit = QSSHPNET.VBStrToHPStr(RollbackAudit.PadRight(4), 4).ToCharArray
						Else
							.RollbackAudit = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						If (Not (ManuModel Is Nothing)) Then
							.ManuModel = QSSHPNET.VBStrToHPStr(ManuModel.PadRight(20), 20).ToCharArray
						Else
							.ManuModel = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
						End If
						' Rfu50 is the final field filled and exists only in this layout. A
						' Nothing value becomes 50 spaces, so the field is still built from a
						' full-width input.
						If (Not (Rfu50 Is Nothing)) Then
							.Rfu50 = QSSHPNET.VBStrToHPStr(Rfu50.PadRight(50), 50).ToCharArray
						Else
							.Rfu50 = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
						End If
						' The string is produced by sHPInt's AsString after every field is set.
						' Fields are not read back, so the order and total size come entirely from
						' that structure.
						ReturnValue = sHPInt.AsString
					End With
				Catch E As Exception
					' This is the same reporting as in the QDBI branch: a modal message box, then
					' an ApplicationException whose text repeats the original message and stack
					' trace.
					MsgBox("Error in public AsString.  Class>FASSET and structure>FIXED_ASSET.  message>" & E.Message.ToString() & "<stacktrace>" & E.StackTrace.ToString())
					Throw New System.ApplicationException("Error in public AsString.  Class>FASSET and structure>FIXED_ASSET.  message>" & E.Message.ToString() & "<stacktrace>" & E.StackTrace.ToString())
				End Try
			End If
			' Both branches either assign ReturnValue or throw, so this line is reached only with
			' a built string from the chosen layout.
			Return ReturnValue
		End Function

#End Region

	End Structure

#End Region

End Class
