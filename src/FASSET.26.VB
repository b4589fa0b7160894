Partial Public Class FASSET
    Partial Public Structure FIXED_ASSET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public RefDi As String
        Public IdNo As String
        Public DiNo As String
        Public CaNo As String
        Public TyNo As String
        Public Desc As String
        Public Serial As String
        Public DataTag As String
        Public SiNo As String
        Public Department As String
        Public Bldg As String
        Public Floor As String
        Public Room As String
        Public LocDescriptor As String
        Public GlFund As String
        Public GlSubfund As String
        Public GlObject As String
        Public ProjectLoc As String
        Public ProjectSta As String
        Public ProjectFed As String
        Public UnitCost As Double
        Public Quantity As Double
        Public Salvage As Double
        Public Replace As Double
        Public Market As Double
        Public Model As String
        Public Color As String
        Public License As String
        Public RegExpireDate As Date
        Public InsExpireDate As Date
        Public VehicleNo As String
        Public Manufacturer As String
        Public ManuDate As Date
        Public ManuPartNo As String
        Public InsuranceCode As String
        Public AcqReason As String
        Public DateAcq As Date
        Public VendorNo As String
        Public VendorName As String
        Public WarrantNo As String
        Public WarrantDate As Date
        Public PoNo As String
        Public InvoiceNo As String
        Public Acctclass As String
        Public WarrantyDate As Date
        Public WarrantyYears As Integer
        Public WarrantyMonths As Integer
        Public WarrantyDays As Integer
        Public Condition As String
        Public DispReason As String
        Public DispDate As Date
        Public DateChgd As Date
        Public Status As String
        Public OprId As String
        Public BcLocn As String
        Public InvDi As String
        Public InvSet As String
        Public InvAddDate As Date
        Public InvAddTime As Integer
        Public InvAddAudit As String
        Public InvAddMode As String
        Public InvUpdDate As Date
        Public InvUpdTime As Integer
        Public InvUpdAudit As String
        Public InvUpdMode As String
        Public LastInvDi As String
        Public LastInvSet As String
        Public LastInvDate As Date
        Public LastInvTime As Integer
        Public LastInvAudit As String
        Public RollbackDate As Date
        Public RollbackTime As Integer
        Public RollbackAudit As String
        Public ManuModel As String
        Public Rfu50 As String
        Public Function FromString(str As String, DataFormatString As String) As FIXED_ASSET
            Try
                Dim temp As New FIXED_ASSET(Nothing)
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    With sQDBIInt
                        sQDBIInt = .FromString(str)
                        temp.RefDi = TELTANORNetBase.QSSHPNET.DeflateString(.RefDi, 2, "0", True)
                        temp.IdNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.IdNo)
                        temp.DiNo = TELTANORNetBase.QSSHPNET.DeflateString(.RefDi, 2, "0", True)
                        temp.CaNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.CaNo)
                        temp.TyNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.TyNo)
                        temp.Desc = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Desc)
                        temp.Serial = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Serial)
                        temp.DataTag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.DataTag)
                        temp.SiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.SiNo)
                        temp.Department = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Department)
                        temp.Bldg = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Bldg)
                        temp.Floor = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Floor)
                        temp.Room = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Room)
                        temp.LocDescriptor = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LocDescriptor)
                        temp.GlFund = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.GlFund)
                        temp.GlSubfund = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.GlSubfund)
                        temp.GlObject = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.GlObject)
                        temp.ProjectLoc = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ProjectLoc)
                        temp.ProjectSta = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ProjectSta)
                        temp.ProjectFed = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ProjectFed)
                        temp.UnitCost = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.UnitCost, 2)
                        temp.Quantity = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.Quantity, 0)
                        temp.Salvage = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Salvage, 2)
                        temp.Replace = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Replace, 2)
                        temp.Market = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(.Market, 2)
                        temp.Model = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Model)
                        temp.Color = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Color)
                        temp.License = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.License)
                        temp.RegExpireDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.RegExpireDate)
                        temp.InsExpireDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.InsExpireDate)
                        temp.VehicleNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.VehicleNo)
                        temp.Manufacturer = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Manufacturer)
                        temp.ManuDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.ManuDate)
                        temp.ManuPartNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ManuPartNo)
                        temp.InsuranceCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InsuranceCode)
                        temp.AcqReason = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.AcqReason)
                        temp.DateAcq = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.DateAcq)
                        temp.VendorNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.VendorNo)
                        temp.VendorName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.VendorName)
                        temp.WarrantNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.WarrantNo)
                        temp.WarrantDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.WarrantDate)
                        temp.PoNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.PoNo)
                        temp.InvoiceNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvoiceNo)
                        temp.Acctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Acctclass)
                        temp.WarrantyDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.WarrantyDate)
                        temp.WarrantyYears = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.WarrantyYears, 0)
                        temp.WarrantyMonths = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.WarrantyMonths, 0)
                        temp.WarrantyDays = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.WarrantyDays, 0)
                        temp.Condition = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Condition)
                        temp.DispReason = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.DispReason)
                        temp.DispDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.DispDate)
                        temp.DateChgd = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.DateChgd)
                        temp.Status = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Status)
                        temp.OprId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.OprId)
                        temp.BcLocn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.BcLocn)
                        temp.InvDi = TELTANORNetBase.QSSHPNET.DeflateString(.RefDi, 2, "0", True)
                        temp.InvSet = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvSet)
                        temp.InvAddDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.InvAddDate)
                        temp.InvAddTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.InvAddTime, 0)
                        temp.InvAddAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvAddAudit)
                        temp.InvAddMode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvAddMode)
                        temp.InvUpdDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.InvUpdDate)
                        temp.InvUpdTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.InvUpdTime, 0)
                        temp.InvUpdAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvUpdAudit)
                        temp.InvUpdMode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvUpdMode)
                        temp.LastInvDi = TELTANORNetBase.QSSHPNET.DeflateString(.RefDi, 2, "0", True)
                        temp.LastInvSet = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LastInvSet)
                        temp.LastInvDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.LastInvDate)
                        temp.LastInvTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.LastInvTime, 0)
                        temp.LastInvAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LastInvAudit)
                        temp.RollbackDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(.RollbackDate)
                        temp.RollbackTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(.RollbackTime, 0)
                        temp.RollbackAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.RollbackAudit)
                        temp.ManuModel = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ManuModel)
                    End With
                Else
                    With sHPInt
                        sHPInt = .FromString(str)
                        temp.RefDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.RefDi)
                        temp.IdNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.IdNo)
                        temp.DiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.DiNo)
                        temp.CaNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.CaNo)
                        temp.TyNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.TyNo)
                        temp.Desc = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Desc)
                        temp.Serial = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Serial)
                        temp.DataTag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.DataTag)
                        temp.SiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.SiNo)
                        temp.Department = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Department)
                        temp.Bldg = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Bldg)
                        temp.Floor = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Floor)
                        temp.Room = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Room)
                        temp.LocDescriptor = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LocDescriptor)
                        temp.GlFund = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.GlFund)
                        temp.GlSubfund = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.GlSubfund)
                        temp.GlObject = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.GlObject)
                        temp.ProjectLoc = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ProjectLoc)
                        temp.ProjectSta = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ProjectSta)
                        temp.ProjectFed = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ProjectFed)
                        temp.UnitCost = TELTANORNetBase.QSSHPNET.COMP3ToVar(.UnitCost, 9, 2)
                        temp.Quantity = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Quantity, 11, 0)
                        temp.Salvage = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Salvage, 9, 2)
                        temp.Replace = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Replace, 9, 2)
                        temp.Market = TELTANORNetBase.QSSHPNET.COMP3ToVar(.Market, 9, 2)
                        temp.Model = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Model)
                        temp.Color = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Color)
                        temp.License = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.License)
                        temp.RegExpireDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.RegExpireDate)
                        temp.InsExpireDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.InsExpireDate)
                        temp.VehicleNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.VehicleNo)
                        temp.Manufacturer = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Manufacturer)
                        temp.ManuDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.ManuDate)
                        temp.ManuPartNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ManuPartNo)
                        temp.InsuranceCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InsuranceCode)
                        temp.AcqReason = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.AcqReason)
                        temp.DateAcq = TELTANORNetBase.QSSHPNET.COMPToVBDate(.DateAcq)
                        temp.VendorNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.VendorNo)
                        temp.VendorName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.VendorName)
                        temp.WarrantNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.WarrantNo)
                        temp.WarrantDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.WarrantDate)
                        temp.PoNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.PoNo)
                        temp.InvoiceNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvoiceNo)
                        temp.Acctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Acctclass)
                        temp.WarrantyDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.WarrantyDate)
                        temp.WarrantyYears = TELTANORNetBase.QSSHPNET.COMPToVar(.WarrantyYears, 0)
                        temp.WarrantyMonths = TELTANORNetBase.QSSHPNET.COMPToVar(.WarrantyMonths, 0)
                        temp.WarrantyDays = TELTANORNetBase.QSSHPNET.COMPToVar(.WarrantyDays, 0)
                        temp.Condition = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Condition)
                        temp.DispReason = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.DispReason)
                        temp.DispDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.DispDate)
                        temp.DateChgd = TELTANORNetBase.QSSHPNET.COMPToVBDate(.DateChgd)
                        temp.Status = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Status)
                        temp.OprId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.OprId)
                        temp.BcLocn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.BcLocn)
                        temp.InvDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvDi)
                        temp.InvSet = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvSet)
                        temp.InvAddDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.InvAddDate)
                        temp.InvAddTime = TELTANORNetBase.QSSHPNET.COMPToVar(.InvAddTime, 0)
                        temp.InvAddAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvAddAudit)
                        temp.InvAddMode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvAddMode)
                        temp.InvUpdDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.InvUpdDate)
                        temp.InvUpdTime = TELTANORNetBase.QSSHPNET.COMPToVar(.InvUpdTime, 0)
                        temp.InvUpdAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvUpdAudit)
                        temp.InvUpdMode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.InvUpdMode)
                        temp.LastInvDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LastInvDi)
                        temp.LastInvSet = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LastInvSet)
                        temp.LastInvDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.LastInvDate)
                        temp.LastInvTime = TELTANORNetBase.QSSHPNET.COMPToVar(.LastInvTime, 0)
                        temp.LastInvAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.LastInvAudit)
                        temp.RollbackDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(.RollbackDate)
                        temp.RollbackTime = TELTANORNetBase.QSSHPNET.COMPToVar(.RollbackTime, 0)
                        temp.RollbackAudit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.RollbackAudit)
                        temp.ManuModel = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.ManuModel)
                        temp.Rfu50 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(.Rfu50)
                    End With
                End If
                Return temp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>FIXED_ASSET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>FIXED_ASSET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
