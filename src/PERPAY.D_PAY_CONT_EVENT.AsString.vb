Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Math

Partial Public Class PERPAY


    Partial Public Structure D_PAY_CONT_EVENT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' This builds the fixed-width text of this pay contract event in one of two layouts.
        ''' "QDBI" fills sQDBIInt, and any other format fills sHPInt. The two field sets differ.
        ''' Only the legacy record carries ESsn0, EDist1, ESsn10, ESsn1, EDist2, ESsn20, DSsn2,
        ''' EYear2 and ERfu. Only the newer record carries EWrNo. Widths and numeric converters
        ''' also differ for several shared fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is trimmed and upper-cased, so "qdbi" and " QDBI " both select
            ' the newer layout. Any other value, including an empty or misspelled name,
            ' selects the legacy layout. No format name is rejected.
            Select Case Trim(UCase(DataFormatString))
                ' Only this exact normalized text reaches the newer layout. Trim removes leading
                ' and trailing spaces but not inner ones, so "QD BI" or "QDBI2" fall to Case Else
                ' and get the legacy record. Select Case compares whole strings, so a prefix such
                ' as "QDB" does not match either.
                Case "QDBI"
                    ' This branch writes only sQDBIInt, and sHPInt keeps whatever an earlier
                    ' legacy call left in it. The fields are assigned one at a time, so if one
                    ' fails part-way through, the fields before it already hold this call's values
                    ' and the fields after it keep their earlier values. No string is returned in
                    ' that case.
                    Try
                        ' Each assignment below writes directly into sQDBIInt. Every field
                        ' assigned here is overwritten on each call, so its value depends only
                        ' on the current members.
                        With sQDBIInt
                            ' EDiSsn is the only member in either layout that goes through
                            ' InflateString, with the literal "0" and False as extra arguments.
                            ' Its width appears three times across the two arms, in PadRight(3),
                            ' the width argument 3 and Space(3), and all three must change
                            ' together.
                            If EDiSsn IsNot Nothing Then
                                ' PadRight only lengthens and never shortens. A value longer
                                ' than the field width reaches the converter at full length,
                                ' and the width passed alongside decides what happens to the
                                ' excess. This applies to every PadRight call in this method.
                                ' EDiSsn is three characters wide here but two in the legacy
                                ' layout.
                                .EDiSsn = QSSHPNET.InflateString(EDiSsn.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                ' A missing EDiSsn is sent as three spaces through the same
                                ' InflateString call as a real value, with the same "0" and
                                ' False arguments.
                                .EDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            ' Numeric members are passed without a null check. How Nothing or
                            ' non-numeric input is treated is up to the converter. An
                            ' exception thrown there ends in the Catch below.
                            .ESsn = QSSHPNET.VarToHPUnsignedNum(ESsn, 9, 0)
                            ' Both arms of this If pass the same "XXXX" pattern, so a real year
                            ' and a missing one go through one conversion path and differ only in
                            ' the input text. The result becomes a character array, like the plain
                            ' string fields.
                            If EYear IsNot Nothing Then
                                ' In this layout the year is four characters wide and goes
                                ' through the year converter with the "XXXX" pattern. The
                                ' legacy layout writes EYear as a two-character plain string.
                                ' PadRight(2) there does not shorten a four-character year.
                                .EYear = QSSHPNET.VBStrToQDBIYear(EYear.PadRight(4), "XXXX").ToCharArray
                            Else
                                ' Four spaces, not Nothing, reach the year converter here. The
                                ' text written for a missing year is whatever that converter makes
                                ' of blank input.
                                .EYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            End If
                            ' The width 2 is written three times for this member: PadRight(2), the
                            ' converter width and Space(2). For example "A" becomes "A " before
                            ' conversion and Nothing becomes two spaces, so both arms hand the
                            ' converter strings of equal length.
                            If EContractType IsNot Nothing Then
                                ' A Nothing string is replaced by blanks of the field width,
                                ' so the converter never receives a null string. A non-null
                                ' string shorter than the width is space-padded on the right.
                                ' The remaining string fields in both branches follow this
                                ' rule, except EPayrollBegN, EPayrollEndN and EDiSsn in this
                                ' layout.
                                .EContractType = QSSHPNET.VBStrToHPStr(EContractType.PadRight(2), 2).ToCharArray
                            Else
                                .EContractType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EContractType, EContractNo and EContractNoRev are all two characters
                            ' wide and handled the same way in both layouts. A width change for
                            ' any of them touches the PadRight count, the converter width and the
                            ' Space count in each branch.
                            If EContractNo IsNot Nothing Then
                                ' For example "3" is sent as "3 " and "12" as "12". A value that
                                ' looks numeric is still padded on the right with a space, not on
                                ' the left with zeros.
                                .EContractNo = QSSHPNET.VBStrToHPStr(EContractNo.PadRight(2), 2).ToCharArray
                            Else
                                .EContractNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The order of these assignments does not affect the result. Each
                            ' statement writes its own field and none reads another, so where a
                            ' field appears in the returned text is decided by the record's
                            ' AsString, not by the place it is assigned here.
                            If EContractNoRev IsNot Nothing Then
                                .EContractNoRev = QSSHPNET.VBStrToHPStr(EContractNoRev.PadRight(2), 2).ToCharArray
                            Else
                                .EContractNoRev = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If EAuditId IsNot Nothing Then
                                ' EAuditId is eight characters wide here but only four in the
                                ' legacy layout. The same eight-character value given to the
                                ' legacy branch is not shortened by PadRight(4).
                                .EAuditId = QSSHPNET.VBStrToHPStr(EAuditId.PadRight(8), 8).ToCharArray
                            Else
                                ' A missing id is sent as eight spaces here, twice the four spaces
                                ' the legacy branch uses.
                                .EAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Dates in this layout go through VBDateToHPUnsignedNum. The
                            ' legacy layout uses VBDateToCOMP for the same members. The two
                            ' records encode dates differently and cannot be read with each
                            ' other's decoder. The same applies to EDateBegin, EDateEnd and
                            ' EDateUploaded.
                            .EAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EAuditDate)
                            ' Both layouts give EAuditTime eight digits and no decimals, but
                            ' they use different converters: VarToHPUnsignedNum here and
                            ' VarToCOMP in the legacy layout.
                            .EAuditTime = QSSHPNET.VarToHPUnsignedNum(EAuditTime, 8, 0)
                            ' ESeqNo is handled as text, so "12" becomes "12" followed by two
                            ' spaces, not "0012". In this layout only EPayrollBegN and
                            ' EPayrollEndN get zero padding.
                            If ESeqNo IsNot Nothing Then
                                .ESeqNo = QSSHPNET.VBStrToHPStr(ESeqNo.PadRight(4), 4).ToCharArray
                            Else
                                .ESeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' EType is four characters wide in both layouts and uses the same
                            ' converter and padding in each.
                            If EType IsNot Nothing Then
                                .EType = QSSHPNET.VBStrToHPStr(EType.PadRight(4), 4).ToCharArray
                            Else
                                .EType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' EPosition and ESsn are the only numeric members that use the
                            ' same converter and arguments in both layouts. Every other
                            ' numeric member changes converter between the branches.
                            .EPosition = QSSHPNET.VarToHPUnsignedNum(EPosition, 6, 0)
                            ' ERate and EUnits use the signed converter with 5,2 here and
                            ' VarToCOMP3 with the same 5,2 in the legacy layout. Keep the
                            ' argument pairs in step if either field changes.
                            .ERate = QSSHPNET.VarToQDBISignedNum(ERate, 5, 2)
                            ' EUnits takes the same 5,2 pair as ERate. Like every numeric member,
                            ' it is passed as it is, with no Nothing test and no padding, so only
                            ' the converter fits it to the width.
                            .EUnits = QSSHPNET.VarToQDBISignedNum(EUnits, 5, 2)
                            ' This is a one-character field. "H" stays "H", while "" and Nothing
                            ' both become a single space. The same holds for EUnitType, EStatus,
                            ' EAccts, ESui, EBen and EFicaGroup.
                            If ERateType IsNot Nothing Then
                                .ERateType = QSSHPNET.VBStrToHPStr(ERateType.PadRight(1), 1).ToCharArray
                            Else
                                .ERateType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EUnitType IsNot Nothing Then
                                .EUnitType = QSSHPNET.VBStrToHPStr(EUnitType.PadRight(1), 1).ToCharArray
                            Else
                                .EUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' EPayType is four characters wide in both layouts, so "AB" becomes
                            ' "AB" followed by two spaces.
                            If EPayType IsNot Nothing Then
                                .EPayType = QSSHPNET.VBStrToHPStr(EPayType.PadRight(4), 4).ToCharArray
                            Else
                                .EPayType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' EStaDedProfile and EPaySchedule are both six characters wide in both
                            ' layouts. For example "X1" becomes "X1" followed by four spaces.
                            If EStaDedProfile IsNot Nothing Then
                                .EStaDedProfile = QSSHPNET.VBStrToHPStr(EStaDedProfile.PadRight(6), 6).ToCharArray
                            Else
                                .EStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If
                            If EPaySchedule IsNot Nothing Then
                                .EPaySchedule = QSSHPNET.VBStrToHPStr(EPaySchedule.PadRight(6), 6).ToCharArray
                            Else
                                .EPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If
                            ' PadLeft, like PadRight, only lengthens. A three-character value
                            ' "123" reaches the converter at full length with width 2, and the
                            ' converter alone decides what happens to the extra character.
                            If EPayrollBegN IsNot Nothing Then
                                ' The pad character is "0" and it goes on the left. So a
                                ' one-character value "5" becomes "05", and a
                                ' two-character value passes through unchanged. The legacy
                                ' branch pads this field with spaces, giving "5 ".
                                .EPayrollBegN = QSSHPNET.VBStrToHPStr(EPayrollBegN.PadLeft(2, "0"c), 2).ToCharArray
                            Else
                                ' In this layout a missing value is written as "00". The
                                ' legacy layout writes two spaces for the same case, so a
                                ' reader of this record should not expect blanks here.
                                .EPayrollBegN = QSSHPNET.VBStrToHPStr("00", 2).ToCharArray
                            End If
                            ' An empty string is not Nothing, so "" takes this arm and PadLeft
                            ' turns it into "00", the same text the Else arm writes. EPayrollBegN
                            ' behaves the same way.
                            If EPayrollEndN IsNot Nothing Then
                                ' This uses the same left-side zero padding as EPayrollBegN,
                                ' so "7" becomes "07" and Nothing becomes "00".
                                .EPayrollEndN = QSSHPNET.VBStrToHPStr(EPayrollEndN.PadLeft(2, "0"c), 2).ToCharArray
                            Else
                                ' The literal "00" is already two characters long, so it is passed
                                ' without padding.
                                .EPayrollEndN = QSSHPNET.VBStrToHPStr("00", 2).ToCharArray
                            End If
                            ' ERetBase, EContractPay and EFtdPaid all use 9,2 in both layouts.
                            .ERetBase = QSSHPNET.VarToQDBISignedNum(ERetBase, 9, 2)
                            ' ERetCodes is eight characters wide in both layouts, so "A" becomes
                            ' "A" followed by seven spaces.
                            If ERetCodes IsNot Nothing Then
                                .ERetCodes = QSSHPNET.VBStrToHPStr(ERetCodes.PadRight(8), 8).ToCharArray
                            Else
                                .ERetCodes = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' EWorkSched is four characters wide in both layouts.
                            If EWorkSched IsNot Nothing Then
                                .EWorkSched = QSSHPNET.VBStrToHPStr(EWorkSched.PadRight(4), 4).ToCharArray
                            Else
                                .EWorkSched = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' EDateBegin and EDateEnd are converted independently. Nothing here
                            ' compares them, so an end date earlier than the begin date is written
                            ' as given.
                            .EDateBegin = QSSHPNET.VBDateToHPUnsignedNum(EDateBegin)
                            .EDateEnd = QSSHPNET.VBDateToHPUnsignedNum(EDateEnd)
                            ' EContractPay and EFtdPaid use the same signed converter and 9,2 pair
                            ' as ERetBase, so all three amounts share one format in this record.
                            .EContractPay = QSSHPNET.VarToQDBISignedNum(EContractPay, 9, 2)
                            .EFtdPaid = QSSHPNET.VarToQDBISignedNum(EFtdPaid, 9, 2)
                            ' EPctDetail is the only member passed 3,8, and the legacy layout
                            ' passes the same pair.
                            .EPctDetail = QSSHPNET.VarToQDBISignedNum(EPctDetail, 3, 8)
                            ' This is the last of the four dates in this layout, after EAuditDate,
                            ' EDateBegin and EDateEnd. None of the four date calls passes a width,
                            ' so the converter alone sets how wide each date field is.
                            .EDateUploaded = QSSHPNET.VBDateToHPUnsignedNum(EDateUploaded)
                            ' EUploadSeq is text padded on the right, so "7" becomes "7 ".
                            ' EPayrollBegN would write the same "7" as "07".
                            If EUploadSeq IsNot Nothing Then
                                .EUploadSeq = QSSHPNET.VBStrToHPStr(EUploadSeq.PadRight(2), 2).ToCharArray
                            Else
                                .EUploadSeq = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EStatus, EAccts, ESui, EBen and EFicaGroup are one-character text
                            ' fields handled the same way in both layouts. No case conversion is
                            ' applied, so "y" is written as "y", unlike the format name, which is
                            ' upper-cased.
                            If EStatus IsNot Nothing Then
                                .EStatus = QSSHPNET.VBStrToHPStr(EStatus.PadRight(1), 1).ToCharArray
                            Else
                                .EStatus = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EAccts IsNot Nothing Then
                                .EAccts = QSSHPNET.VBStrToHPStr(EAccts.PadRight(1), 1).ToCharArray
                            Else
                                .EAccts = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If ESui IsNot Nothing Then
                                .ESui = QSSHPNET.VBStrToHPStr(ESui.PadRight(1), 1).ToCharArray
                            Else
                                .ESui = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EBen IsNot Nothing Then
                                .EBen = QSSHPNET.VBStrToHPStr(EBen.PadRight(1), 1).ToCharArray
                            Else
                                .EBen = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EFicaGroup IsNot Nothing Then
                                .EFicaGroup = QSSHPNET.VBStrToHPStr(EFicaGroup.PadRight(1), 1).ToCharArray
                            Else
                                .EFicaGroup = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' Nothing and "" end up the same here, because PadRight(15) turns ""
                            ' into fifteen spaces, the same string as Space(15).
                            If EMf IsNot Nothing Then
                                ' EMf is fifteen characters wide in both layouts.
                                .EMf = QSSHPNET.VBStrToHPStr(EMf.PadRight(15), 15).ToCharArray
                            Else
                                .EMf = QSSHPNET.VBStrToHPStr(Space(15), 15).ToCharArray
                            End If
                            ' EPayment is read at indexes 0 through 51 with no length check.
                            ' The array must exist and hold at least 52 elements. If it is
                            ' Nothing or shorter, the exception is raised inside this Try and
                            ' reaches the caller as the ApplicationException below, after the
                            ' message box. Index i fills EPayment_(i+1), so EPayment(0) goes
                            ' to EPayment_1.
                            If EPayment(0) IsNot Nothing Then
                                ' The EPayment array is only read in this method, never written,
                                ' so building either layout leaves the caller's flags unchanged.
                                .EPayment_1 = QSSHPNET.VBStrToHPStr(EPayment(0).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(1) IsNot Nothing Then
                                .EPayment_2 = QSSHPNET.VBStrToHPStr(EPayment(1).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(2) IsNot Nothing Then
                                .EPayment_3 = QSSHPNET.VBStrToHPStr(EPayment(2).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(3) IsNot Nothing Then
                                .EPayment_4 = QSSHPNET.VBStrToHPStr(EPayment(3).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(4) IsNot Nothing Then
                                ' Each flag is tested on its own. A Nothing at index 4 blanks only
                                ' EPayment_5 and does not affect its neighbours.
                                .EPayment_5 = QSSHPNET.VBStrToHPStr(EPayment(4).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_5 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(5) IsNot Nothing Then
                                .EPayment_6 = QSSHPNET.VBStrToHPStr(EPayment(5).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_6 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(6) IsNot Nothing Then
                                .EPayment_7 = QSSHPNET.VBStrToHPStr(EPayment(6).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_7 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(7) IsNot Nothing Then
                                .EPayment_8 = QSSHPNET.VBStrToHPStr(EPayment(7).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_8 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(8) IsNot Nothing Then
                                ' A flag holding a single space is written exactly like a missing
                                ' one, since both end as " ". A reader of the record cannot tell
                                ' the two apart.
                                .EPayment_9 = QSSHPNET.VBStrToHPStr(EPayment(8).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_9 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(9) IsNot Nothing Then
                                .EPayment_10 = QSSHPNET.VBStrToHPStr(EPayment(9).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_10 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(10) IsNot Nothing Then
                                .EPayment_11 = QSSHPNET.VBStrToHPStr(EPayment(10).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_11 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(11) IsNot Nothing Then
                                .EPayment_12 = QSSHPNET.VBStrToHPStr(EPayment(11).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_12 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' The IsNot Nothing test looks at the element, not at the array. It
                            ' keeps PadRight from being called on a null element, but it cannot
                            ' guard the indexing, which fails first if the array itself is
                            ' missing.
                            If EPayment(12) IsNot Nothing Then
                                .EPayment_13 = QSSHPNET.VBStrToHPStr(EPayment(12).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_13 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(13) IsNot Nothing Then
                                .EPayment_14 = QSSHPNET.VBStrToHPStr(EPayment(13).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_14 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(14) IsNot Nothing Then
                                .EPayment_15 = QSSHPNET.VBStrToHPStr(EPayment(14).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_15 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(15) IsNot Nothing Then
                                .EPayment_16 = QSSHPNET.VBStrToHPStr(EPayment(15).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_16 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' Each target is a separately named field, EPayment_1 to EPayment_52,
                            ' so the flags are copied by written-out blocks rather than by a loop
                            ' over the array.
                            If EPayment(16) IsNot Nothing Then
                                .EPayment_17 = QSSHPNET.VBStrToHPStr(EPayment(16).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_17 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(17) IsNot Nothing Then
                                .EPayment_18 = QSSHPNET.VBStrToHPStr(EPayment(17).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_18 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(18) IsNot Nothing Then
                                .EPayment_19 = QSSHPNET.VBStrToHPStr(EPayment(18).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_19 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(19) IsNot Nothing Then
                                .EPayment_20 = QSSHPNET.VBStrToHPStr(EPayment(19).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_20 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' A value is never split across fields. Index 20 feeds only
                            ' EPayment_21, whatever its length.
                            If EPayment(20) IsNot Nothing Then
                                .EPayment_21 = QSSHPNET.VBStrToHPStr(EPayment(20).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_21 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(21) IsNot Nothing Then
                                .EPayment_22 = QSSHPNET.VBStrToHPStr(EPayment(21).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_22 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(22) IsNot Nothing Then
                                .EPayment_23 = QSSHPNET.VBStrToHPStr(EPayment(22).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_23 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(23) IsNot Nothing Then
                                .EPayment_24 = QSSHPNET.VBStrToHPStr(EPayment(23).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_24 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(24) IsNot Nothing Then
                                .EPayment_25 = QSSHPNET.VBStrToHPStr(EPayment(24).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_25 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(25) IsNot Nothing Then
                                .EPayment_26 = QSSHPNET.VBStrToHPStr(EPayment(25).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_26 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(26) IsNot Nothing Then
                                .EPayment_27 = QSSHPNET.VBStrToHPStr(EPayment(26).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_27 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(27) IsNot Nothing Then
                                .EPayment_28 = QSSHPNET.VBStrToHPStr(EPayment(27).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_28 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' No check is made on a flag's content. "Y", "N", "1" or any other
                            ' character is passed to the converter unchanged.
                            If EPayment(28) IsNot Nothing Then
                                .EPayment_29 = QSSHPNET.VBStrToHPStr(EPayment(28).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_29 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(29) IsNot Nothing Then
                                .EPayment_30 = QSSHPNET.VBStrToHPStr(EPayment(29).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_30 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(30) IsNot Nothing Then
                                .EPayment_31 = QSSHPNET.VBStrToHPStr(EPayment(30).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_31 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(31) IsNot Nothing Then
                                .EPayment_32 = QSSHPNET.VBStrToHPStr(EPayment(31).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_32 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(32) IsNot Nothing Then
                                .EPayment_33 = QSSHPNET.VBStrToHPStr(EPayment(32).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_33 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(33) IsNot Nothing Then
                                .EPayment_34 = QSSHPNET.VBStrToHPStr(EPayment(33).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_34 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(34) IsNot Nothing Then
                                .EPayment_35 = QSSHPNET.VBStrToHPStr(EPayment(34).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_35 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(35) IsNot Nothing Then
                                .EPayment_36 = QSSHPNET.VBStrToHPStr(EPayment(35).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_36 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(36) IsNot Nothing Then
                                .EPayment_37 = QSSHPNET.VBStrToHPStr(EPayment(36).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_37 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(37) IsNot Nothing Then
                                .EPayment_38 = QSSHPNET.VBStrToHPStr(EPayment(37).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_38 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(38) IsNot Nothing Then
                                .EPayment_39 = QSSHPNET.VBStrToHPStr(EPayment(38).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_39 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(39) IsNot Nothing Then
                                .EPayment_40 = QSSHPNET.VBStrToHPStr(EPayment(39).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_40 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' With an array of only 40 elements (indexes 0 to 39), this read of
                            ' index 40 is the first to throw. By then EPayment_1 to EPayment_40
                            ' have been written, and EWrNo, which comes after the flags, is never
                            ' reached.
                            If EPayment(40) IsNot Nothing Then
                                .EPayment_41 = QSSHPNET.VBStrToHPStr(EPayment(40).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_41 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(41) IsNot Nothing Then
                                .EPayment_42 = QSSHPNET.VBStrToHPStr(EPayment(41).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_42 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(42) IsNot Nothing Then
                                .EPayment_43 = QSSHPNET.VBStrToHPStr(EPayment(42).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_43 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(43) IsNot Nothing Then
                                .EPayment_44 = QSSHPNET.VBStrToHPStr(EPayment(43).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_44 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(44) IsNot Nothing Then
                                .EPayment_45 = QSSHPNET.VBStrToHPStr(EPayment(44).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_45 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(45) IsNot Nothing Then
                                .EPayment_46 = QSSHPNET.VBStrToHPStr(EPayment(45).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_46 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(46) IsNot Nothing Then
                                .EPayment_47 = QSSHPNET.VBStrToHPStr(EPayment(46).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_47 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(47) IsNot Nothing Then
                                .EPayment_48 = QSSHPNET.VBStrToHPStr(EPayment(47).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_48 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(48) IsNot Nothing Then
                                .EPayment_49 = QSSHPNET.VBStrToHPStr(EPayment(48).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_49 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(49) IsNot Nothing Then
                                .EPayment_50 = QSSHPNET.VBStrToHPStr(EPayment(49).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_50 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' An array declared as Dim a(51) As String has indexes 0 to 51,
                            ' exactly the 52 elements read here. Dim a(52) has 53, and its last
                            ' element is never read.
                            If EPayment(50) IsNot Nothing Then
                                .EPayment_51 = QSSHPNET.VBStrToHPStr(EPayment(50).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_51 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' The last flag is index 51 and goes to EPayment_52. No index
                            ' beyond 51 is read.
                            If EPayment(51) IsNot Nothing Then
                                .EPayment_52 = QSSHPNET.VBStrToHPStr(EPayment(51).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_52 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' EWrNo is written only in this layout. The legacy record has no
                            ' slot for it and holds the 50-character ERfu in that part of the
                            ' member list instead.
                            .EWrNo = QSSHPNET.VarToHPUnsignedNum(EWrNo, 8, 0)
                            ' The return is inside the Try. A failure while building the final
                            ' string is reported the same way as a failure on any single
                            ' field.
                            Return .AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox shows a dialog and does not return until it is dismissed. The
                        ' throw on the next statement runs only after that.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString, , )
                        ' The caller receives only an ApplicationException. The original
                        ' exception is not attached as InnerException, so its type is lost and
                        ' its message and stack trace survive only as text. The text does not
                        ' name the layout or the field that failed.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString _
         & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every normalized name other than QDBI ends here, for example "" or "QDB", and
                ' each gets the same legacy record. Nothing in this branch depends on which name
                ' was passed.
                Case Else
                    ' This branch writes only sHPInt, so sQDBIInt is not touched by a legacy call
                    ' and keeps whatever an earlier QDBI call put there. As in the newer branch, a
                    ' failing field leaves the earlier fields of sHPInt already updated.
                    Try
                        ' This is the legacy layout, written into sHPInt. Compared with the
                        ' newer layout: EDiSsn, EYear and EAuditId are narrower, dates and
                        ' EAuditTime use the COMP converters, and decimal amounts use
                        ' VarToCOMP3. EPayrollBegN and EPayrollEndN are space-padded here. The
                        ' ESsn0, EDist1, ESsn10, ESsn1, EDist2, ESsn20, DSsn2, EYear2 and ERfu
                        ' fields are added.
                        With sHPInt
                            ' A three-character value "123", which the newer layout takes at full
                            ' width, reaches this converter unchanged with width 2.
                            If EDiSsn IsNot Nothing Then
                                ' EDiSsn is a plain two-character string here. It does not use
                                ' the three-character InflateString call of the newer layout.
                                .EDiSsn = QSSHPNET.VBStrToHPStr(EDiSsn.PadRight(2), 2).ToCharArray
                            Else
                                ' Two spaces here, where the newer layout sends three spaces
                                ' through InflateString.
                                .EDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' ESsn0, ESsn10 and ESsn20 are each one digit wide. ESsn, ESsn1
                            ' and DSsn2 are each nine digits wide. All six use the unsigned
                            ' converter with no decimals.
                            .ESsn0 = QSSHPNET.VarToHPUnsignedNum(ESsn0, 1, 0)
                            ' Of the six unsigned numbers in this block, only ESsn is also written
                            ' by the newer layout, with the same 9,0 pair.
                            .ESsn = QSSHPNET.VarToHPUnsignedNum(ESsn, 9, 0)
                            ' EDist1 and EDist2 are two-character text fields that exist only in
                            ' this layout, so "4" becomes "4 ".
                            If EDist1 IsNot Nothing Then
                                .EDist1 = QSSHPNET.VBStrToHPStr(EDist1.PadRight(2), 2).ToCharArray
                            Else
                                .EDist1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' ESsn10 is one digit wide. 7 fits, while 12 has two digits and how it
                            ' is treated at width 1 is up to the converter.
                            .ESsn10 = QSSHPNET.VarToHPUnsignedNum(ESsn10, 1, 0)
                            ' ESsn1 is nine digits wide, like ESsn and DSsn2.
                            .ESsn1 = QSSHPNET.VarToHPUnsignedNum(ESsn1, 9, 0)
                            ' Here EYear goes through the plain string converter rather than the
                            ' year converter with its "XXXX" pattern, so this layout applies no
                            ' year-specific conversion.
                            If EYear IsNot Nothing Then
                                .EYear = QSSHPNET.VBStrToHPStr(EYear.PadRight(2), 2).ToCharArray
                            Else
                                .EYear = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EDist2 comes after EYear and before the third one-digit and
                            ' nine-digit pair, ESsn20 and DSsn2.
                            If EDist2 IsNot Nothing Then
                                .EDist2 = QSSHPNET.VBStrToHPStr(EDist2.PadRight(2), 2).ToCharArray
                            Else
                                .EDist2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' ESsn20 is the third one-digit member, after ESsn0 and ESsn10, and
                            ' each of them is written with 1,0.
                            .ESsn20 = QSSHPNET.VarToHPUnsignedNum(ESsn20, 1, 0)
                            ' The source member here is DSsn2, and it is written to the record
                            ' field of the same name.
                            .DSsn2 = QSSHPNET.VarToHPUnsignedNum(DSsn2, 9, 0)
                            If EYear2 IsNot Nothing Then
                                ' EYear2 is two characters wide and exists only in this
                                ' layout.
                                .EYear2 = QSSHPNET.VBStrToHPStr(EYear2.PadRight(2), 2).ToCharArray
                            Else
                                .EYear2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' From EContractType onward this branch assigns the shared members in
                            ' the same order as the newer branch, so the two blocks can be
                            ' compared line by line.
                            If EContractType IsNot Nothing Then
                                .EContractType = QSSHPNET.VBStrToHPStr(EContractType.PadRight(2), 2).ToCharArray
                            Else
                                .EContractType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EContractNo is handled exactly as in the newer layout: two
                            ' characters, padded on the right with spaces.
                            If EContractNo IsNot Nothing Then
                                .EContractNo = QSSHPNET.VBStrToHPStr(EContractNo.PadRight(2), 2).ToCharArray
                            Else
                                .EContractNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If EContractNoRev IsNot Nothing Then
                                .EContractNoRev = QSSHPNET.VBStrToHPStr(EContractNoRev.PadRight(2), 2).ToCharArray
                            Else
                                .EContractNoRev = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' A three-character id "AB1" becomes "AB1 " here, while the newer
                            ' layout writes "AB1" followed by five spaces.
                            If EAuditId IsNot Nothing Then
                                ' EAuditId is four characters wide here, against eight in the
                                ' newer layout.
                                .EAuditId = QSSHPNET.VBStrToHPStr(EAuditId.PadRight(4), 4).ToCharArray
                            Else
                                .EAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' The COMP date converter used here does not match the newer
                            ' layout's date encoding. The same applies to EDateBegin, EDateEnd
                            ' and EDateUploaded below.
                            .EAuditDate = QSSHPNET.VBDateToCOMP(EAuditDate)
                            ' EAuditTime uses VarToCOMP with 8,0 here, while the newer layout
                            ' uses the unsigned text converter for it.
                            .EAuditTime = QSSHPNET.VarToCOMP(EAuditTime, 8, 0)
                            ' ESeqNo and EType are four characters wide in this layout, as in the
                            ' newer one.
                            If ESeqNo IsNot Nothing Then
                                .ESeqNo = QSSHPNET.VBStrToHPStr(ESeqNo.PadRight(4), 4).ToCharArray
                            Else
                                .ESeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If EType IsNot Nothing Then
                                .EType = QSSHPNET.VBStrToHPStr(EType.PadRight(4), 4).ToCharArray
                            Else
                                .EType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            .EPosition = QSSHPNET.VarToHPUnsignedNum(EPosition, 6, 0)
                            ' VarToCOMP3 receives the same 5,2 pair that the newer layout
                            ' passes to its signed converter.
                            .ERate = QSSHPNET.VarToCOMP3(ERate, 5, 2)
                            ' EUnits and ERate use one converter and one 5,2 pair here, just as
                            ' they share one converter and pair in the newer record.
                            .EUnits = QSSHPNET.VarToCOMP3(EUnits, 5, 2)
                            ' ERateType and EUnitType stay one character wide in this layout.
                            If ERateType IsNot Nothing Then
                                .ERateType = QSSHPNET.VBStrToHPStr(ERateType.PadRight(1), 1).ToCharArray
                            Else
                                .ERateType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EUnitType IsNot Nothing Then
                                .EUnitType = QSSHPNET.VBStrToHPStr(EUnitType.PadRight(1), 1).ToCharArray
                            Else
                                .EUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' EPayType is four characters wide here, as in the newer layout.
                            If EPayType IsNot Nothing Then
                                .EPayType = QSSHPNET.VBStrToHPStr(EPayType.PadRight(4), 4).ToCharArray
                            Else
                                .EPayType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' "X1" becomes "X1" followed by four spaces, the same as in the newer
                            ' layout.
                            If EStaDedProfile IsNot Nothing Then
                                .EStaDedProfile = QSSHPNET.VBStrToHPStr(EStaDedProfile.PadRight(6), 6).ToCharArray
                            Else
                                .EStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If
                            If EPaySchedule IsNot Nothing Then
                                .EPaySchedule = QSSHPNET.VBStrToHPStr(EPaySchedule.PadRight(6), 6).ToCharArray
                            Else
                                .EPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If
                            ' An empty string takes this arm, and PadRight(2) turns it into two
                            ' spaces, the same text as Nothing. In the newer layout, "" and
                            ' Nothing likewise both give "00".
                            If EPayrollBegN IsNot Nothing Then
                                ' This field is padded with spaces. "5" becomes "5 " and
                                ' Nothing becomes two spaces, unlike the "05" and "00" of the
                                ' newer layout.
                                .EPayrollBegN = QSSHPNET.VBStrToHPStr(EPayrollBegN.PadRight(2), 2).ToCharArray
                            Else
                                .EPayrollBegN = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EPayrollEndN uses the same space padding, so "7" becomes "7 " where
                            ' the newer layout writes "07".
                            If EPayrollEndN IsNot Nothing Then
                                .EPayrollEndN = QSSHPNET.VBStrToHPStr(EPayrollEndN.PadRight(2), 2).ToCharArray
                            Else
                                .EPayrollEndN = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' ERetBase, EContractPay and EFtdPaid use 9,2 here as in the newer
                            ' layout, and EPctDetail uses 3,8.
                            .ERetBase = QSSHPNET.VarToCOMP3(ERetBase, 9, 2)
                            ' ERetCodes keeps its width of 8 in this layout.
                            If ERetCodes IsNot Nothing Then
                                .ERetCodes = QSSHPNET.VBStrToHPStr(ERetCodes.PadRight(8), 8).ToCharArray
                            Else
                                .ERetCodes = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If EWorkSched IsNot Nothing Then
                                .EWorkSched = QSSHPNET.VBStrToHPStr(EWorkSched.PadRight(4), 4).ToCharArray
                            Else
                                .EWorkSched = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' EDateBegin and EDateEnd use the same COMP date converter as
                            ' EAuditDate. As in the newer branch, they are not compared with each
                            ' other.
                            .EDateBegin = QSSHPNET.VBDateToCOMP(EDateBegin)
                            .EDateEnd = QSSHPNET.VBDateToCOMP(EDateEnd)
                            ' EContractPay, EFtdPaid and ERetBase all use VarToCOMP3 with 9,2 in
                            ' this layout.
                            .EContractPay = QSSHPNET.VarToCOMP3(EContractPay, 9, 2)
                            .EFtdPaid = QSSHPNET.VarToCOMP3(EFtdPaid, 9, 2)
                            .EPctDetail = QSSHPNET.VarToCOMP3(EPctDetail, 3, 8)
                            ' This is the last of the four COMP dates in this layout.
                            .EDateUploaded = QSSHPNET.VBDateToCOMP(EDateUploaded)
                            ' EUploadSeq is two characters of text padded on the right, as in the
                            ' newer layout.
                            If EUploadSeq IsNot Nothing Then
                                .EUploadSeq = QSSHPNET.VBStrToHPStr(EUploadSeq.PadRight(2), 2).ToCharArray
                            Else
                                .EUploadSeq = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EStatus through EFicaGroup are the same one-character fields as in
                            ' the newer layout, with no case conversion.
                            If EStatus IsNot Nothing Then
                                .EStatus = QSSHPNET.VBStrToHPStr(EStatus.PadRight(1), 1).ToCharArray
                            Else
                                .EStatus = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EAccts IsNot Nothing Then
                                .EAccts = QSSHPNET.VBStrToHPStr(EAccts.PadRight(1), 1).ToCharArray
                            Else
                                .EAccts = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If ESui IsNot Nothing Then
                                .ESui = QSSHPNET.VBStrToHPStr(ESui.PadRight(1), 1).ToCharArray
                            Else
                                .ESui = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EBen IsNot Nothing Then
                                .EBen = QSSHPNET.VBStrToHPStr(EBen.PadRight(1), 1).ToCharArray
                            Else
                                .EBen = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EFicaGroup IsNot Nothing Then
                                .EFicaGroup = QSSHPNET.VBStrToHPStr(EFicaGroup.PadRight(1), 1).ToCharArray
                            Else
                                .EFicaGroup = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EMf IsNot Nothing Then
                                .EMf = QSSHPNET.VBStrToHPStr(EMf.PadRight(15), 15).ToCharArray
                            Else
                                .EMf = QSSHPNET.VBStrToHPStr(Space(15), 15).ToCharArray
                            End If
                            ' The legacy layout has the same rule: at least 52 elements, with
                            ' index i mapped to EPayment_(i+1). Adding or removing a flag
                            ' means changing both branches.
                            If EPayment(0) IsNot Nothing Then
                                ' This branch reads the same indexes from the start. Only one Case
                                ' runs per call, so each element is read once per call.
                                .EPayment_1 = QSSHPNET.VBStrToHPStr(EPayment(0).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(1) IsNot Nothing Then
                                .EPayment_2 = QSSHPNET.VBStrToHPStr(EPayment(1).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(2) IsNot Nothing Then
                                .EPayment_3 = QSSHPNET.VBStrToHPStr(EPayment(2).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(3) IsNot Nothing Then
                                .EPayment_4 = QSSHPNET.VBStrToHPStr(EPayment(3).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(4) IsNot Nothing Then
                                .EPayment_5 = QSSHPNET.VBStrToHPStr(EPayment(4).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_5 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(5) IsNot Nothing Then
                                .EPayment_6 = QSSHPNET.VBStrToHPStr(EPayment(5).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_6 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(6) IsNot Nothing Then
                                .EPayment_7 = QSSHPNET.VBStrToHPStr(EPayment(6).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_7 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(7) IsNot Nothing Then
                                .EPayment_8 = QSSHPNET.VBStrToHPStr(EPayment(7).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_8 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(8) IsNot Nothing Then
                                .EPayment_9 = QSSHPNET.VBStrToHPStr(EPayment(8).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_9 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(9) IsNot Nothing Then
                                .EPayment_10 = QSSHPNET.VBStrToHPStr(EPayment(9).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_10 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(10) IsNot Nothing Then
                                .EPayment_11 = QSSHPNET.VBStrToHPStr(EPayment(10).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_11 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(11) IsNot Nothing Then
                                .EPayment_12 = QSSHPNET.VBStrToHPStr(EPayment(11).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_12 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(12) IsNot Nothing Then
                                .EPayment_13 = QSSHPNET.VBStrToHPStr(EPayment(12).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_13 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(13) IsNot Nothing Then
                                .EPayment_14 = QSSHPNET.VBStrToHPStr(EPayment(13).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_14 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(14) IsNot Nothing Then
                                .EPayment_15 = QSSHPNET.VBStrToHPStr(EPayment(14).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_15 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(15) IsNot Nothing Then
                                .EPayment_16 = QSSHPNET.VBStrToHPStr(EPayment(15).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_16 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(16) IsNot Nothing Then
                                .EPayment_17 = QSSHPNET.VBStrToHPStr(EPayment(16).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_17 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(17) IsNot Nothing Then
                                .EPayment_18 = QSSHPNET.VBStrToHPStr(EPayment(17).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_18 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(18) IsNot Nothing Then
                                .EPayment_19 = QSSHPNET.VBStrToHPStr(EPayment(18).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_19 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(19) IsNot Nothing Then
                                .EPayment_20 = QSSHPNET.VBStrToHPStr(EPayment(19).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_20 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(20) IsNot Nothing Then
                                .EPayment_21 = QSSHPNET.VBStrToHPStr(EPayment(20).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_21 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(21) IsNot Nothing Then
                                .EPayment_22 = QSSHPNET.VBStrToHPStr(EPayment(21).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_22 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(22) IsNot Nothing Then
                                .EPayment_23 = QSSHPNET.VBStrToHPStr(EPayment(22).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_23 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(23) IsNot Nothing Then
                                .EPayment_24 = QSSHPNET.VBStrToHPStr(EPayment(23).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_24 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(24) IsNot Nothing Then
                                .EPayment_25 = QSSHPNET.VBStrToHPStr(EPayment(24).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_25 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(25) IsNot Nothing Then
                                .EPayment_26 = QSSHPNET.VBStrToHPStr(EPayment(25).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_26 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(26) IsNot Nothing Then
                                .EPayment_27 = QSSHPNET.VBStrToHPStr(EPayment(26).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_27 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(27) IsNot Nothing Then
                                .EPayment_28 = QSSHPNET.VBStrToHPStr(EPayment(27).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_28 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(28) IsNot Nothing Then
                                .EPayment_29 = QSSHPNET.VBStrToHPStr(EPayment(28).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_29 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(29) IsNot Nothing Then
                                .EPayment_30 = QSSHPNET.VBStrToHPStr(EPayment(29).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_30 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' A Nothing element is not an error here, because it is written as a
                            ' space. Only a missing array or one with fewer than 52 elements ends
                            ' the method.
                            If EPayment(30) IsNot Nothing Then
                                .EPayment_31 = QSSHPNET.VBStrToHPStr(EPayment(30).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_31 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(31) IsNot Nothing Then
                                .EPayment_32 = QSSHPNET.VBStrToHPStr(EPayment(31).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_32 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(32) IsNot Nothing Then
                                .EPayment_33 = QSSHPNET.VBStrToHPStr(EPayment(32).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_33 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(33) IsNot Nothing Then
                                .EPayment_34 = QSSHPNET.VBStrToHPStr(EPayment(33).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_34 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(34) IsNot Nothing Then
                                .EPayment_35 = QSSHPNET.VBStrToHPStr(EPayment(34).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_35 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(35) IsNot Nothing Then
                                .EPayment_36 = QSSHPNET.VBStrToHPStr(EPayment(35).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_36 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(36) IsNot Nothing Then
                                .EPayment_37 = QSSHPNET.VBStrToHPStr(EPayment(36).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_37 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(37) IsNot Nothing Then
                                .EPayment_38 = QSSHPNET.VBStrToHPStr(EPayment(37).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_38 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(38) IsNot Nothing Then
                                .EPayment_39 = QSSHPNET.VBStrToHPStr(EPayment(38).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_39 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(39) IsNot Nothing Then
                                .EPayment_40 = QSSHPNET.VBStrToHPStr(EPayment(39).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_40 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(40) IsNot Nothing Then
                                .EPayment_41 = QSSHPNET.VBStrToHPStr(EPayment(40).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_41 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(41) IsNot Nothing Then
                                .EPayment_42 = QSSHPNET.VBStrToHPStr(EPayment(41).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_42 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(42) IsNot Nothing Then
                                .EPayment_43 = QSSHPNET.VBStrToHPStr(EPayment(42).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_43 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(43) IsNot Nothing Then
                                .EPayment_44 = QSSHPNET.VBStrToHPStr(EPayment(43).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_44 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(44) IsNot Nothing Then
                                .EPayment_45 = QSSHPNET.VBStrToHPStr(EPayment(44).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_45 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' In this branch a short array also stops the method before ERfu is
                            ' written. With 45 elements, this read of index 45 is the first to
                            ' fail, after EPayment_1 to EPayment_45 have been set.
                            If EPayment(45) IsNot Nothing Then
                                .EPayment_46 = QSSHPNET.VBStrToHPStr(EPayment(45).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_46 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(46) IsNot Nothing Then
                                .EPayment_47 = QSSHPNET.VBStrToHPStr(EPayment(46).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_47 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(47) IsNot Nothing Then
                                .EPayment_48 = QSSHPNET.VBStrToHPStr(EPayment(47).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_48 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(48) IsNot Nothing Then
                                .EPayment_49 = QSSHPNET.VBStrToHPStr(EPayment(48).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_49 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(49) IsNot Nothing Then
                                .EPayment_50 = QSSHPNET.VBStrToHPStr(EPayment(49).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_50 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If EPayment(50) IsNot Nothing Then
                                .EPayment_51 = QSSHPNET.VBStrToHPStr(EPayment(50).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_51 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' The last flag is index 51 and goes to EPayment_52, matching the
                            ' newer layout.
                            If EPayment(51) IsNot Nothing Then
                                .EPayment_52 = QSSHPNET.VBStrToHPStr(EPayment(51).PadRight(1), 1).ToCharArray
                            Else
                                .EPayment_52 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' ERfu is text and is checked for Nothing, while EWrNo in the newer
                            ' branch is numeric and passed without a check. A caller that switches
                            ' between layouts must set a different member at the end of the
                            ' record.
                            If ERfu IsNot Nothing Then
                                ' ERfu is fifty characters wide and exists only in this
                                ' layout. Nothing becomes fifty spaces.
                                .ERfu = QSSHPNET.VBStrToHPStr(ERfu.PadRight(50), 50).ToCharArray
                            Else
                                .ERfu = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                            End If
                            ' As in the newer branch, the final string is built inside the
                            ' Try, so a failure there gets the same dialog and wrapped
                            ' exception.
                            Return .AsString
                        End With
                    Catch ex As Exception
                        ' This branch shows the same dialog and throws the same wrapped
                        ' ApplicationException as the newer layout. The message text is
                        ' identical, so it does not tell which layout was being built.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString, , )
                        ' The stack trace the caller sees on this ApplicationException begins at
                        ' this Throw in AsString. Where the failure actually happened is recorded
                        ' only inside the message string, after the "<stacktrace>" marker.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString _
         & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure


End Class
