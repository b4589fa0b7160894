' Builds one fixed-width record string for a fixed-asset history entry, in one of two layouts
' chosen by the format name passed to AsString. Each value held by the structure is copied into an
' internal layout structure: sQDBIInt when the name is "QDBI", sHPInt for anything else. On the
' way in, text values are space-padded to a set width, and numbers and dates go through conversion
' helpers from the imported shared libraries. The chosen layout structure's own AsString then
' produces the returned text. Both layout structures are fields of this structure, so every call
' overwrites one of them and leaves the last-built layout stored on the instance.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared


Partial Public Class FASSET


    Partial Public Structure D_FA_HISTORY
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so a caller holding only the interface gets
        ''' the record text without knowing the concrete structure. The two branches copy largely
        ''' the same values in the same order, but they differ in widths, conversion helpers and
        ''' which fields exist. A change to one field's width or helper therefore has to be made
        ''' separately in each branch where that field appears.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Assigned only inside the two Try blocks, just before each branch finishes; every
            ' failure path throws, so it is never returned unset.
            Dim TempString As String
            ' Trimming and upper-casing make the match ignore case and surrounding spaces: " qdbi
            ' " and "Qdbi" both select the QDBI layout, while "HP", "QDB" or any other text falls
            ' through to the second layout.
            Dim DataFmtUCase As String = Trim(UCase(DataFormatString))
            ' The QDBI layout has no DiNo, InvDi, LastInvDi or Rfu50 fields, so whatever those
            ' hold on the instance has no effect on the string this branch returns.
            If DataFmtUCase = "QDBI" Then
                Try
                    ' Inside a structure method Me is the instance itself, so assignments through
                    ' this With block change this instance's sQDBIInt field. If AsString is called
                    ' on a copy of the structure, only the copy's layout field is updated.
                    With sQDBIInt
                        If Me.RefDi IsNot Nothing Then
                            ' RefDi is the only value in this branch built with InflateString
                            ' rather than VBStrToHPStr, passing width 3, the character "0" and
                            ' False. The second layout gives RefDi only 2 characters and converts
                            ' it with VBStrToHPStr like every other text field.
                            .RefDi = InflateString(Me.RefDi.PadRight(3), 3, "0", False)
                        Else
                            ' A Nothing RefDi still goes through InflateString, as three spaces,
                            ' so both cases share one conversion call with the same arguments.
                            .RefDi = InflateString(Space(3), 3, "0", False)
                        End If
                        ' Every text field from here on follows the same rule. Nothing is replaced
                        ' by spaces of the field width; otherwise the value is right-padded with
                        ' spaces to that width before VBStrToHPStr receives it along with the same
                        ' width.
                        If Me.IdNo IsNot Nothing Then
                            ' Example: IdNo "A1234" becomes "A1234" followed by 5 spaces, 10
                            ' characters in all. PadRight only lengthens, so a value longer than
                            ' 10 reaches VBStrToHPStr at its full length, and fitting it to the
                            ' field is left to that helper.
                            .IdNo = VBStrToHPStr(Me.IdNo.PadRight(10), 10)
                        Else
                            .IdNo = VBStrToHPStr(Space(10), 10)
                        End If
                        ' CaNo and TyNo have the same widths (2 and 4) in both layouts.
                        If Me.CaNo IsNot Nothing Then
                            .CaNo = VBStrToHPStr(Me.CaNo.PadRight(2), 2)
                        Else
                            .CaNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.TyNo IsNot Nothing Then
                            .TyNo = VBStrToHPStr(Me.TyNo.PadRight(4), 4)
                        Else
                            .TyNo = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.Desc IsNot Nothing Then
                            ' Desc is 30 wide in both layouts; a 12-character description such as
                            ' "OFFICE CHAIR" gets 18 trailing spaces.
                            .Desc = VBStrToHPStr(Me.Desc.PadRight(30), 30)
                        Else
                            .Desc = VBStrToHPStr(Space(30), 30)
                        End If
                        ' Serial is 20 wide in both layouts, so "SN-001" becomes "SN-001" plus 14
                        ' spaces.
                        If Me.Serial IsNot Nothing Then
                            .Serial = VBStrToHPStr(Me.Serial.PadRight(20), 20)
                        Else
                            .Serial = VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.DataTag IsNot Nothing Then
                            .DataTag = VBStrToHPStr(Me.DataTag.PadRight(10), 10)
                        Else
                            .DataTag = VBStrToHPStr(Space(10), 10)
                        End If
                        If Me.SiNo IsNot Nothing Then
                            .SiNo = VBStrToHPStr(Me.SiNo.PadRight(4), 4)
                        Else
                            .SiNo = VBStrToHPStr(Space(4), 4)
                        End If
                        ' From Department through ProjectFed, every value uses width 8 in both
                        ' layouts, except LocDescriptor, which is 30 in both. These fields can
                        ' therefore be edited together as long as both branches stay in step.
                        If Me.Department IsNot Nothing Then
                            .Department = VBStrToHPStr(Me.Department.PadRight(8), 8)
                        Else
                            .Department = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Bldg IsNot Nothing Then
                            .Bldg = VBStrToHPStr(Me.Bldg.PadRight(8), 8)
                        Else
                            .Bldg = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Floor IsNot Nothing Then
                            .Floor = VBStrToHPStr(Me.Floor.PadRight(8), 8)
                        Else
                            .Floor = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Room IsNot Nothing Then
                            .Room = VBStrToHPStr(Me.Room.PadRight(8), 8)
                        Else
                            .Room = VBStrToHPStr(Space(8), 8)
                        End If
                        ' LocDescriptor is one of the longer text fields; a Nothing value still
                        ' produces 30 spaces, so the record keeps its length whether or not a
                        ' location description was set.
                        If Me.LocDescriptor IsNot Nothing Then
                            .LocDescriptor = VBStrToHPStr(Me.LocDescriptor.PadRight(30), 30)
                        Else
                            .LocDescriptor = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.GlFund IsNot Nothing Then
                            .GlFund = VBStrToHPStr(Me.GlFund.PadRight(8), 8)
                        Else
                            .GlFund = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlSubfund IsNot Nothing Then
                            .GlSubfund = VBStrToHPStr(Me.GlSubfund.PadRight(8), 8)
                        Else
                            .GlSubfund = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlObject IsNot Nothing Then
                            .GlObject = VBStrToHPStr(Me.GlObject.PadRight(8), 8)
                        Else
                            .GlObject = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ProjectLoc IsNot Nothing Then
                            .ProjectLoc = VBStrToHPStr(Me.ProjectLoc.PadRight(8), 8)
                        Else
                            .ProjectLoc = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ProjectSta IsNot Nothing Then
                            .ProjectSta = VBStrToHPStr(Me.ProjectSta.PadRight(8), 8)
                        Else
                            .ProjectSta = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ProjectFed IsNot Nothing Then
                            .ProjectFed = VBStrToHPStr(Me.ProjectFed.PadRight(8), 8)
                        Else
                            .ProjectFed = VBStrToHPStr(Space(8), 8)
                        End If
                        ' No Nothing check is made for numeric values; whatever UnitCost holds is
                        ' handed straight to the helper, so empty or non-numeric handling belongs
                        ' to VarToQDBISignedNum. The same argument pair, 9 and 2, is used for
                        ' Salvage, Replace and Market, and again for these four in the second
                        ' layout with VarToCOMP3.
                        .UnitCost = VarToQDBISignedNum(Me.UnitCost, 9, 2)
                        ' Quantity is the one value in this group sent through VarToHPUnsignedNum,
                        ' with 11 and 0, even though the rest of the group uses the QDBI signed
                        ' helper. The second layout sends it through VarToCOMP3 with the same 11
                        ' and 0.
                        .Quantity = VarToHPUnsignedNum(Me.Quantity, 11, 0)
                        .Salvage = VarToQDBISignedNum(Me.Salvage, 9, 2)
                        .Replace = VarToQDBISignedNum(Me.Replace, 9, 2)
                        .Market = VarToQDBISignedNum(Me.Market, 9, 2)
                        If Me.Model IsNot Nothing Then
                            .Model = VBStrToHPStr(Me.Model.PadRight(10), 10)
                        Else
                            .Model = VBStrToHPStr(Space(10), 10)
                        End If
                        If Me.Color IsNot Nothing Then
                            .Color = VBStrToHPStr(Me.Color.PadRight(8), 8)
                        Else
                            .Color = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.License IsNot Nothing Then
                            .License = VBStrToHPStr(Me.License.PadRight(10), 10)
                        Else
                            .License = VBStrToHPStr(Space(10), 10)
                        End If
                        ' Every date in this layout goes through VBDateToHPUnsignedNum, which
                        ' takes no width argument, and with no Nothing check here; the second
                        ' layout uses VBDateToCOMP for the same dates.
                        .RegExpireDate = VBDateToHPUnsignedNum(Me.RegExpireDate)
                        .InsExpireDate = VBDateToHPUnsignedNum(Me.InsExpireDate)
                        If Me.VehicleNo IsNot Nothing Then
                            .VehicleNo = VBStrToHPStr(Me.VehicleNo.PadRight(10), 10)
                        Else
                            .VehicleNo = VBStrToHPStr(Space(10), 10)
                        End If
                        If Me.Manufacturer IsNot Nothing Then
                            .Manufacturer = VBStrToHPStr(Me.Manufacturer.PadRight(20), 20)
                        Else
                            .Manufacturer = VBStrToHPStr(Space(20), 20)
                        End If
                        ' ManuDate sits between Manufacturer and ManuPartNo in both branches, so
                        ' the assignment order of the two layouts stays parallel.
                        .ManuDate = VBDateToHPUnsignedNum(Me.ManuDate)
                        If Me.ManuPartNo IsNot Nothing Then
                            .ManuPartNo = VBStrToHPStr(Me.ManuPartNo.PadRight(20), 20)
                        Else
                            .ManuPartNo = VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.InsuranceCode IsNot Nothing Then
                            .InsuranceCode = VBStrToHPStr(Me.InsuranceCode.PadRight(4), 4)
                        Else
                            .InsuranceCode = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.AcqReason IsNot Nothing Then
                            .AcqReason = VBStrToHPStr(Me.AcqReason.PadRight(2), 2)
                        Else
                            .AcqReason = VBStrToHPStr(Space(2), 2)
                        End If
                        ' DateAcq follows AcqReason and precedes the vendor values in both
                        ' branches, again without a null check of its own.
                        .DateAcq = VBDateToHPUnsignedNum(Me.DateAcq)
                        If Me.VendorNo IsNot Nothing Then
                            .VendorNo = VBStrToHPStr(Me.VendorNo.PadRight(6), 6)
                        Else
                            .VendorNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.VendorName IsNot Nothing Then
                            .VendorName = VBStrToHPStr(Me.VendorName.PadRight(30), 30)
                        Else
                            .VendorName = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.WarrantNo IsNot Nothing Then
                            .WarrantNo = VBStrToHPStr(Me.WarrantNo.PadRight(8), 8)
                        Else
                            .WarrantNo = VBStrToHPStr(Space(8), 8)
                        End If
                        ' WarrantDate is converted like every other date here, straight from the
                        ' instance value.
                        .WarrantDate = VBDateToHPUnsignedNum(Me.WarrantDate)
                        If Me.PoNo IsNot Nothing Then
                            .PoNo = VBStrToHPStr(Me.PoNo.PadRight(6), 6)
                        Else
                            .PoNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.InvoiceNo IsNot Nothing Then
                            .InvoiceNo = VBStrToHPStr(Me.InvoiceNo.PadRight(12), 12)
                        Else
                            .InvoiceNo = VBStrToHPStr(Space(12), 12)
                        End If
                        If Me.Acctclass IsNot Nothing Then
                            ' Acctclass is 50 wide in this layout but 40 in the second. A
                            ' 45-character value is padded to 50 here, while in the second layout
                            ' PadRight(40) leaves it at 45.
                            .Acctclass = VBStrToHPStr(Me.Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = VBStrToHPStr(Space(50), 50)
                        End If
                        ' WarrantyDate is a date conversion, while the three counts that follow
                        ' are numeric conversions, each with its own helper call.
                        .WarrantyDate = VBDateToHPUnsignedNum(Me.WarrantyDate)
                        ' Years, months and days each use VarToHPUnsignedNum with 4 and 0 here.
                        ' The second layout uses VarToCOMP, not VarToCOMP3, with the same
                        ' arguments.
                        .WarrantyYears = VarToHPUnsignedNum(Me.WarrantyYears, 4, 0)
                        .WarrantyMonths = VarToHPUnsignedNum(Me.WarrantyMonths, 4, 0)
                        .WarrantyDays = VarToHPUnsignedNum(Me.WarrantyDays, 4, 0)
                        If Me.Condition IsNot Nothing Then
                            .Condition = VBStrToHPStr(Me.Condition.PadRight(2), 2)
                        Else
                            .Condition = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.DispReason IsNot Nothing Then
                            .DispReason = VBStrToHPStr(Me.DispReason.PadRight(2), 2)
                        Else
                            .DispReason = VBStrToHPStr(Space(2), 2)
                        End If
                        ' DispDate and DateChgd are converted back to back, in the same order as
                        ' in the second layout.
                        .DispDate = VBDateToHPUnsignedNum(Me.DispDate)
                        .DateChgd = VBDateToHPUnsignedNum(Me.DateChgd)
                        If Me.Status IsNot Nothing Then
                            .Status = VBStrToHPStr(Me.Status.PadRight(2), 2)
                        Else
                            .Status = VBStrToHPStr(Space(2), 2)
                        End If
                        ' OprId is 8 wide here but 4 in the second layout. The same 8-versus-4
                        ' split holds for InvAddAudit, InvUpdAudit, LastInvAudit, RollbackAudit
                        ' and CreateAudit.
                        If Me.OprId IsNot Nothing Then
                            .OprId = VBStrToHPStr(Me.OprId.PadRight(8), 8)
                        Else
                            .OprId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' BcLocn is 8 wide in both layouts.
                        If Me.BcLocn IsNot Nothing Then
                            .BcLocn = VBStrToHPStr(Me.BcLocn.PadRight(8), 8)
                        Else
                            .BcLocn = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.InvSet IsNot Nothing Then
                            .InvSet = VBStrToHPStr(Me.InvSet.PadRight(1), 6)
                        Else
                            .InvSet = VBStrToHPStr(Space(1), 6)
                        End If
                        ' Each audit group is converted the same way: a date through the date
                        ' helper, a time as a plain number with 8 and 0, then its audit and mode
                        ' text.
                        .InvAddDate = VBDateToHPUnsignedNum(Me.InvAddDate)
                        ' InvAddTime is converted as a number with 8 and 0, not with the date
                        ' helper. The same treatment is given to InvUpdTime, LastInvTime,
                        ' RollbackTime and CreateTime.
                        .InvAddTime = VarToHPUnsignedNum(Me.InvAddTime, 8, 0)
                        If Me.InvAddAudit IsNot Nothing Then
                            .InvAddAudit = VBStrToHPStr(Me.InvAddAudit.PadRight(8), 8)
                        Else
                            .InvAddAudit = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.InvAddMode IsNot Nothing Then
                            .InvAddMode = VBStrToHPStr(Me.InvAddMode.PadRight(2), 2)
                        Else
                            .InvAddMode = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The update group mirrors the add group just above: date, time with 8 and
                        ' 0, an 8-wide audit value and a 2-wide mode.
                        .InvUpdDate = VBDateToHPUnsignedNum(Me.InvUpdDate)
                        .InvUpdTime = VarToHPUnsignedNum(Me.InvUpdTime, 8, 0)
                        If Me.InvUpdAudit IsNot Nothing Then
                            .InvUpdAudit = VBStrToHPStr(Me.InvUpdAudit.PadRight(8), 8)
                        Else
                            .InvUpdAudit = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.InvUpdMode IsNot Nothing Then
                            .InvUpdMode = VBStrToHPStr(Me.InvUpdMode.PadRight(2), 2)
                        Else
                            .InvUpdMode = VBStrToHPStr(Space(2), 2)
                        End If
                        ' LastInvSet is 6 wide in both layouts.
                        If Me.LastInvSet IsNot Nothing Then
                            .LastInvSet = VBStrToHPStr(Me.LastInvSet.PadRight(6), 6)
                        Else
                            .LastInvSet = VBStrToHPStr(Space(6), 6)
                        End If
                        ' LastInvDate and LastInvTime are converted separately, so a date without
                        ' a time, or the reverse, is passed on as each helper renders it.
                        .LastInvDate = VBDateToHPUnsignedNum(Me.LastInvDate)
                        .LastInvTime = VarToHPUnsignedNum(Me.LastInvTime, 8, 0)
                        If Me.LastInvAudit IsNot Nothing Then
                            .LastInvAudit = VBStrToHPStr(Me.LastInvAudit.PadRight(8), 8)
                        Else
                            .LastInvAudit = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The rollback group has no mode value, only date, time and audit.
                        .RollbackDate = VBDateToHPUnsignedNum(Me.RollbackDate)
                        .RollbackTime = VarToHPUnsignedNum(Me.RollbackTime, 8, 0)
                        If Me.RollbackAudit IsNot Nothing Then
                            .RollbackAudit = VBStrToHPStr(Me.RollbackAudit.PadRight(8), 8)
                        Else
                            .RollbackAudit = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The create group likewise has date, time and audit, in that order.
                        .CreateDate = VBDateToHPUnsignedNum(Me.CreateDate)
                        .CreateTime = VarToHPUnsignedNum(Me.CreateTime, 8, 0)
                        If Me.CreateAudit IsNot Nothing Then
                            .CreateAudit = VBStrToHPStr(Me.CreateAudit.PadRight(8), 8)
                        Else
                            .CreateAudit = VBStrToHPStr(Space(8), 8)
                        End If
                        ' ManuModel is the last value in this layout; the second layout adds Rfu50
                        ' after it.
                        If Me.ManuModel IsNot Nothing Then
                            .ManuModel = VBStrToHPStr(Me.ManuModel.PadRight(20), 20)
                        Else
                            .ManuModel = VBStrToHPStr(Space(20), 20)
                        End If

                        ' The record text comes from the layout's own AsString once every field
                        ' has been set. Me.sQDBIInt names the same field the With block was
                        ' writing, so it sees the values assigned above.
                        TempString = Me.sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' Any exception from a helper or from the layout's AsString first shows a
                    ' modal message box with the message and stack trace, so the call waits until
                    ' the box is dismissed.
                    MsgBox("Error in public AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original message and stack trace travel only as text inside the new
                    ' ApplicationException; the original exception is not passed as its inner
                    ' exception, so callers cannot inspect its type.
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Second layout, used for every format name other than QDBI; as in the first
                    ' branch, the With block writes this instance's own sHPInt field.
                    With sHPInt
                        If Me.RefDi IsNot Nothing Then
                            ' RefDi here uses the same padding rule as every other text field,
                            ' with width 2.
                            .RefDi = VBStrToHPStr(Me.RefDi.PadRight(2), 2)
                        Else
                            .RefDi = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.IdNo IsNot Nothing Then
                            .IdNo = VBStrToHPStr(Me.IdNo.PadRight(10), 10)
                        Else
                            .IdNo = VBStrToHPStr(Space(10), 10)
                        End If
                        ' DiNo exists only in this layout, placed between IdNo and CaNo.
                        If Me.DiNo IsNot Nothing Then
                            .DiNo = VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.CaNo IsNot Nothing Then
                            .CaNo = VBStrToHPStr(Me.CaNo.PadRight(2), 2)
                        Else
                            .CaNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.TyNo IsNot Nothing Then
                            .TyNo = VBStrToHPStr(Me.TyNo.PadRight(4), 4)
                        Else
                            .TyNo = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.Desc IsNot Nothing Then
                            .Desc = VBStrToHPStr(Me.Desc.PadRight(30), 30)
                        Else
                            .Desc = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.Serial IsNot Nothing Then
                            .Serial = VBStrToHPStr(Me.Serial.PadRight(20), 20)
                        Else
                            .Serial = VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.DataTag IsNot Nothing Then
                            .DataTag = VBStrToHPStr(Me.DataTag.PadRight(10), 10)
                        Else
                            .DataTag = VBStrToHPStr(Space(10), 10)
                        End If
                        If Me.SiNo IsNot Nothing Then
                            .SiNo = VBStrToHPStr(Me.SiNo.PadRight(4), 4)
                        Else
                            .SiNo = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.Department IsNot Nothing Then
                            .Department = VBStrToHPStr(Me.Department.PadRight(8), 8)
                        Else
                            .Department = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Bldg IsNot Nothing Then
                            .Bldg = VBStrToHPStr(Me.Bldg.PadRight(8), 8)
                        Else
                            .Bldg = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Floor IsNot Nothing Then
                            .Floor = VBStrToHPStr(Me.Floor.PadRight(8), 8)
                        Else
                            .Floor = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Room IsNot Nothing Then
                            .Room = VBStrToHPStr(Me.Room.PadRight(8), 8)
                        Else
                            .Room = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.LocDescriptor IsNot Nothing Then
                            .LocDescriptor = VBStrToHPStr(Me.LocDescriptor.PadRight(30), 30)
                        Else
                            .LocDescriptor = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.GlFund IsNot Nothing Then
                            .GlFund = VBStrToHPStr(Me.GlFund.PadRight(8), 8)
                        Else
                            .GlFund = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlSubfund IsNot Nothing Then
                            .GlSubfund = VBStrToHPStr(Me.GlSubfund.PadRight(8), 8)
                        Else
                            .GlSubfund = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.GlObject IsNot Nothing Then
                            .GlObject = VBStrToHPStr(Me.GlObject.PadRight(8), 8)
                        Else
                            .GlObject = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ProjectLoc IsNot Nothing Then
                            .ProjectLoc = VBStrToHPStr(Me.ProjectLoc.PadRight(8), 8)
                        Else
                            .ProjectLoc = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ProjectSta IsNot Nothing Then
                            .ProjectSta = VBStrToHPStr(Me.ProjectSta.PadRight(8), 8)
                        Else
                            .ProjectSta = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.ProjectFed IsNot Nothing Then
                            .ProjectFed = VBStrToHPStr(Me.ProjectFed.PadRight(8), 8)
                        Else
                            .ProjectFed = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The five amount and quantity values all go through VarToCOMP3, keeping
                        ' the argument pairs of the first layout: 9 and 2 for the amounts, 11 and
                        ' 0 for Quantity.
                        .UnitCost = VarToCOMP3(Me.UnitCost, 9, 2)
                        .Quantity = VarToCOMP3(Me.Quantity, 11, 0)
                        .Salvage = VarToCOMP3(Me.Salvage, 9, 2)
                        .Replace = VarToCOMP3(Me.Replace, 9, 2)
                        .Market = VarToCOMP3(Me.Market, 9, 2)
                        If Me.Model IsNot Nothing Then
                            .Model = VBStrToHPStr(Me.Model.PadRight(10), 10)
                        Else
                            .Model = VBStrToHPStr(Space(10), 10)
                        End If
                        If Me.Color IsNot Nothing Then
                            .Color = VBStrToHPStr(Me.Color.PadRight(8), 8)
                        Else
                            .Color = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.License IsNot Nothing Then
                            .License = VBStrToHPStr(Me.License.PadRight(10), 10)
                        Else
                            .License = VBStrToHPStr(Space(10), 10)
                        End If
                        ' Dates in this layout go through VBDateToCOMP, again with no width
                        ' argument and no null check here.
                        .RegExpireDate = VBDateToCOMP(Me.RegExpireDate)
                        .InsExpireDate = VBDateToCOMP(Me.InsExpireDate)
                        If Me.VehicleNo IsNot Nothing Then
                            .VehicleNo = VBStrToHPStr(Me.VehicleNo.PadRight(10), 10)
                        Else
                            .VehicleNo = VBStrToHPStr(Space(10), 10)
                        End If
                        If Me.Manufacturer IsNot Nothing Then
                            .Manufacturer = VBStrToHPStr(Me.Manufacturer.PadRight(20), 20)
                        Else
                            .Manufacturer = VBStrToHPStr(Space(20), 20)
                        End If
                        .ManuDate = VBDateToCOMP(Me.ManuDate)
                        If Me.ManuPartNo IsNot Nothing Then
                            .ManuPartNo = VBStrToHPStr(Me.ManuPartNo.PadRight(20), 20)
                        Else
                            .ManuPartNo = VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.InsuranceCode IsNot Nothing Then
                            .InsuranceCode = VBStrToHPStr(Me.InsuranceCode.PadRight(4), 4)
                        Else
                            .InsuranceCode = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.AcqReason IsNot Nothing Then
                            .AcqReason = VBStrToHPStr(Me.AcqReason.PadRight(2), 2)
                        Else
                            .AcqReason = VBStrToHPStr(Space(2), 2)
                        End If
                        .DateAcq = VBDateToCOMP(Me.DateAcq)
                        If Me.VendorNo IsNot Nothing Then
                            .VendorNo = VBStrToHPStr(Me.VendorNo.PadRight(6), 6)
                        Else
                            .VendorNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.VendorName IsNot Nothing Then
                            .VendorName = VBStrToHPStr(Me.VendorName.PadRight(30), 30)
                        Else
                            .VendorName = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.WarrantNo IsNot Nothing Then
                            .WarrantNo = VBStrToHPStr(Me.WarrantNo.PadRight(8), 8)
                        Else
                            .WarrantNo = VBStrToHPStr(Space(8), 8)
                        End If
                        .WarrantDate = VBDateToCOMP(Me.WarrantDate)
                        If Me.PoNo IsNot Nothing Then
                            .PoNo = VBStrToHPStr(Me.PoNo.PadRight(6), 6)
                        Else
                            .PoNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.InvoiceNo IsNot Nothing Then
                            .InvoiceNo = VBStrToHPStr(Me.InvoiceNo.PadRight(12), 12)
                        Else
                            .InvoiceNo = VBStrToHPStr(Space(12), 12)
                        End If
                        If Me.Acctclass IsNot Nothing Then
                            ' Acctclass is 40 wide here, against 50 in the QDBI layout.
                            .Acctclass = VBStrToHPStr(Me.Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        .WarrantyDate = VBDateToCOMP(Me.WarrantyDate)
                        ' These counts use VarToCOMP, a different helper from the VarToCOMP3 used
                        ' for amounts, with 4 and 0 as in the first branch.
                        .WarrantyYears = VarToCOMP(Me.WarrantyYears, 4, 0)
                        .WarrantyMonths = VarToCOMP(Me.WarrantyMonths, 4, 0)
                        .WarrantyDays = VarToCOMP(Me.WarrantyDays, 4, 0)
                        If Me.Condition IsNot Nothing Then
                            .Condition = VBStrToHPStr(Me.Condition.PadRight(2), 2)
                        Else
                            .Condition = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.DispReason IsNot Nothing Then
                            .DispReason = VBStrToHPStr(Me.DispReason.PadRight(2), 2)
                        Else
                            .DispReason = VBStrToHPStr(Space(2), 2)
                        End If
                        .DispDate = VBDateToCOMP(Me.DispDate)
                        .DateChgd = VBDateToCOMP(Me.DateChgd)
                        If Me.Status IsNot Nothing Then
                            .Status = VBStrToHPStr(Me.Status.PadRight(2), 2)
                        Else
                            .Status = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.OprId IsNot Nothing Then
                            ' OprId and the audit values below are 4 wide in this layout.
                            .OprId = VBStrToHPStr(Me.OprId.PadRight(4), 4)
                        Else
                            .OprId = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.BcLocn IsNot Nothing Then
                            .BcLocn = VBStrToHPStr(Me.BcLocn.PadRight(8), 8)
                        Else
                            .BcLocn = VBStrToHPStr(Space(8), 8)
                        End If
                        ' InvDi is present only in this layout, just ahead of InvSet; LastInvDi is
                        ' placed the same way ahead of LastInvSet.
                        If Me.InvDi IsNot Nothing Then
                            .InvDi = VBStrToHPStr(Me.InvDi.PadRight(2), 2)
                        Else
                            .InvDi = VBStrToHPStr(Space(2), 2)
                        End If
                        ' InvSet is padded and sized to 6 here, matching LastInvSet.
                        If Me.InvSet IsNot Nothing Then
                            .InvSet = VBStrToHPStr(Me.InvSet.PadRight(6), 6)
                        Else
                            .InvSet = VBStrToHPStr(Space(6), 6)
                        End If
                        .InvAddDate = VBDateToCOMP(Me.InvAddDate)
                        ' The add, update, last and rollback times and the create time all use
                        ' VarToCOMP with 8 and 0.
                        .InvAddTime = VarToCOMP(Me.InvAddTime, 8, 0)
                        If Me.InvAddAudit IsNot Nothing Then
                            .InvAddAudit = VBStrToHPStr(Me.InvAddAudit.PadRight(4), 4)
                        Else
                            .InvAddAudit = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.InvAddMode IsNot Nothing Then
                            .InvAddMode = VBStrToHPStr(Me.InvAddMode.PadRight(2), 2)
                        Else
                            .InvAddMode = VBStrToHPStr(Space(2), 2)
                        End If
                        .InvUpdDate = VBDateToCOMP(Me.InvUpdDate)
                        .InvUpdTime = VarToCOMP(Me.InvUpdTime, 8, 0)
                        If Me.InvUpdAudit IsNot Nothing Then
                            .InvUpdAudit = VBStrToHPStr(Me.InvUpdAudit.PadRight(4), 4)
                        Else
                            .InvUpdAudit = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.InvUpdMode IsNot Nothing Then
                            .InvUpdMode = VBStrToHPStr(Me.InvUpdMode.PadRight(2), 2)
                        Else
                            .InvUpdMode = VBStrToHPStr(Space(2), 2)
                        End If
                        ' LastInvDi, like DiNo and InvDi, has no counterpart in the QDBI branch.
                        If Me.LastInvDi IsNot Nothing Then
                            .LastInvDi = VBStrToHPStr(Me.LastInvDi.PadRight(2), 2)
                        Else
                            .LastInvDi = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.LastInvSet IsNot Nothing Then
                            .LastInvSet = VBStrToHPStr(Me.LastInvSet.PadRight(6), 6)
                        Else
                            .LastInvSet = VBStrToHPStr(Space(6), 6)
                        End If
                        ' LastInvDate uses VBDateToCOMP like the other dates in this branch, and
                        ' its time follows immediately.
                        .LastInvDate = VBDateToCOMP(Me.LastInvDate)
                        .LastInvTime = VarToCOMP(Me.LastInvTime, 8, 0)
                        If Me.LastInvAudit IsNot Nothing Then
                            .LastInvAudit = VBStrToHPStr(Me.LastInvAudit.PadRight(4), 4)
                        Else
                            .LastInvAudit = VBStrToHPStr(Space(4), 4)
                        End If
                        .RollbackDate = VBDateToCOMP(Me.RollbackDate)
                        .RollbackTime = VarToCOMP(Me.RollbackTime, 8, 0)
                        If Me.RollbackAudit IsNot Nothing Then
                            .RollbackAudit = VBStrToHPStr(Me.RollbackAudit.PadRight(4), 4)
                        Else
                            .RollbackAudit = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The create group closes the audit values with the same date, time and
                        ' 4-wide audit pattern.
                        .CreateDate = VBDateToCOMP(Me.CreateDate)
                        .CreateTime = VarToCOMP(Me.CreateTime, 8, 0)
                        If Me.CreateAudit IsNot Nothing Then
                            .CreateAudit = VBStrToHPStr(Me.CreateAudit.PadRight(4), 4)
                        Else
                            .CreateAudit = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.ManuModel IsNot Nothing Then
                            .ManuModel = VBStrToHPStr(Me.ManuModel.PadRight(20), 20)
                        Else
                            .ManuModel = VBStrToHPStr(Space(20), 20)
                        End If
                        ' Rfu50 is the final value of this layout, 50 wide, and appears only here;
                        ' an unset Rfu50 still fills 50 spaces, so the record length does not
                        ' depend on it.
                        If Me.Rfu50 IsNot Nothing Then
                            .Rfu50 = VBStrToHPStr(Me.Rfu50.PadRight(50), 50)
                        Else
                            .Rfu50 = VBStrToHPStr(Space(50), 50)
                        End If

                        ' This branch's result comes from sHPInt's own AsString, read from the
                        ' same instance field the With block just filled.
                        TempString = Me.sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Error handling matches the first branch word for word, so the message text
                    ' alone does not show which layout was being built.
                    MsgBox("Error in public AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Throwing here means TempString is never returned from a failed build.
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>D_FA_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If


            ' Reaching this line means one branch completed without an exception and stored its
            ' layout's string.
            Return TempString
        End Function

    End Structure


End Class
