Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.StringExtensions
Imports LorroZo.TELTANORNetShared.ByteArrayExtensions
Imports LorroZo.TELTANORNetShared.StructExtensions
Partial Public Class PERPAY
'***********************************************************************************************
'*  Replicable Data Structures for Class Member properties and methods                         *
'***********************************************************************************************
    Partial Structure D_PC_ASN_HEADER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is not read; this instance is the one that gets formatted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Formatting goes to this structure's AsString overload, with the format name passed
            ' on unchanged. StringToObject hands its name to FromString in the same way, so one
            ' name picks the layout in both directions.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' D_PC_ASN_HEADER is a structure, so returning it as IMasterfileRetriever boxes a copy.
        ''' The instance this is called on is neither read nor changed, because FromString builds a
        ''' fresh record.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' FromString also overwrites the shared sQDBIInt or sHPInt field with the parsed
            ' layout, so every call on any instance writes to that same intermediate state.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Reads one fixed-width record into a new D_PC_ASN_HEADER, the reverse of AsString: each field
        ''' is read with the decoder that matches the encoder AsString writes it with. "QDBI"
        ''' (trimmed, any case) selects the QDBI layout and any other value the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_ASN_HEADER
            ' Every failure lands in the Catch at the end of this method, whether it comes from
            ' marshalling the string or from any column decoder. That includes failures the nested
            ' layout FromString has already reported.
            Try
                ' The Nothing argument selects the structure's parameterized constructor. A bare
                ' New on a structure gives the all-default value, and that constructor would not
                ' run. Fields that the chosen branch below does not assign keep whatever the
                ' constructor left in them.
                Dim rec As New D_PC_ASN_HEADER(Nothing)
                ' The name is upper-cased and then trimmed, so " qdbi " matches "QDBI". Any other
                ' value, including an empty string, falls to Case Else and the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The instance method is called only for its type. Its return value
                        ' replaces the shared sQDBIInt, which then holds this record's raw columns
                        ' until the next QDBI parse.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' New String over a field's Char array gives the full fixed-width column
                        ' with any padding, for example nine characters for EohSsn. The QDBI
                        ' EohDiSsn column is three characters wide, and the 2 passed to
                        ' DeflateString equals the width the same field has in HPStruct.
                        rec.EohDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EohDiSsn), 2, "0", True)
                        ' Whole-number columns here go through HPUnsignedNumToVar with 0 as the
                        ' second argument. EohTotSeniorityHrs and EohSalYears below pass 2 to
                        ' their decoder instead.
                        rec.EohSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EohSsn), 0)
                        ' The QDBI year column is four characters and is read with QDBIYearToVBStr
                        ' and "XX". The HP branch reads a two-character year with HPStrToVBStr.
                        rec.EohYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.EohYear), "XX")
                        rec.EohPositNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EohPositNo), 0)
                        ' Dates in the QDBI layout are eight-character columns decoded with
                        ' HPUnsignedNumToVBDate. The HP branch reads the audit and advance dates
                        ' from four-character columns with COMPToVBDate, so each branch pairs its
                        ' date decoder with its own column width.
                        rec.EohAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EohAuditDate))
                        ' EohAuditTime is eight characters here and four in HPStruct, where
                        ' COMPToVar decodes it.
                        rec.EohAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EohAuditTime), 0)
                        ' Text columns such as EohAuditId pass through HPStrToVBStr in both
                        ' branches. EohAuditId is eight characters here and four in HPStruct.
                        rec.EohAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohAuditId))
                        ' EohSeqNo is two characters in both layouts and is read the same way in
                        ' each branch.
                        rec.EohSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohSeqNo))
                        rec.EohAdvanceDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EohAdvanceDate))
                        ' From EohSalarySched through EohFrozenPlacement, each column has the same
                        ' width and the same decoder in both branches. Only the source structure
                        ' differs.
                        rec.EohSalarySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohSalarySched))
                        rec.EohRangeOrClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohRangeOrClass))
                        rec.EohStep = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohStep))
                        rec.EohAdvanceSched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohAdvanceSched))
                        rec.EohAdvanceRange = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohAdvanceRange))
                        rec.EohAdvanceStep = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohAdvanceStep))
                        rec.EohContractType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohContractType))
                        rec.EohPrimePosFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohPrimePosFlag))
                        rec.EohBenefitsFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenefitsFlag))
                        rec.EohSeniorityFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohSeniorityFlag))
                        rec.EohSchedEditFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohSchedEditFlag))
                        rec.EohFrozenPlacement = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohFrozenPlacement))
                        ' EohTotSeniorityHrs uses QDBISignedNumToVar with 2 on an eight-character
                        ' column. The HP branch reads the same field from four characters with
                        ' COMP3ToVar and the arguments 5 and 2.
                        rec.EohTotSeniorityHrs = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EohTotSeniorityHrs), 2)
                        rec.EohRateType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohRateType))
                        ' EohWorkCalendar is four characters here, read with HPUnsignedNumToVar.
                        ' In HPStruct it is two characters, read with COMPToVar.
                        rec.EohWorkCalendar = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EohWorkCalendar), 0)
                        ' EohSalYears is seven characters and uses the same signed decoder and
                        ' argument 2 as EohTotSeniorityHrs.
                        rec.EohSalYears = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EohSalYears), 2)
                        ' The flag columns are numbered from 1 but rec.EohBenMaskX is indexed from
                        ' 0, so column n goes to index n-1. For example, EohBenMaskX_1 fills index
                        ' 0 and EohBenMaskX_64 fills index 63. Adding or removing a flag means
                        ' changing both the layout and this mapping.
                        rec.EohBenMaskX(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_1))
                        rec.EohBenMaskX(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_2))
                        rec.EohBenMaskX(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_3))
                        rec.EohBenMaskX(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_4))
                        rec.EohBenMaskX(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_5))
                        rec.EohBenMaskX(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_6))
                        rec.EohBenMaskX(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_7))
                        rec.EohBenMaskX(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_8))
                        rec.EohBenMaskX(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_9))
                        rec.EohBenMaskX(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_10))
                        rec.EohBenMaskX(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_11))
                        rec.EohBenMaskX(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_12))
                        rec.EohBenMaskX(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_13))
                        rec.EohBenMaskX(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_14))
                        rec.EohBenMaskX(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_15))
                        rec.EohBenMaskX(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_16))
                        rec.EohBenMaskX(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_17))
                        rec.EohBenMaskX(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_18))
                        rec.EohBenMaskX(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_19))
                        rec.EohBenMaskX(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_20))
                        rec.EohBenMaskX(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_21))
                        rec.EohBenMaskX(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_22))
                        rec.EohBenMaskX(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_23))
                        rec.EohBenMaskX(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_24))
                        rec.EohBenMaskX(24) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_25))
                        rec.EohBenMaskX(25) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_26))
                        rec.EohBenMaskX(26) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_27))
                        rec.EohBenMaskX(27) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_28))
                        rec.EohBenMaskX(28) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_29))
                        rec.EohBenMaskX(29) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_30))
                        rec.EohBenMaskX(30) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_31))
                        rec.EohBenMaskX(31) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_32))
                        ' Here the mapping is EohBenMaskX_33 to index 32. The one-lower rule holds
                        ' for every flag line in this run.
                        rec.EohBenMaskX(32) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_33))
                        rec.EohBenMaskX(33) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_34))
                        rec.EohBenMaskX(34) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_35))
                        rec.EohBenMaskX(35) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_36))
                        rec.EohBenMaskX(36) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_37))
                        rec.EohBenMaskX(37) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_38))
                        rec.EohBenMaskX(38) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_39))
                        rec.EohBenMaskX(39) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_40))
                        rec.EohBenMaskX(40) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_41))
                        rec.EohBenMaskX(41) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_42))
                        rec.EohBenMaskX(42) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_43))
                        rec.EohBenMaskX(43) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_44))
                        rec.EohBenMaskX(44) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_45))
                        rec.EohBenMaskX(45) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_46))
                        rec.EohBenMaskX(46) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_47))
                        rec.EohBenMaskX(47) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_48))
                        rec.EohBenMaskX(48) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_49))
                        rec.EohBenMaskX(49) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_50))
                        rec.EohBenMaskX(50) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_51))
                        rec.EohBenMaskX(51) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_52))
                        rec.EohBenMaskX(52) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_53))
                        rec.EohBenMaskX(53) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_54))
                        rec.EohBenMaskX(54) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_55))
                        rec.EohBenMaskX(55) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_56))
                        rec.EohBenMaskX(56) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_57))
                        rec.EohBenMaskX(57) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_58))
                        rec.EohBenMaskX(58) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_59))
                        rec.EohBenMaskX(59) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_60))
                        rec.EohBenMaskX(60) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_61))
                        rec.EohBenMaskX(61) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_62))
                        rec.EohBenMaskX(62) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_63))
                        rec.EohBenMaskX(63) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohBenMaskX_64))
                        ' EohLongBaseDate and EohAnnvBaseDate use HPUnsignedNumToVBDate in both
                        ' layouts. The audit and advance dates, by contrast, use a different
                        ' decoder in the HP branch.
                        rec.EohLongBaseDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EohLongBaseDate))
                        rec.EohAnnvBaseDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EohAnnvBaseDate))
                        ' EohSeniorityDate, EohStatus, EohContractNo, EohAbtLocation,
                        ' EohAbtWorkCalendar and the two calendar flags exist only in the QDBI
                        ' layout. A record read through the HP branch leaves them as the
                        ' constructor set them.
                        rec.EohSeniorityDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EohSeniorityDate))
                        ' EohStatus is a six-character text column, and EohContractNo after it is
                        ' two characters.
                        rec.EohStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohStatus))
                        rec.EohContractNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohContractNo))
                        ' EohAbtLocation and EohAbtWorkCalendar are four-character unsigned
                        ' numeric columns, read with argument 0 like EohWorkCalendar.
                        rec.EohAbtLocation = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EohAbtLocation), 0)
                        rec.EohAbtWorkCalendar = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EohAbtWorkCalendar), 0)
                        ' The two calendar flags are one character each and close the QDBI record.
                        rec.EohWorkCalendarFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohWorkCalendarFlag))
                        rec.EohAbtWorkCalendarFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EohAbtWorkCalendarFlag))
                    ' The HP branch reads columns the QDBI layout lacks: the group from EohSsn0 to
                    ' EohYear2, and EohRfu. The QDBI branch leaves those fields of rec untouched.
                    Case Else
                        ' As in the QDBI branch, the parsed layout replaces the shared sHPInt,
                        ' whose fields are then read column by column.
                        sHPInt = sHPInt.FromString(str)
                        ' In HPStruct, EohDiSsn is a two-character column read as plain text. The
                        ' three-character QDBI column goes through DeflateString instead.
                        rec.EohDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohDiSsn))
                        ' EohSsn0, EohSsn10 and EohSsn20 are one-character columns, and each is
                        ' followed by a nine-character numeric column. All six are decoded with
                        ' HPUnsignedNumToVar and 0.
                        rec.EohSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohSsn0), 0)
                        rec.EohSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohSsn), 0)
                        ' EohDist, EohYear, EohDiNo, EohYrNo, EohDist2 and EohYear2 are
                        ' two-character text columns, all read with HPStrToVBStr.
                        rec.EohDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohDist))
                        rec.EohSsn10 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohSsn10), 0)
                        rec.EohSsn1 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohSsn1), 0)
                        rec.EohYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohYear))
                        rec.EohPositNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohPositNo), 0)
                        rec.EohDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohDiNo))
                        rec.EohYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohYrNo))
                        ' EohPositionNo repeats the six-character width and decoder of EohPositNo,
                        ' but starts at offset 36 instead of 26.
                        rec.EohPositionNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohPositionNo), 0)
                        rec.EohDist2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohDist2))
                        rec.EohSsn20 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohSsn20), 0)
                        rec.EohSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EohSsn2), 0)
                        rec.EohYear2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohYear2))
                        ' The HP audit and advance dates sit in four-character columns and use
                        ' COMPToVBDate. The QDBI branch reads eight characters for each with
                        ' HPUnsignedNumToVBDate.
                        rec.EohAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EohAuditDate))
                        rec.EohAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.EohAuditTime), 0)
                        rec.EohAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohAuditId))
                        rec.EohSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohSeqNo))
                        rec.EohAdvanceDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EohAdvanceDate))
                        rec.EohSalarySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohSalarySched))
                        rec.EohRangeOrClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohRangeOrClass))
                        rec.EohStep = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohStep))
                        rec.EohAdvanceSched = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohAdvanceSched))
                        rec.EohAdvanceRange = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohAdvanceRange))
                        rec.EohAdvanceStep = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohAdvanceStep))
                        rec.EohContractType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohContractType))
                        rec.EohPrimePosFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohPrimePosFlag))
                        rec.EohBenefitsFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenefitsFlag))
                        rec.EohSeniorityFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohSeniorityFlag))
                        rec.EohSchedEditFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohSchedEditFlag))
                        rec.EohFrozenPlacement = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohFrozenPlacement))
                        ' COMP3ToVar is called only here in this branch, with 5 and 2, on the four
                        ' characters at offsets 98 to 101.
                        rec.EohTotSeniorityHrs = QSSHPNET.COMP3ToVar(New String(sHPInt.EohTotSeniorityHrs), 5, 2)
                        rec.EohRateType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohRateType))
                        ' EohWorkCalendar (two characters) and EohSalYears (four characters) both
                        ' use COMPToVar, with 0 and 2 respectively.
                        rec.EohWorkCalendar = QSSHPNET.COMPToVar(New String(sHPInt.EohWorkCalendar), 0)
                        rec.EohSalYears = QSSHPNET.COMPToVar(New String(sHPInt.EohSalYears), 2)
                        ' The same index shift applies as in the QDBI branch. EohBenMaskX_1 at
                        ' offset 110 lands in index 0, and EohBenMaskX_64 at offset 173 lands in
                        ' index 63.
                        rec.EohBenMaskX(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_1))
                        rec.EohBenMaskX(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_2))
                        rec.EohBenMaskX(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_3))
                        rec.EohBenMaskX(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_4))
                        rec.EohBenMaskX(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_5))
                        rec.EohBenMaskX(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_6))
                        rec.EohBenMaskX(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_7))
                        rec.EohBenMaskX(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_8))
                        rec.EohBenMaskX(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_9))
                        rec.EohBenMaskX(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_10))
                        rec.EohBenMaskX(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_11))
                        rec.EohBenMaskX(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_12))
                        rec.EohBenMaskX(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_13))
                        rec.EohBenMaskX(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_14))
                        rec.EohBenMaskX(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_15))
                        rec.EohBenMaskX(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_16))
                        rec.EohBenMaskX(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_17))
                        rec.EohBenMaskX(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_18))
                        rec.EohBenMaskX(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_19))
                        rec.EohBenMaskX(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_20))
                        rec.EohBenMaskX(20) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_21))
                        rec.EohBenMaskX(21) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_22))
                        rec.EohBenMaskX(22) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_23))
                        rec.EohBenMaskX(23) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_24))
                        rec.EohBenMaskX(24) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_25))
                        rec.EohBenMaskX(25) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_26))
                        rec.EohBenMaskX(26) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_27))
                        rec.EohBenMaskX(27) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_28))
                        rec.EohBenMaskX(28) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_29))
                        rec.EohBenMaskX(29) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_30))
                        rec.EohBenMaskX(30) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_31))
                        rec.EohBenMaskX(31) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_32))
                        rec.EohBenMaskX(32) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_33))
                        rec.EohBenMaskX(33) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_34))
                        rec.EohBenMaskX(34) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_35))
                        rec.EohBenMaskX(35) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_36))
                        rec.EohBenMaskX(36) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_37))
                        rec.EohBenMaskX(37) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_38))
                        rec.EohBenMaskX(38) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_39))
                        rec.EohBenMaskX(39) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_40))
                        rec.EohBenMaskX(40) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_41))
                        rec.EohBenMaskX(41) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_42))
                        rec.EohBenMaskX(42) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_43))
                        rec.EohBenMaskX(43) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_44))
                        rec.EohBenMaskX(44) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_45))
                        rec.EohBenMaskX(45) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_46))
                        rec.EohBenMaskX(46) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_47))
                        rec.EohBenMaskX(47) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_48))
                        rec.EohBenMaskX(48) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_49))
                        rec.EohBenMaskX(49) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_50))
                        rec.EohBenMaskX(50) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_51))
                        rec.EohBenMaskX(51) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_52))
                        rec.EohBenMaskX(52) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_53))
                        rec.EohBenMaskX(53) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_54))
                        rec.EohBenMaskX(54) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_55))
                        rec.EohBenMaskX(55) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_56))
                        rec.EohBenMaskX(56) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_57))
                        rec.EohBenMaskX(57) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_58))
                        rec.EohBenMaskX(58) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_59))
                        rec.EohBenMaskX(59) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_60))
                        rec.EohBenMaskX(60) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_61))
                        rec.EohBenMaskX(61) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_62))
                        rec.EohBenMaskX(62) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_63))
                        rec.EohBenMaskX(63) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohBenMaskX_64))
                        ' Both base dates use the same decoder as in the QDBI branch. The HP
                        ' layout has no EohSeniorityDate column to follow them.
                        rec.EohLongBaseDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.EohLongBaseDate))
                        rec.EohAnnvBaseDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.EohAnnvBaseDate))
                        ' EohRfu is the 52-character column at offsets 190 to 241. It is kept as
                        ' text, so every byte of the HP record is assigned to some field on read.
                        rec.EohRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.EohRfu))
                End Select
                ' rec is a structure, so the caller receives a copy. Later parses do not change
                ' it, although they do replace sQDBIInt or sHPInt.
                Return rec
            Catch ex As Exception
                ' A failure in the nested layout FromString arrives here already wrapped in an
                ' ApplicationException, after that method has shown its own dialog. So one bad
                ' input can show two dialogs, and this message embeds the inner one.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Callers see only ApplicationException from this method, so they cannot tell a
                ' marshalling failure from a column decoder failure by exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Field order and SizeConst values fix each field's byte offset, so reordering or
        ''' resizing any field shifts every later field. With the default Ansi marshaling each
        ''' Char is one byte, so the record is 242 bytes. For example, EohPositNo starts at
        ''' offset 26, after 2+1+9+2+1+9+2 bytes.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' EohDiSsn opens the record at offset 0 and is two characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSsn0() As Char
            ''' <summary>
            ''' EohSsn fills offsets 3 to 11, after the one-character EohSsn0 at offset 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn() As Char
            ''' <summary>
            ''' EohDist sits at 12-13, EohSsn10 at 14 and EohSsn1 at 15-23. This repeats the
            ''' one-plus-nine pattern of EohSsn0 and EohSsn.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSsn10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn1() As Char
            ''' <summary>
            ''' EohYear occupies offsets 24 and 25, which is why EohPositNo begins at 26.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EohPositNo() As Char
            ''' <summary>
            ''' EohDiNo (32-33), EohYrNo (34-35) and EohPositionNo (36-41) follow. EohPositionNo has
            ''' the same width as EohPositNo.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EohPositionNo() As Char
            ''' <summary>
            ''' EohDist2 (42-43), EohSsn20 (44), EohSsn2 (45-53) and EohYear2 (54-55) repeat the
            ''' widths of the group from EohDist to EohYear at offsets 12 to 25.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDist2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSsn20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohYear2() As Char
            ''' <summary>
            ''' EohAuditDate starts at offset 56. It and EohAuditTime (60-63) are four characters
            ''' each, half their width in the QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAuditTime() As Char
            ''' <summary>
            ''' EohAuditId is four characters (64-67) and EohSeqNo is two (68-69).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSeqNo() As Char
            ''' <summary>
            ''' EohAdvanceDate covers offsets 70 to 73 and is decoded the same way as EohAuditDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAdvanceDate() As Char
            ''' <summary>
            ''' From EohSalarySched at offset 74 through EohFrozenPlacement at 97, the widths match
            ''' the QDBI layout field for field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohRangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohAdvanceSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAdvanceRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohAdvanceStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohContractType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohPrimePosFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenefitsFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSeniorityFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSchedEditFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohFrozenPlacement() As Char
            ''' <summary>
            ''' EohTotSeniorityHrs takes offsets 98 to 101, four characters against eight in the
            ''' QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohTotSeniorityHrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohRateType() As Char
            ''' <summary>
            ''' EohRateType (102-103) and EohWorkCalendar (104-105) come before EohSalYears at
            ''' 106-109, which ends just before the first flag at 110.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohWorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohSalYears() As Char
            ''' <summary>
            ''' Sixty-four one-character flags occupy offsets 110 through 173, one character per
            ''' flag position.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_1() As Char
            ''' <summary>
            ''' Flag n sits at offset 109 + n, so EohBenMaskX_2 is at 111.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_32() As Char
            ''' <summary>
            ''' EohBenMaskX_33 is at offset 142 (109 + 33) and begins the second half of the flags.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_33() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_34() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_35() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_37() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_38() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_39() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_40() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_45() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_46() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_47() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_48() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_49() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_50() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_51() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_52() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_53() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_54() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_55() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_56() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_57() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_58() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_59() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_60() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_61() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_62() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_63() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_64() As Char
            ''' <summary>
            ''' EohLongBaseDate starts at offset 174 and EohAnnvBaseDate at 182, eight
            ''' characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohLongBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAnnvBaseDate() As Char
            ''' <summary>
            ''' Fills offsets 190 through 241, so the record totals 242 bytes. Changing this
            ''' width changes the record length the other conversions rely on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=52)> Friend EohRfu() As Char
            ''' <summary>
            ''' Converts the struct to one character per marshaled byte, so the result has the
            ''' same length as the record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) boxes the structure and returns its marshaled size, 242
                    ' for this layout. That value sizes both the byte array and the unmanaged
                    ' block.
                    Dim byteSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A VB array declaration gives the upper index, hence SizeOf minus one, so arr
                    ' holds exactly 242 bytes.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal does not zero the block, so its contents come only from
                    ' StructureToPtr below.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(byteSize)
                    ' Each Char array is written as its fixed SizeConst width in single bytes.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Exactly byteSize bytes are copied, so arr receives the whole record and
                        ' nothing past it.
                        Marshal.Copy(ptr, arr, 0, byteSize)
                        ' The unmanaged block is released before the string is built, so only the
                        ' managed byte copy is used afterwards.
                    Finally
                        ' Finally runs whether the write and copy succeed or throw, so the block
                        ' is released on both paths.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The 242-byte array becomes a 242-character string, which FromString can read
                    ' back column for column.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The dialog is modal, so the throw below runs only after the user closes
                    ' it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException. Only its
                    ' message and stack trace text reach the caller.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from str and returns it. Me supplies only the type and is
            ''' not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' byteSize is the record length in bytes and also serves as the pad width in
                    ' characters. These agree when each character converts to one ANSI byte.
                    Dim byteSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Copies str as ANSI bytes with a terminating zero. The struct below is
                    ' read as a full SizeOf bytes from this buffer, so a shorter str is
                    ' first padded with spaces to the record width in characters.
                    Dim bytes As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(byteSize)))
                    ' Each field takes the next SizeConst bytes in order, so a string produced
                    ' by AsString restores the same field values.
                    Dim t As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(bytes, Me.GetType), HPStruct)
                    ' StringToHGlobalAnsi allocates its buffer the way AllocHGlobal does, so
                    ' FreeHGlobal is the matching release. By this point t already holds its own
                    ' copy of the field data.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(bytes)
                    ' A new value is returned and Me is not updated. The public FromString keeps
                    ' the result by assigning it back into the shared sHPInt.
                    Return t
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character, so the string length always equals the array
            ''' length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size comes from the shared sHPInt, not from byteArray, and is used only
                    ' when byteArray is Nothing.
                    Dim byteSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A missing array yields a blank record of spaces, sized by
                    ' Marshal.SizeOf, rather than an empty string.
                    If byteArray Is Nothing Then Return New String(Space(1), byteSize)
                    ' The string starts empty, so an empty array gives an empty string rather than
                    ' a blank record.
                    Dim rtn As String = ""
                    ' Each pass appends one character, so a 242-byte array produces a
                    ' 242-character string.
                    For Each b As Byte In byteArray
                        ' Bytes 0 through 127 become the matching ASCII character. Higher
                        ' bytes are mapped through the current ANSI code page, so a round trip
                        ' through FromString keeps them only when the same code page is in
                        ' effect.
                        rtn = rtn & Chr(b)
                    Next
                    Return rtn
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding is UTF-16 and gives two bytes per character. For example, a
            ''' 242-character record string becomes 484 bytes, twice the marshaled width.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' GetBytes adds no byte order mark, so the output is exactly two bytes per
                    ' UTF-16 code unit of str.
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' A Nothing str makes GetBytes throw ArgumentNullException. The Catch below
                    ' reports it in a dialog and rethrows it as an ApplicationException.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
