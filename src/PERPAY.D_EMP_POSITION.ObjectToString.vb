Option Strict Off
Option Explicit On

Imports LorroZo.DBAlias
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.MasterfileRetrieverHelper


Partial Public Class PERPAY

    Public Partial Structure D_EMP_POSITION
        Implements IMasterfileRetriever

        '-- This implementation of IMasterfileRetriever is required by the IMasterfileRetriever
        '-- interface to aid in implementing MasterFiles in the future based on arbitrary metadata.

        ' --<summary>
        ' --  Converts this structure into a formatted string based on the FIELD specifications
        ' --  from the Dataset.prn file.
        ' --</summary>
        ' --<param name="obj"></param>
        ' --<param name="DataFormatString"></param>
        ' --<returns></returns>
        ' --<remarks></remarks>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Produces the text from this instance's own fields by passing DataFormatString
            ' unchanged to AsString. StringToObject is the matching read path and takes the same
            ' kind of format value.
            Return AsString(DataFormatString)
        End Function

        '-- <summary>
        '-- Given a formatted structure, returns a structure implementing IMasterfileRetriever
        '-- from that string.
        '-- </summary>
        '-- <param name="str"></param>
        '-- <param name="DataFormatString"></param>
        '-- <returns></returns>
        '-- <remarks>Needs DataFormatString for future expansion, when width and types may vary between lines or records. For now, just pass in "D".</remarks>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' FromString returns a D_EMP_POSITION structure, so it reaches the caller as a boxed
            ' copy behind the interface. Changes made through that interface reference affect only
            ' the boxed copy.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Reads one fixed-width record into a new D_EMP_POSITION, the reverse of AsString: each field
        ''' is read with the decoder that matches the encoder AsString writes it with. "QDBI"
        ''' (trimmed, any case) selects the QDBI layout and any other value the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_POSITION
            ' Every decode in both branches runs inside this Try. A failure on any one field ends
            ' the call with an ApplicationException instead of returning a partly filled record.
            Try
                ' Each call starts from a new record. Fields that the chosen branch never assigns
                ' keep whatever this constructor leaves in them. This matters because the two
                ' layouts fill different sets of fields.
                Dim rec As New D_EMP_POSITION(Nothing)
                ' UCase runs before Trim, so " qdbi " becomes "QDBI" and selects the QDBI branch.
                ' "D", the value the remark above suggests, falls to Case Else and uses the HP
                ' layout, as does an empty string.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The raw text is split into the QDBI layout's character fields and stored
                        ' in sQDBIInt, not a local. Every line below reads from sQDBIInt, and the
                        ' assignment replaces whatever it held before.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiSsn is the only field in this branch decoded with DeflateString. The
                        ' HP branch reads the same field with HPStrToVBStr.
                        rec.DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        ' The QDBI layout supplies a single Ssn. Ssn0, Dist, Ssn10, Ssn1, DiNo,
                        ' YrNo and PositionNo are never assigned in this branch.
                        rec.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        ' Year goes through a QDBI-specific year decoder here, while the HP branch
                        ' treats Year as plain text.
                        rec.Year = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.Year), "XX")
                        rec.PositNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PositNo), 0)
                        ' Every date field in this branch uses HPUnsignedNumToVBDate. The HP
                        ' branch uses COMPToVBDate for all of its dates except JhPafDate.
                        rec.DateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStart))
                        rec.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnd))
                        rec.AdvanceDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AdvanceDate))
                        ' Text fields such as schedules, ranges, steps and flags go through
                        ' HPStrToVBStr in both branches, so they are handled the same way
                        ' whichever layout is chosen.
                        rec.SalarySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SalarySched))
                        rec.RangeOrClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RangeOrClass))
                        rec.Step = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Step))
                        rec.AdvanceSched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AdvanceSched))
                        rec.AdvanceRange = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AdvanceRange))
                        rec.AdvanceStep = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AdvanceStep))
                        ' Signed amounts here use QDBISignedNumToVar. The trailing argument is 4
                        ' for Percent and BonusPct and 2 for every other call. The HP branch
                        ' passes the same 4 and 2 split as its last argument for these fields.
                        rec.MonthsYear = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MonthsYear), 2)
                        rec.DaysYear = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaysYear), 2)
                        rec.HoursDay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HoursDay), 2)
                        rec.ContractType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ContractType))
                        rec.PrimePosFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PrimePosFlag))
                        rec.BenefitsFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenefitsFlag))
                        rec.SeniorityFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SeniorityFlag))
                        rec.SchedEditFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SchedEditFlag))
                        ' WorkWeek uses the unsigned decoder with 0 in both branches.
                        rec.WorkWeek = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.WorkWeek), 0)
                        rec.AllowOverrideFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AllowOverrideFlag))
                        rec.FrozenPlacement = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FrozenPlacement))
                        ' Word1 through Word4 exist only in the HP layout, so after this branch
                        ' they still hold the constructor's values.
                        rec.Percent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Percent), 4)
                        rec.TotSeniorityHrs = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TotSeniorityHrs), 2)
                        rec.ShiftWorked = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ShiftWorked))
                        rec.RateType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RateType))
                        rec.PayrollBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PayrollBase), 2)
                        rec.AnnualBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AnnualBase), 2)
                        rec.AddtlPay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddtlPay), 2)
                        rec.BonusPct = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BonusPct), 4)
                        rec.PerDiem = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PerDiem), 2)
                        rec.BenefitAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BenefitAmount), 2)
                        rec.DegreePay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DegreePay), 2)
                        rec.LongBonus = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LongBonus), 2)
                        rec.OtherBonus = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OtherBonus), 2)
                        ' WorkCalendar is read with the unsigned decoder here but with COMPToVar
                        ' in the HP branch, so the same field is encoded differently in each
                        ' layout.
                        rec.WorkCalendar = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.WorkCalendar), 0)
                        rec.Component1Days = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Component1Days), 2)
                        rec.Component2Days = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Component2Days), 2)
                        rec.PaySchedule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaySchedule))
                        rec.LongRule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LongRule))
                        rec.DaysValidFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DaysValidFlag))
                        rec.Days = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Days), 2)
                        rec.PercentBonus = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PercentBonus), 2)
                        rec.PerDiemBonus = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PerDiemBonus), 2)
                        rec.EffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EffDate))
                        rec.UploadPayDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.UploadPayDate))
                        rec.ProjAnnBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjAnnBase), 2)
                        rec.ProjAdditional = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjAdditional), 2)
                        rec.ProjPercent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjPercent), 2)
                        rec.ProjPerDiem = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjPerDiem), 2)
                        rec.ProjDegree = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjDegree), 2)
                        rec.ProjLongevity = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjLongevity), 2)
                        rec.ProjOther = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ProjOther), 2)
                        ' AuditDate and AuditTime are both decoded as unsigned numbers here. In
                        ' the HP branch AuditTime goes through COMPToVar instead.
                        rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        rec.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' SeqNo, ContractNo and AbtLocation use the same decoder and argument in
                        ' both branches.
                        rec.SeqNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.SeqNo), 0)
                        rec.ContractNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ContractNo), 0)
                        rec.AbtLocation = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AbtLocation), 0)
                        ' JhPafComment is read as text in both layouts. In the HP layout it is the
                        ' widest field, at 30 characters.
                        rec.JhPafComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.JhPafComment))
                        ' The record's DowFlag array is zero-based while the layout fields are
                        ' numbered 1 to 7, so DowFlag_1 lands at index 0 and DowFlag_7 at index 6.
                        ' The array must already have at least seven slots; otherwise the indexing
                        ' throws and the handler below reports it.
                        rec.DowFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_1))
                        rec.DowFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_2))
                        rec.DowFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_3))
                        rec.DowFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_4))
                        rec.DowFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_5))
                        rec.DowFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_6))
                        rec.DowFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DowFlag_7))
                        rec.Pp83AreaValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Pp83AreaValid))
                        ' DowHrsDay entries are signed here, but the HP branch reads them with
                        ' HPUnsignedNumToVar. Both branches pass 2 as the last argument and map
                        ' field k to index k-1.
                        rec.DowHrsDay(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_1), 2)
                        rec.DowHrsDay(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_2), 2)
                        rec.DowHrsDay(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_3), 2)
                        rec.DowHrsDay(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_4), 2)
                        rec.DowHrsDay(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_5), 2)
                        rec.DowHrsDay(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_6), 2)
                        rec.DowHrsDay(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DowHrsDay_7), 2)
                        rec.JhPafAction = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.JhPafAction))
                        ' JhPafDate is the one date whose decoder is the same in both branches.
                        rec.JhPafDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.JhPafDate))
                        ' OverlapDays uses the unsigned decoder with 0 in both layouts.
                        rec.OverlapDays = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.OverlapDays), 0)
                        ' BenMaskX is filled only from the QDBI layout: 64 entries, with field
                        ' BenMaskX_k going to index k-1, so BenMaskX_64 lands at index 63. The HP
                        ' layout has no such fields, so after the HP branch the array keeps the
                        ' constructor's contents.
                        rec.BenMaskX(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_1))
                        rec.BenMaskX(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_2))
                        rec.BenMaskX(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_3))
                        rec.BenMaskX(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_4))
                        rec.BenMaskX(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_5))
                        rec.BenMaskX(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_6))
                        rec.BenMaskX(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_7))
                        rec.BenMaskX(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_8))
                        rec.BenMaskX(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_9))
                        rec.BenMaskX(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_10))
                        rec.BenMaskX(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_11))
                        rec.BenMaskX(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_12))
                        rec.BenMaskX(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_13))
                        rec.BenMaskX(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_14))
                        rec.BenMaskX(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_15))
                        rec.BenMaskX(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_16))
                        rec.BenMaskX(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_17))
                        rec.BenMaskX(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_18))
                        rec.BenMaskX(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_19))
                        rec.BenMaskX(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_20))
                        rec.BenMaskX(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_21))
                        rec.BenMaskX(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_22))
                        rec.BenMaskX(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_23))
                        rec.BenMaskX(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_24))
                        rec.BenMaskX(24) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_25))
                        rec.BenMaskX(25) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_26))
                        rec.BenMaskX(26) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_27))
                        rec.BenMaskX(27) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_28))
                        rec.BenMaskX(28) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_29))
                        rec.BenMaskX(29) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_30))
                        rec.BenMaskX(30) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_31))
                        rec.BenMaskX(31) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_32))
                        rec.BenMaskX(32) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_33))
                        rec.BenMaskX(33) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_34))
                        rec.BenMaskX(34) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_35))
                        rec.BenMaskX(35) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_36))
                        rec.BenMaskX(36) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_37))
                        rec.BenMaskX(37) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_38))
                        rec.BenMaskX(38) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_39))
                        rec.BenMaskX(39) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_40))
                        rec.BenMaskX(40) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_41))
                        rec.BenMaskX(41) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_42))
                        rec.BenMaskX(42) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_43))
                        rec.BenMaskX(43) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_44))
                        rec.BenMaskX(44) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_45))
                        rec.BenMaskX(45) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_46))
                        rec.BenMaskX(46) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_47))
                        rec.BenMaskX(47) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_48))
                        rec.BenMaskX(48) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_49))
                        rec.BenMaskX(49) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_50))
                        rec.BenMaskX(50) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_51))
                        rec.BenMaskX(51) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_52))
                        rec.BenMaskX(52) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_53))
                        rec.BenMaskX(53) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_54))
                        rec.BenMaskX(54) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_55))
                        rec.BenMaskX(55) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_56))
                        rec.BenMaskX(56) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_57))
                        rec.BenMaskX(57) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_58))
                        rec.BenMaskX(58) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_59))
                        rec.BenMaskX(59) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_60))
                        rec.BenMaskX(60) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_61))
                        rec.BenMaskX(61) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_62))
                        rec.BenMaskX(62) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_63))
                        rec.BenMaskX(63) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BenMaskX_64))
                        ' AbtWorkCalendar, WorkCalendarFlag, AbtWorkCalendarFlag, PayrollEnd and
                        ' PayrollEndUpdDate also come only from the QDBI layout and stay untouched
                        ' on the HP path.
                        rec.AbtWorkCalendar = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AbtWorkCalendar), 0)
                        rec.WorkCalendarFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WorkCalendarFlag))
                        rec.AbtWorkCalendarFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AbtWorkCalendarFlag))
                        rec.PayrollEnd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayrollEnd))
                        rec.PayrollEndUpdDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PayrollEndUpdDate))
                    ' Any format other than QDBI lands here, including an empty or unrecognised
                    ' value. No error is raised for an unknown format.
                    Case Else
                        ' HPStruct.FromString pads short input with spaces to the 340-character
                        ' record before splitting it. A truncated line therefore still parses,
                        ' with its missing tail fields read from spaces. The parsed layout is kept
                        ' in sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        ' Here DiSsn is plain text. The HP-only identity fields Ssn0, Dist, Ssn10,
                        ' Ssn1, DiNo, YrNo and PositionNo are filled alongside Ssn.
                        rec.DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        rec.Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                        rec.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        rec.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        rec.Ssn10 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn10), 0)
                        rec.Ssn1 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn1), 0)
                        ' Year is plain two-character text in this layout, taken from offsets 24
                        ' and 25.
                        rec.Year = QSSHPNET.HPStrToVBStr(New String(sHPInt.Year))
                        rec.PositNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PositNo), 0)
                        rec.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        rec.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                        rec.PositionNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PositionNo), 0)
                        ' The three 4-character dates at offsets 42, 46 and 50 use COMPToVBDate,
                        ' as do EffDate, UploadPayDate and AuditDate further down.
                        rec.DateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStart))
                        rec.DateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnd))
                        rec.AdvanceDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AdvanceDate))
                        rec.SalarySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.SalarySched))
                        rec.RangeOrClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.RangeOrClass))
                        rec.Step = QSSHPNET.HPStrToVBStr(New String(sHPInt.Step))
                        rec.AdvanceSched = QSSHPNET.HPStrToVBStr(New String(sHPInt.AdvanceSched))
                        rec.AdvanceRange = QSSHPNET.HPStrToVBStr(New String(sHPInt.AdvanceRange))
                        rec.AdvanceStep = QSSHPNET.HPStrToVBStr(New String(sHPInt.AdvanceStep))
                        ' MonthsYear, 2 characters wide, and DaysYear, 4 characters wide, both go
                        ' through COMPToVar with the same trailing 2 despite their different
                        ' widths.
                        rec.MonthsYear = QSSHPNET.COMPToVar(New String(sHPInt.MonthsYear), 2)
                        rec.DaysYear = QSSHPNET.COMPToVar(New String(sHPInt.DaysYear), 2)
                        rec.HoursDay = QSSHPNET.COMPToVar(New String(sHPInt.HoursDay), 2)
                        rec.ContractType = QSSHPNET.HPStrToVBStr(New String(sHPInt.ContractType))
                        rec.PrimePosFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PrimePosFlag))
                        rec.BenefitsFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BenefitsFlag))
                        rec.SeniorityFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.SeniorityFlag))
                        rec.SchedEditFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.SchedEditFlag))
                        rec.WorkWeek = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.WorkWeek), 0)
                        rec.AllowOverrideFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.AllowOverrideFlag))
                        rec.FrozenPlacement = QSSHPNET.HPStrToVBStr(New String(sHPInt.FrozenPlacement))
                        ' COMP3ToVar calls pair each field width with one argument set. The
                        ' 4-character Percent and BonusPct use 3 and 4, and the 4-character
                        ' TotSeniorityHrs and BenefitAmount use 5 and 2. Every 6-character amount
                        ' uses 9 and 2.
                        rec.Percent = QSSHPNET.COMP3ToVar(New String(sHPInt.Percent), 3, 4)
                        ' Word1 to Word4 occupy offsets 92 to 99 and are decoded with COMPToVar
                        ' and 0. The QDBI branch has no counterpart for them.
                        rec.Word1 = QSSHPNET.COMPToVar(New String(sHPInt.Word1), 0)
                        rec.Word2 = QSSHPNET.COMPToVar(New String(sHPInt.Word2), 0)
                        rec.Word3 = QSSHPNET.COMPToVar(New String(sHPInt.Word3), 0)
                        rec.Word4 = QSSHPNET.COMPToVar(New String(sHPInt.Word4), 0)
                        rec.TotSeniorityHrs = QSSHPNET.COMP3ToVar(New String(sHPInt.TotSeniorityHrs), 5, 2)
                        rec.ShiftWorked = QSSHPNET.HPStrToVBStr(New String(sHPInt.ShiftWorked))
                        rec.RateType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RateType))
                        rec.PayrollBase = QSSHPNET.COMP3ToVar(New String(sHPInt.PayrollBase), 9, 2)
                        rec.AnnualBase = QSSHPNET.COMP3ToVar(New String(sHPInt.AnnualBase), 9, 2)
                        rec.AddtlPay = QSSHPNET.COMP3ToVar(New String(sHPInt.AddtlPay), 9, 2)
                        rec.BonusPct = QSSHPNET.COMP3ToVar(New String(sHPInt.BonusPct), 3, 4)
                        ' PerDiem is a 2-character field and goes through COMPToVar, not
                        ' COMP3ToVar like the amounts around it.
                        rec.PerDiem = QSSHPNET.COMPToVar(New String(sHPInt.PerDiem), 2)
                        rec.BenefitAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.BenefitAmount), 5, 2)
                        rec.DegreePay = QSSHPNET.COMP3ToVar(New String(sHPInt.DegreePay), 9, 2)
                        rec.LongBonus = QSSHPNET.COMP3ToVar(New String(sHPInt.LongBonus), 9, 2)
                        rec.OtherBonus = QSSHPNET.COMP3ToVar(New String(sHPInt.OtherBonus), 9, 2)
                        ' WorkCalendar, Component1Days, Component2Days and Days all use COMPToVar
                        ' in this layout.
                        rec.WorkCalendar = QSSHPNET.COMPToVar(New String(sHPInt.WorkCalendar), 0)
                        rec.Component1Days = QSSHPNET.COMPToVar(New String(sHPInt.Component1Days), 2)
                        rec.Component2Days = QSSHPNET.COMPToVar(New String(sHPInt.Component2Days), 2)
                        rec.PaySchedule = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaySchedule))
                        rec.LongRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.LongRule))
                        rec.DaysValidFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DaysValidFlag))
                        rec.Days = QSSHPNET.COMPToVar(New String(sHPInt.Days), 2)
                        rec.PercentBonus = QSSHPNET.COMP3ToVar(New String(sHPInt.PercentBonus), 9, 2)
                        rec.PerDiemBonus = QSSHPNET.COMP3ToVar(New String(sHPInt.PerDiemBonus), 9, 2)
                        rec.EffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EffDate))
                        rec.UploadPayDate = QSSHPNET.COMPToVBDate(New String(sHPInt.UploadPayDate))
                        ' The seven projected amounts sit back to back at offsets 196 to 237, 6
                        ' characters each, all decoded with the same COMP3ToVar arguments.
                        rec.ProjAnnBase = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjAnnBase), 9, 2)
                        rec.ProjAdditional = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjAdditional), 9, 2)
                        rec.ProjPercent = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjPercent), 9, 2)
                        rec.ProjPerDiem = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjPerDiem), 9, 2)
                        rec.ProjDegree = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjDegree), 9, 2)
                        rec.ProjLongevity = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjLongevity), 9, 2)
                        rec.ProjOther = QSSHPNET.COMP3ToVar(New String(sHPInt.ProjOther), 9, 2)
                        rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        ' AuditTime uses COMPToVar with 0 in this layout.
                        rec.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        rec.SeqNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.SeqNo), 0)
                        rec.ContractNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ContractNo), 0)
                        rec.AbtLocation = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.AbtLocation), 0)
                        rec.JhPafComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.JhPafComment))
                        ' Same one-based field to zero-based index mapping as in the QDBI branch,
                        ' so the array again needs seven slots.
                        rec.DowFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_1))
                        rec.DowFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_2))
                        rec.DowFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_3))
                        rec.DowFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_4))
                        rec.DowFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_5))
                        rec.DowFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_6))
                        rec.DowFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DowFlag_7))
                        rec.Pp83AreaValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.Pp83AreaValid))
                        ' DowHrsDay uses the unsigned decoder in this layout. Its seven
                        ' 4-character fields span offsets 298 to 325.
                        rec.DowHrsDay(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_1), 2)
                        rec.DowHrsDay(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_2), 2)
                        rec.DowHrsDay(2) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_3), 2)
                        rec.DowHrsDay(3) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_4), 2)
                        rec.DowHrsDay(4) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_5), 2)
                        rec.DowHrsDay(5) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_6), 2)
                        rec.DowHrsDay(6) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DowHrsDay_7), 2)
                        rec.JhPafAction = QSSHPNET.HPStrToVBStr(New String(sHPInt.JhPafAction))
                        ' JhPafDate is 8 characters wide, twice the width of the other dates, and
                        ' is decoded with HPUnsignedNumToVBDate rather than COMPToVBDate.
                        rec.JhPafDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.JhPafDate))
                        ' OverlapDays is the last HPStruct field, at offsets 338 and 339. Every
                        ' HPStruct field is read exactly once in this branch.
                        rec.OverlapDays = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.OverlapDays), 0)
                End Select
                ' Reached only when the chosen branch decoded every field without throwing.
                Return rec
            Catch ex As Exception
                ' MsgBox is modal, so on an interactive desktop the exception is not rethrown
                ' until the user closes the box. The box shows both the message and the stack
                ' trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original exception object is not attached. Callers can catch only
                ' ApplicationException here, and the original exception type is not part of the
                ' text.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Each field is a Char array marshalled by value as one ANSI byte per Char, so the
        ''' record is the fields laid end to end with no padding, 340 characters in all.
        ''' Declaration order is the record layout, and changing any SizeConst or the order
        ''' shifts every field after it; for example PositNo starts at offset 24, after
        ''' 2+1+9+2+1+9 characters.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiSsn takes the first two characters of the record, offsets 0 and 1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            ''' <summary>
            ''' Ssn fills offsets 3 to 11 and Ssn1 fills offsets 15 to 23, each 9 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn1() As Char
            ''' <summary>
            ''' Year starts at offset 24, right after the 24 characters of identity fields before
            ''' it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            ''' <summary>
            ''' PositNo and PositionNo are both 6 characters wide, at offsets 26 and 36.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositionNo() As Char
            ''' <summary>
            ''' DateStart, DateEnd and AdvanceDate take 4 characters each, at offsets 42, 46 and 50.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AdvanceDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
            ''' <summary>
            ''' The brackets let the Visual Basic keyword Step serve as a field name. Its slot is 2
            ''' characters at offset 60.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AdvanceSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AdvanceRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AdvanceStep() As Char
            ''' <summary>
            ''' MonthsYear at offset 70 is 2 characters wide, while DaysYear at offset 72 is 4
            ''' characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MonthsYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaysYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend HoursDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char
            ''' <summary>
            ''' The run of single-character flags from PrimePosFlag at offset 80 to FrozenPlacement
            ''' at offset 87 is broken only by the 2-character SeniorityFlag at offset 82.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrimePosFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenefitsFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SchedEditFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WorkWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AllowOverrideFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FrozenPlacement() As Char
            ''' <summary>
            ''' Percent occupies offsets 88 to 91.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Percent() As Char
            ''' <summary>
            ''' Word1 to Word4 fill offsets 92 to 99 and have no counterpart in the QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TotSeniorityHrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ShiftWorked() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RateType() As Char
            ''' <summary>
            ''' PayrollBase at offset 108 starts the 6-character amounts that FromString decodes
            ''' with COMP3ToVar and 9 and 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PayrollBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AnnualBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AddtlPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BonusPct() As Char
            ''' <summary>
            ''' PerDiem at offset 130 is only 2 characters wide. It sits between the 4-character
            ''' BonusPct and BenefitAmount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BenefitAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DegreePay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LongBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend OtherBonus() As Char
            ''' <summary>
            ''' WorkCalendar is 2 characters at offset 154, followed by Component1Days and
            ''' Component2Days at offsets 156 and 160.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Component1Days() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Component2Days() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PaySchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LongRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaysValidFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Days() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PercentBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PerDiemBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UploadPayDate() As Char
            ''' <summary>
            ''' ProjAnnBase through ProjOther take seven consecutive 6-character slots, from offset
            ''' 196 to 237.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjAnnBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjAdditional() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjPercent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjPerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjDegree() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjLongevity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjOther() As Char
            ''' <summary>
            ''' AuditDate, AuditTime, AuditId and SeqNo take 4 characters each, from offset 238 to
            ''' 253.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbtLocation() As Char
            ''' <summary>
            ''' JhPafComment, the widest field, spans offsets 260 to 289.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend JhPafComment() As Char
            ''' <summary>
            ''' The seven DowFlag fields occupy offsets 290 to 296, one character each. They map to
            ''' DowFlag(0) through DowFlag(6) on the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pp83AreaValid() As Char
            ''' <summary>
            ''' The seven DowHrsDay fields run from offset 298 to 325, 4 characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JhPafAction() As Char
            ''' <summary>
            ''' JhPafDate is 8 characters wide at offset 330, twice the width of the other dates.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend JhPafDate() As Char
            ''' <summary>
            ''' OverlapDays at offsets 338 and 339 is the last field. Any field added after it grows
            ''' the record beyond 340 characters and changes the width that FromString pads input
            ''' to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend OverlapDays() As Char

            ''' <summary>
            ''' Produces the fixed-width record text from the marshalled bytes of this
            ''' structure, one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                ' Any marshalling failure goes to the handler below, which shows the error and
                ' rethrows.
                Try
                    ' For this layout SizeOf gives 340, one byte per Char element across all
                    ' fields.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array is sized to the marshalled record, so Marshal.Copy fills it
                    ' completely.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal returns unmanaged memory that the garbage collector does not
                    ' reclaim, so the inner Finally must free it.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes at its field offset,
                        ' producing the raw 340-byte record.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                        ' The unmanaged block is freed after its contents have been copied into
                        ' the managed array, or when either call throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The result has one character per byte, 340 characters for this layout. That
                    ' is the same width FromString pads its input to.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message is shown to the user before rethrowing, and the caller still
                    ' receives an ApplicationException that carries the original message and
                    ' stack trace as text rather than as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Parses a fixed-width record string into a new HPStruct, with each field taking
            ''' the next SizeConst characters of the string in field order.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    ' size is 340 here. An input of 300 characters gets 40 trailing spaces, while
                    ' a longer input is passed whole and only its first 340 bytes are read.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI text with a trailing null, one byte per
                    ' character under a single-byte code page, so character positions line up
                    ' with field offsets.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads Marshal.SizeOf bytes from the buffer into a new
                    ' HPStruct, filling each field in declaration order; Me is not changed and
                    ' only supplies the type.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The ANSI buffer is released once PtrToStructure has copied its bytes into
                    ' the managed arrays of result, so result does not depend on the buffer
                    ' afterwards.
                    Marshal.FreeHGlobal(ptr)
                    ' result is a new value, and the HPStruct this was called on keeps its old
                    ' fields. Callers must store the returned value, as the outer FromString does
                    ' with sHPInt.
                    Return result
                Catch ex As Exception
                    ' Same report-then-rethrow pattern as AsString. The text names this method so
                    ' the two failure paths can be told apart.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled record bytes back into text so the record can travel as a plain
            ''' string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The width of a blank record comes from sHPInt's marshalled size, which is
                    ' 340 for HPStruct.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record made of spaces, with its
                        ' length taken from sHPInt rather than from the caller.
                        Return New String(CChar(Space(1)), size)
                    End If
                    ' Because the result starts from an empty string, a zero-length array returns
                    ' an empty string, not a blank record.
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the string length equals
                        ' the byte count; for example byte 65 becomes "A". Bytes above 127 are
                        ' decoded through the ANSI code page.
                        result &= Chr(b).ToString()
                    Next
                    ' For an array produced by AsString, the returned text is 340 characters.
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' For a full 340-character record this yields 680 bytes. A Nothing argument makes
            ''' GetBytes throw, and the handler turns that into an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UTF-16 gives two bytes per character, so "AB" becomes four bytes, twice
                    ' the width of the same text in the one-byte-per-character record layout.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' The message box and rethrow follow the same pattern as the other helpers,
                    ' naming this method in the text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

End Class
