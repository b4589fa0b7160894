' Turns one raw record string into a new W2REC13 record, picking one of two source layouts from a
' format name. The name is trimmed and upper-cased, so "QDBI" in any case goes to the QDBI layout
' and every other value goes to the default layout. Either way the string is first parsed into a
' layout member (sQDBIInt or sHPInt), and then each parsed field is copied into a fresh record
' through shared QSSHPNET helpers: text through HPStrToVBStr, whole numbers through
' HPUnsignedNumToVar, one date through HPUnsignedNumToVBDate, and money amounts through
' QDBISignedNumToVar and then CDbl. Any failure shows a message box and is rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.CustomQueries
Imports LorroZo.CustomReports
Imports LorroZo.Databases.TELTANORSharedQueries
Imports System.Data.SqlClient
Partial Public Class PERPAY

#Region "Structures"


#Region "W2 input and storage"

#Region "Manual entry formatting"

        Partial Structure W2REC13
        Implements IMasterfileRetriever

#Region "Class functions for W2REC13"
        ''' <summary>
        ''' Builds and returns a new record and does not fill the instance it is called on, so
        ''' callers must use the return value, as in rec = rec.FromString(line, "QDBI"), the same
        ''' pattern this method applies to sQDBIInt and sHPInt. The only state it changes outside
        ''' its locals is the layout member of the branch it takes, which is replaced by the freshly
        ''' parsed value. str holds the raw record text and DataFormatString only chooses which
        ''' layout reads it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC13
            ' Fields that the chosen branch never assigns keep whatever this constructor gives
            ' them. For example, the QDBI branch never sets Filler. The RfuAmt assignments further
            ' down index into the array this record already holds, so that array must exist with
            ' at least six slots before any copying starts.
            Dim x_r As New W2REC13(Nothing)
            ' Normalizing here makes the match ignore case and outer spaces: " qdbi " becomes
            ' "QDBI" and takes the first branch. "Q DBI" keeps its inner space and falls to Case
            ' Else. An empty or Nothing format also never equals "QDBI", so it takes the default
            ' layout instead of failing.
            Dim TempString As String = Trim(UCase(DataFormatString))
            ' One Try covers the parse and every field conversion. A single bad field therefore
            ' abandons the whole record, and the caller never receives a partly filled result.
            Try
                Select Case TempString
                    ' This is the only format name with its own layout. Adding another format
                    ' means adding another Case with its own parse and field copies.
                    Case "QDBI"
                        ' The parse has to happen before any of the copies below, because they all
                        ' read from the refreshed sQDBIInt. The member is assigned rather than
                        ' declared locally, so the parsed layout stays available after this call
                        ' returns, and the next QDBI call overwrites it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout DiNo goes through DeflateString with the arguments 2, "0"
                        ' and True, while the default layout passes DiNo through HPStrToVBStr
                        ' unchanged. The same DiNo source text can therefore yield different
                        ' strings depending on the format name, so code that compares DiNo across
                        ' formats must allow for this.
                        x_r.DiNo = QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        ' Ssn is read as an unsigned number with the argument 0, the same
                        ' treatment ExtrefNo gets below. This layout has no Filler field, so Ssn
                        ' is the first numeric field copied here.
                        x_r.Ssn = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.Ssn), 0)
                        ' Most text fields in both branches pass through HPStrToVBStr alone.
                        ' Anything special about how the text is cleaned or padded lives in that
                        ' helper, not in this method.
                        x_r.EmpType = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.EmpType))
                        x_r.ExtrefNo = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.ExtrefNo), 0)
                        ' TaxYear stays text here rather than becoming a number, and so does
                        ' BirthYear further down. Code that compares years must convert them
                        ' itself.
                        x_r.TaxYear = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.TaxYear))
                        ' DateChanged is the only field built with HPUnsignedNumToVBDate. Any
                        ' exception that helper raises on malformed input lands in the Catch below
                        ' and discards the whole record.
                        x_r.DateChanged = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateChanged))
                        ' The name parts are copied one by one and never joined. Building a
                        ' display name is left to callers, which must also handle an empty Mi or
                        ' Suffix.
                        x_r.LastName = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.LastName))
                        x_r.FirstName = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.FirstName))
                        x_r.Mi = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Mi))
                        x_r.Suffix = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Suffix))
                        ' Street, City and State are plain text copies. No validation of state
                        ' codes happens here, so whatever text the layout holds is what the record
                        ' gets.
                        x_r.Street = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Street))
                        x_r.City = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.City))
                        x_r.State = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.State))
                        ' ZipCode, ZipDash and ZipExt stay three separate fields. This method
                        ' never joins them, so a caller printing a full zip must combine them and
                        ' decide what to do when ZipExt is empty.
                        x_r.ZipCode = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ZipCode))
                        x_r.ZipDash = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ZipDash))
                        x_r.ZipExt = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ZipExt))
                        ' PcNo through EmpInfoRfu are independent text copies. They can be
                        ' reordered freely because none of them reads another's result.
                        x_r.PcNo = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PcNo))
                        x_r.RetSystem = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RetSystem))
                        x_r.PayLoc = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PayLoc))
                        x_r.PayLoc2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PayLoc2))
                        x_r.BirthYear = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.BirthYear))
                        x_r.ExemSit = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ExemSit))
                        x_r.EmpInfoRfu = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.EmpInfoRfu))
                        ' ControlDi goes through the same DeflateString call with the same
                        ' arguments as DiNo above, so the two stay in the same form within a QDBI
                        ' record.
                        x_r.ControlDi = _
                           QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.ControlDi), 2, "0", True)
                        x_r.ControlSeq = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ControlSeq))
                        x_r.StateCode = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StateCode))
                        ' HandEnteredFlag through FlagRfu are kept as text and not turned into
                        ' Booleans. Any test of a flag must compare its string value, and both
                        ' branches set the same flags the same way.
                        x_r.HandEnteredFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.HandEnteredFlag))
                        x_r.RetFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RetFlag))
                        x_r.SsnFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SsnFlag))
                        x_r.W23pSlFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.W23pSlFlag))
                        x_r.RetplanFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RetplanFlag))
                        x_r.StatEmployee = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StatEmployee))
                        x_r.RecordSource = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RecordSource))
                        ' StateGrossIsValid is copied on its own. Nothing here checks it against
                        ' the StateGross amount set further down, so the two can disagree if the
                        ' source text does.
                        x_r.StateGrossIsValid = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StateGrossIsValid))
                        x_r.SuffixIsValid = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SuffixIsValid))
                        x_r.SuppressW2Print = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SuppressW2Print))
                        x_r.FlagRfu = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.FlagRfu))
                        ' Each money amount from FedGross onward goes through QDBISignedNumToVar
                        ' with the argument 2 and then CDbl. Under Option Strict Off, CDbl turns a
                        ' Nothing result into 0, and text it can't parse raises
                        ' InvalidCastException, which the Catch turns into an
                        ' ApplicationException.
                        x_r.FedGross = _
                           New Double()
                        x_r.FedGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FedGross), 2))
                        x_r.FicaGross = _
                           New Double()
                        x_r.FicaGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FicaGross), 2))
                        x_r.Fica = _
                           New Double()
                        ' Fica and the Medicare pair just below each have their own source field.
                        ' This method derives no amount from another, for example Fica from
                        ' FicaGross.
                        x_r.Fica = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Fica), 2))
                        x_r.MedicareGross = _
                           New Double()
                        x_r.MedicareGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.MedicareGross), 2))
                        x_r.Medicare = _
                           New Double()
                        x_r.Medicare = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Medicare), 2))
                        x_r.Fit = _
                           New Double()
                        ' Fit, Sit, Sdi and Eic are copied as given. A negative source amount
                        ' stays negative, because the signed helper is used for every amount.
                        x_r.Fit = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Fit), 2))
                        x_r.Sit = _
                           New Double()
                        x_r.Sit = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Sit), 2))
                        x_r.Sdi = _
                           New Double()
                        x_r.Sdi = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Sdi), 2))
                        x_r.Eic = _
                           New Double()
                        x_r.Eic = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Eic), 2))
                        x_r.CarAmount = _
                           New Double()
                        x_r.CarAmount = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CarAmount), 2))
                        x_r.FringeOther = _
                           New Double()
                        x_r.FringeOther = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FringeOther), 2))
                        x_r.NtxGross = _
                           New Double()
                        ' NtxGross is read directly from the layout and not computed from the
                        ' other non-taxable amounts. A record can therefore hold totals that don't
                        ' add up, exactly as the source text has them.
                        x_r.NtxGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.NtxGross), 2))
                        x_r.Gli = _
                           New Double()
                        x_r.Gli = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Gli), 2))
                        x_r.Sui = _
                           New Double()
                        x_r.Sui = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Sui), 2))
                        x_r.NqpNon457 = _
                           New Double()
                        x_r.NqpNon457 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.NqpNon457), 2))
                        x_r.Nqp457 = _
                           New Double()
                        x_r.Nqp457 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Nqp457), 2))
                        x_r.Eme = _
                           New Double()
                        x_r.Eme = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Eme), 2))
                        x_r.StateGross = _
                           New Double()
                        ' StateGross uses the same signed conversion as the federal amounts. Its
                        ' validity flag was already copied as text above.
                        x_r.StateGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.StateGross), 2))
                        x_r.RetAddBack = _
                           New Double()
                        x_r.RetAddBack = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RetAddBack), 2))
                        x_r.DepCare = _
                           New Double()
                        x_r.DepCare = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.DepCare), 2))
                        x_r.LocalGross1 = _
                           New Double()
                        ' The local-tax pairs are read before their codes LocalCode1 and
                        ' LocalCode2, yet each assignment is independent, so this order has no
                        ' effect on the result.
                        x_r.LocalGross1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalGross1), 2))
                        x_r.LocalTax1 = _
                           New Double()
                        x_r.LocalTax1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalTax1), 2))
                        x_r.LocalGross2 = _
                           New Double()
                        x_r.LocalGross2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalGross2), 2))
                        x_r.LocalTax2 = _
                           New Double()
                        x_r.LocalTax2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalTax2), 2))
                        ' LocalCode1 and LocalCode2 stay text between the amount groups. A missing
                        ' code simply becomes whatever HPStrToVBStr returns for empty input.
                        x_r.LocalCode1 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.LocalCode1))
                        x_r.LocalCode2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.LocalCode2))
                        ' DcCode is followed by its two amounts, DcEmpe and DcEmpr. The three
                        ' AddDc groups below repeat this shape as code, Empe and Empr, numbered 1
                        ' to 3.
                        x_r.DcCode = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.DcCode))
                        x_r.DcEmpe = _
                           New Double()
                        x_r.DcEmpe = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.DcEmpe), 2))
                        x_r.DcEmpr = _
                           New Double()
                        x_r.DcEmpr = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.DcEmpr), 2))
                        ' In the first additional group, the numeric suffix of the source member
                        ' matches the record field, so AddDcEmpe1 feeds AddDcEmpe1. No index shift
                        ' happens here, unlike RfuAmt.
                        x_r.AddDcCode1 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddDcCode1))
                        x_r.AddDcEmpe1 = _
                           New Double()
                        x_r.AddDcEmpe1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpe1), 2))
                        x_r.AddDcEmpr1 = _
                           New Double()
                        x_r.AddDcEmpr1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpr1), 2))
                        x_r.AddDcCode2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddDcCode2))
                        x_r.AddDcEmpe2 = _
                           New Double()
                        x_r.AddDcEmpe2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpe2), 2))
                        x_r.AddDcEmpr2 = _
                           New Double()
                        x_r.AddDcEmpr2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpr2), 2))
                        x_r.AddDcCode3 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddDcCode3))
                        x_r.AddDcEmpe3 = _
                           New Double()
                        x_r.AddDcEmpe3 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpe3), 2))
                        x_r.AddDcEmpr3 = _
                           New Double()
                        x_r.AddDcEmpr3 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpr3), 2))
                        ' SickPay and the three Ret Ts amounts that follow are plain signed
                        ' conversions, each independent of the others.
                        x_r.SickPay = _
                           New Double()
                        x_r.SickPay = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.SickPay), 2))
                        x_r.Ret1Ts = _
                           New Double()
                        x_r.Ret1Ts = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Ret1Ts), 2))
                        x_r.Ret2Ts = _
                           New Double()
                        x_r.Ret2Ts = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Ret2Ts), 2))
                        x_r.Ret3Ts = _
                           New Double()
                        x_r.Ret3Ts = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Ret3Ts), 2))
                        x_r.Section125 = _
                           New Double()
                        x_r.Section125 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Section125), 2))
                        x_r.OtherNtx = _
                           New Double()
                        x_r.OtherNtx = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.OtherNtx), 2))
                        x_r.UncollOasdi = _
                           New Double()
                        x_r.UncollOasdi = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.UncollOasdi), 2))
                        x_r.UncollMedi = _
                           New Double()
                        x_r.UncollMedi = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.UncollMedi), 2))
                        ' CityCode1 and CityCode2 are copied before their gross and tax amounts.
                        ' Each code and its pair share the same suffix, so CityCode2 goes with
                        ' CityGross2 and CityTax2.
                        x_r.CityCode1 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.CityCode1))
                        x_r.CityCode2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.CityCode2))
                        x_r.CityGross1 = _
                           New Double()
                        x_r.CityGross1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityGross1), 2))
                        x_r.CityTax1 = _
                           New Double()
                        x_r.CityTax1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityTax1), 2))
                        x_r.CityGross2 = _
                           New Double()
                        x_r.CityGross2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityGross2), 2))
                        x_r.CityTax2 = _
                           New Double()
                        x_r.CityTax2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityTax2), 2))
                        x_r.FitAddbackGross = _
                           New Double()
                        ' FitAddbackGross and SitAddbackGross are stored as read. No add-back is
                        ' applied to FedGross or StateGross here, so any such arithmetic belongs
                        ' to callers.
                        x_r.FitAddbackGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FitAddbackGross), 2))
                        x_r.EmployerHsa = _
                           New Double()
                        x_r.EmployerHsa = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerHsa), 2))
                        x_r.SitAddbackGross = _
                           New Double()
                        x_r.SitAddbackGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.SitAddbackGross), 2))
                        ' The three Roth amounts and the employer benefit amounts below all use
                        ' the same signed conversion. Adding a new amount field to the layout
                        ' means adding one more pair of lines like these in both branches.
                        x_r.Roth401k = _
                           New Double()
                        x_r.Roth401k = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Roth401k), 2))
                        x_r.Roth403b = _
                           New Double()
                        x_r.Roth403b = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Roth403b), 2))
                        x_r.EmployerMsa = _
                           New Double()
                        x_r.EmployerMsa = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerMsa), 2))
                        x_r.Seber = _
                           New Double()
                        x_r.Seber = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Seber), 2))
                        x_r.AdoptionBen = _
                           New Double()
                        x_r.AdoptionBen = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AdoptionBen), 2))
                        x_r.HireExemWages = _
                           New Double()
                        x_r.HireExemWages = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.HireExemWages), 2))
                        x_r.EmployerHealth = _
                           New Double()
                        x_r.EmployerHealth = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerHealth), 2))
                        x_r.Roth457b = _
                           New Double()
                        x_r.Roth457b = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Roth457b), 2))
                        x_r.EmployerHealthAdj = _
                           New Double()
                        x_r.EmployerHealthAdj = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerHealthAdj), 2))
                        ' The source members are numbered 1 to 6, but the record array is indexed
                        ' from zero, so each member shifts down by one. For example, RfuAmt_4
                        ' lands in RfuAmt(3), and RfuAmt_6 in RfuAmt(5). A record array with fewer
                        ' than six slots throws here and the whole record is lost through the
                        ' Catch.
                        x_r.RfuAmt(0) = _
                           New Double()
                        x_r.RfuAmt(0) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_1), 2))
                        x_r.RfuAmt(1) = _
                           New Double()
                        x_r.RfuAmt(1) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_2), 2))
                        x_r.RfuAmt(2) = _
                           New Double()
                        x_r.RfuAmt(2) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_3), 2))
                        x_r.RfuAmt(3) = _
                           New Double()
                        x_r.RfuAmt(3) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_4), 2))
                        x_r.RfuAmt(4) = _
                           New Double()
                        x_r.RfuAmt(4) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_5), 2))
                        x_r.RfuAmt(5) = _
                           New Double()
                        x_r.RfuAmt(5) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_6), 2))
                        ' Rfu is the last field copied in this branch. After it, control leaves
                        ' the Select and reaches the Return.
                        x_r.Rfu = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Rfu))
                    ' Every other format name lands here, including misspellings such as "QDB", an
                    ' empty string and Nothing. A wrong format name therefore silently parses with
                    ' the default layout instead of raising an error.
                    Case Else
                        ' As in the QDBI branch, the parse comes first and replaces the sHPInt
                        ' member. The field copies below read only from this refreshed value, and
                        ' sQDBIInt is left as it was.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout DiNo is plain text through HPStrToVBStr, with no
                        ' DeflateString step. A DiNo from this branch may therefore differ in form
                        ' from one parsed as QDBI.
                        x_r.DiNo = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.DiNo))
                        ' Filler is set only in this branch, as an unsigned number with the
                        ' argument 0. A QDBI record keeps the constructor's Filler instead.
                        x_r.Filler = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.Filler), 0)
                        x_r.Ssn = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.Ssn), 0)
                        x_r.EmpType = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.EmpType))
                        x_r.ExtrefNo = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.ExtrefNo), 0)
                        x_r.TaxYear = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.TaxYear))
                        ' DateChanged again uses HPUnsignedNumToVBDate, so both layouts produce
                        ' the same date type for this field.
                        x_r.DateChanged = _
                           QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(CStr(sHPInt.DateChanged))
                        x_r.LastName = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.LastName))
                        x_r.FirstName = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.FirstName))
                        x_r.Mi = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.Mi))
                        x_r.Suffix = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.Suffix))
                        x_r.Street = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.Street))
                        x_r.City = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.City))
                        x_r.State = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.State))
                        x_r.ZipCode = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.ZipCode))
                        x_r.ZipDash = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.ZipDash))
                        x_r.ZipExt = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.ZipExt))
                        x_r.PcNo = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PcNo))
                        x_r.RetSystem = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.RetSystem))
                        x_r.PayLoc = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PayLoc))
                        x_r.PayLoc2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.PayLoc2))
                        x_r.BirthYear = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.BirthYear))
                        x_r.ExemSit = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.ExemSit))
                        x_r.EmpInfoRfu = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.EmpInfoRfu))
                        ' ControlDi follows DiNo's treatment in this branch: plain HPStrToVBStr
                        ' instead of DeflateString, so the two keep matching forms within a
                        ' record.
                        x_r.ControlDi = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.ControlDi))
                        x_r.ControlSeq = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.ControlSeq))
                        x_r.StateCode = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.StateCode))
                        ' The flag block mirrors the QDBI branch field for field. A new flag must
                        ' be added to both branches, or records of one format will keep the
                        ' constructor's value for it.
                        x_r.HandEnteredFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.HandEnteredFlag))
                        x_r.RetFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.RetFlag))
                        x_r.SsnFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.SsnFlag))
                        x_r.W23pSlFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.W23pSlFlag))
                        x_r.RetplanFlag = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.RetplanFlag))
                        x_r.StatEmployee = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.StatEmployee))
                        x_r.RecordSource = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.RecordSource))
                        x_r.StateGrossIsValid = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.StateGrossIsValid))
                        x_r.SuffixIsValid = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.SuffixIsValid))
                        x_r.SuppressW2Print = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.SuppressW2Print))
                        x_r.FlagRfu = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.FlagRfu))
                        ' Amounts in this layout also go through QDBISignedNumToVar with the
                        ' argument 2. Signed-amount conversion is therefore identical for both
                        ' formats, and only how the string is split into fields differs.
                        x_r.FedGross = _
                           New Double()
                        x_r.FedGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FedGross), 2))
                        x_r.FicaGross = _
                           New Double()
                        x_r.FicaGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FicaGross), 2))
                        x_r.Fica = _
                           New Double()
                        x_r.Fica = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Fica), 2))
                        x_r.MedicareGross = _
                           New Double()
                        x_r.MedicareGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.MedicareGross), 2))
                        x_r.Medicare = _
                           New Double()
                        x_r.Medicare = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Medicare), 2))
                        x_r.Fit = _
                           New Double()
                        x_r.Fit = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Fit), 2))
                        x_r.Sit = _
                           New Double()
                        x_r.Sit = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Sit), 2))
                        x_r.Sdi = _
                           New Double()
                        x_r.Sdi = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Sdi), 2))
                        x_r.Eic = _
                           New Double()
                        x_r.Eic = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Eic), 2))
                        x_r.CarAmount = _
                           New Double()
                        x_r.CarAmount = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CarAmount), 2))
                        x_r.FringeOther = _
                           New Double()
                        x_r.FringeOther = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FringeOther), 2))
                        x_r.NtxGross = _
                           New Double()
                        x_r.NtxGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.NtxGross), 2))
                        x_r.Gli = _
                           New Double()
                        x_r.Gli = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Gli), 2))
                        x_r.Sui = _
                           New Double()
                        x_r.Sui = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Sui), 2))
                        x_r.NqpNon457 = _
                           New Double()
                        x_r.NqpNon457 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.NqpNon457), 2))
                        x_r.Nqp457 = _
                           New Double()
                        x_r.Nqp457 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Nqp457), 2))
                        x_r.Eme = _
                           New Double()
                        x_r.Eme = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Eme), 2))
                        x_r.StateGross = _
                           New Double()
                        ' StateGross is converted the same way as in the QDBI branch, so totals
                        ' from either format can be summed directly.
                        x_r.StateGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.StateGross), 2))
                        x_r.RetAddBack = _
                           New Double()
                        x_r.RetAddBack = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RetAddBack), 2))
                        x_r.DepCare = _
                           New Double()
                        x_r.DepCare = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.DepCare), 2))
                        x_r.LocalGross1 = _
                           New Double()
                        x_r.LocalGross1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalGross1), 2))
                        x_r.LocalTax1 = _
                           New Double()
                        x_r.LocalTax1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalTax1), 2))
                        x_r.LocalGross2 = _
                           New Double()
                        x_r.LocalGross2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalGross2), 2))
                        x_r.LocalTax2 = _
                           New Double()
                        x_r.LocalTax2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalTax2), 2))
                        ' LocalCode1, LocalCode2 and DcCode remain text, matching the QDBI branch.
                        ' This keeps the two formats interchangeable for callers.
                        x_r.LocalCode1 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.LocalCode1))
                        x_r.LocalCode2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.LocalCode2))
                        x_r.DcCode = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.DcCode))
                        x_r.DcEmpe = _
                           New Double()
                        x_r.DcEmpe = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.DcEmpe), 2))
                        x_r.DcEmpr = _
                           New Double()
                        x_r.DcEmpr = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.DcEmpr), 2))
                        x_r.AddDcCode1 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddDcCode1))
                        x_r.AddDcEmpe1 = _
                           New Double()
                        x_r.AddDcEmpe1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpe1), 2))
                        x_r.AddDcEmpr1 = _
                           New Double()
                        x_r.AddDcEmpr1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpr1), 2))
                        x_r.AddDcCode2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddDcCode2))
                        x_r.AddDcEmpe2 = _
                           New Double()
                        x_r.AddDcEmpe2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpe2), 2))
                        x_r.AddDcEmpr2 = _
                           New Double()
                        x_r.AddDcEmpr2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpr2), 2))
                        x_r.AddDcCode3 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddDcCode3))
                        x_r.AddDcEmpe3 = _
                           New Double()
                        x_r.AddDcEmpe3 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpe3), 2))
                        x_r.AddDcEmpr3 = _
                           New Double()
                        x_r.AddDcEmpr3 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpr3), 2))
                        x_r.SickPay = _
                           New Double()
                        x_r.SickPay = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.SickPay), 2))
                        x_r.Ret1Ts = _
                           New Double()
                        x_r.Ret1Ts = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Ret1Ts), 2))
                        x_r.Ret2Ts = _
                           New Double()
                        x_r.Ret2Ts = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Ret2Ts), 2))
                        x_r.Ret3Ts = _
                           New Double()
                        x_r.Ret3Ts = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Ret3Ts), 2))
                        x_r.Section125 = _
                           New Double()
                        x_r.Section125 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Section125), 2))
                        x_r.OtherNtx = _
                           New Double()
                        x_r.OtherNtx = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.OtherNtx), 2))
                        x_r.UncollOasdi = _
                           New Double()
                        x_r.UncollOasdi = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.UncollOasdi), 2))
                        x_r.UncollMedi = _
                           New Double()
                        x_r.UncollMedi = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.UncollMedi), 2))
                        ' City codes and their gross and tax pairs keep the same suffix pairing as
                        ' in the QDBI branch.
                        x_r.CityCode1 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.CityCode1))
                        x_r.CityCode2 = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.CityCode2))
                        x_r.CityGross1 = _
                           New Double()
                        x_r.CityGross1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityGross1), 2))
                        x_r.CityTax1 = _
                           New Double()
                        x_r.CityTax1 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityTax1), 2))
                        x_r.CityGross2 = _
                           New Double()
                        x_r.CityGross2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityGross2), 2))
                        x_r.CityTax2 = _
                           New Double()
                        x_r.CityTax2 = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityTax2), 2))
                        x_r.FitAddbackGross = _
                           New Double()
                        ' The add-back and employer amounts that follow are independent copies in
                        ' the same order as the first branch, which makes the two branches easy to
                        ' compare line by line.
                        x_r.FitAddbackGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FitAddbackGross), 2))
                        x_r.EmployerHsa = _
                           New Double()
                        x_r.EmployerHsa = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerHsa), 2))
                        x_r.SitAddbackGross = _
                           New Double()
                        x_r.SitAddbackGross = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.SitAddbackGross), 2))
                        x_r.Roth401k = _
                           New Double()
                        x_r.Roth401k = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Roth401k), 2))
                        x_r.Roth403b = _
                           New Double()
                        x_r.Roth403b = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Roth403b), 2))
                        x_r.EmployerMsa = _
                           New Double()
                        x_r.EmployerMsa = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerMsa), 2))
                        x_r.Seber = _
                           New Double()
                        x_r.Seber = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Seber), 2))
                        x_r.AdoptionBen = _
                           New Double()
                        x_r.AdoptionBen = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AdoptionBen), 2))
                        x_r.HireExemWages = _
                           New Double()
                        x_r.HireExemWages = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.HireExemWages), 2))
                        x_r.EmployerHealth = _
                           New Double()
                        x_r.EmployerHealth = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerHealth), 2))
                        x_r.Roth457b = _
                           New Double()
                        x_r.Roth457b = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Roth457b), 2))
                        x_r.EmployerHealthAdj = _
                           New Double()
                        x_r.EmployerHealthAdj = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerHealthAdj), 2))
                        ' The same 1-to-0 index shift applies here: RfuAmt_1 goes to RfuAmt(0),
                        ' and RfuAmt_6 to RfuAmt(5).
                        x_r.RfuAmt(0) = _
                           New Double()
                        x_r.RfuAmt(0) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_1), 2))
                        x_r.RfuAmt(1) = _
                           New Double()
                        x_r.RfuAmt(1) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_2), 2))
                        x_r.RfuAmt(2) = _
                           New Double()
                        x_r.RfuAmt(2) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_3), 2))
                        x_r.RfuAmt(3) = _
                           New Double()
                        x_r.RfuAmt(3) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_4), 2))
                        x_r.RfuAmt(4) = _
                           New Double()
                        x_r.RfuAmt(4) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_5), 2))
                        x_r.RfuAmt(5) = _
                           New Double()
                        x_r.RfuAmt(5) = CDbl(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_6), 2))
                        ' Rfu closes this branch as it does the QDBI branch. Both branches then
                        ' share the single Return below.
                        x_r.Rfu = _
                           QSSNETBase.QSSHPNET.HPStrToVBStr(CStr(sHPInt.Rfu))
                End Select
                ' Reached only when every conversion in the chosen branch has succeeded, so a
                ' returned record has every field its branch assigns.
                Return x_r
            Catch x_ex As Exception
                ' The dialog is modal and holds the calling thread until it is dismissed. It shows
                ' the original message and stack trace before the exception is rethrown.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC13.  message>" + x_ex.Message.ToString + "<stacktrace>" + x_ex.StackTrace.ToString, MsgBoxStyle.OkOnly, Nothing)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text and is not given the caught exception as InnerException. Callers
                ' therefore see ApplicationException instead of the original type, such as
                ' InvalidCastException, and any sQDBIInt or sHPInt value already parsed before the
                ' failure stays in place.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC13.  message>" + x_ex.Message.ToString + "<stacktrace>" + x_ex.StackTrace.ToString)
            End Try
        End Function ' Public Function FromString

#End Region ' Class functions for W2REC13

        End Structure

#End Region ' Manual entry formatting

#End Region ' W2 input and storage


#End Region ' Structures

End Class
