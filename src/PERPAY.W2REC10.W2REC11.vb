Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    ''' <summary>
    ''' Mimics the QDBI database record layout
    ''' </summary>
    Partial Public Structure W2REC10
        Implements IMasterfileRetriever

        ''' <summary>
        ''' This is the fixed-width character image of the record in the QDBI store. Fields
        ''' follow one another in declaration order with no gaps. The number after each field is
        ''' its 1-based start position, and start plus SizeConst gives the next start: DiNo at 1
        ''' + 3 puts Ssn at 4, and Ssn at 4 + 9 puts EmpType at 13. AsString and FromString map
        ''' bytes purely by position, so reordering a field or changing a SizeConst moves every
        ''' later field.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' A structure with no StructLayout attribute is marshaled sequentially with the
            ''' ANSI character set. Each Char in a ByValArray therefore takes one byte, and
            ''' SizeConst is both the character width and the byte width of the field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char          '1 - W2REC10DiNoLoc thru position W2REC10DiNoLoc+W2REC10DiNoLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char           '4 - W2REC10SsnLoc thru position W2REC10SsnLoc+W2REC10SsnLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EmpType() As Char        '13 - W2REC10EmpTypeLoc thru position W2REC10EmpTypeLoc+W2REC10EmpTypeLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend ExtrefNo() As Char      '14 - W2REC10ExtrefNoLoc thru position W2REC10ExtrefNoLoc+W2REC10ExtrefNoLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TaxYear() As Char          '20 - W2REC10TaxYearLoc thru position W2REC10TaxYearLoc+W2REC10TaxYearLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChanged() As Char         '24 - W2REC10DateChangedLoc thru position W2REC10DateChangedLoc+W2REC10DateChangedLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend LastName() As Char        '32 - W2REC10LastNameLoc thru position W2REC10LastNameLoc+W2REC10LastNameLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend FirstName() As Char       '52 - W2REC10FirstNameLoc thru position W2REC10FirstNameLoc+W2REC10FirstNameLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Mi() As Char             '64 - W2REC10MiLoc thru position W2REC10MiLoc+W2REC10MiLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Suffix() As Char        '66 - W2REC10SuffixLoc thru position W2REC10SuffixLoc+W2REC10SuffixLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Street() As Char          '70 - W2REC10StreetLoc thru position W2REC10StreetLoc+W2REC10StreetLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend City() As Char         '100 - W2REC10CityLoc thru position W2REC10CityLoc+W2REC10CityLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend State() As Char        '118 - W2REC10StateLoc thru position W2REC10StateLoc+W2REC10StateLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ZipCode() As Char       '120 - W2REC10ZipCodeLoc thru position W2REC10ZipCodeLoc+W2REC10ZipCodeLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend ZipDash() As Char      '125 - W2REC10ZipDashLoc thru position W2REC10ZipDashLoc+W2REC10ZipDashLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ZipExt() As Char       '126 - W2REC10ZipExtLoc thru position W2REC10ZipExtLoc+W2REC10ZipExtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PcNo() As Char          '130 - W2REC10PcNoLoc thru position W2REC10PcNoLoc+W2REC10PcNoLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RetSystem() As Char      '132 - W2REC10RetSystemLoc thru position W2REC10RetSystemLoc+W2REC10RetSystemLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc() As Char     '134 - W2REC10PayLocLoc thru position W2REC10PayLocLoc+W2REC10PayLocLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc2() As Char    '138 - W2REC10PayLoc2Loc thru position W2REC10PayLoc2Loc+W2REC10PayLoc2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BirthYear() As Char     '142 - W2REC10BirthYearLoc thru position W2REC10BirthYearLoc+W2REC10BirthYearLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ExemSit() As Char         '146 - W2REC10ExemSitLoc thru position W2REC10ExemSitLoc+W2REC10ExemSitLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend EmpInfoRfu() As Char      '148 - W2REC10EmpInfoRfuLoc thru position W2REC10EmpInfoRfuLoc+W2REC10EmpInfoRfuLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend ControlDi() As Char       '184 - W2REC10ControlDiLoc thru position W2REC10ControlDiLoc+W2REC10ControlDiLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ControlSeq() As Char    '187 - W2REC10ControlSeqLoc thru position W2REC10ControlSeqLoc+W2REC10ControlSeqLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend StateCode() As Char       '192 - W2REC10StateCodeLoc thru position W2REC10StateCodeLoc+W2REC10StateCodeLen-1
            ''' <summary>
            ''' The one-character flags occupy positions 194 through 202, one position each, in
            ''' the order declared here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend HandEnteredFlag() As Char       '194 - W2REC10HandEnteredFlagLoc thru position W2REC10HandEnteredFlagLoc+W2REC10HandEnteredFlagLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetFlag() As Char       '195 - W2REC10RetFlagLen thru position W2REC10RetFlagLoc+W2REC10RetFlagLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SsnFlag() As Char      '196 - W2REC10SsnFlagLoc thru position W2REC10SsnFlagLoc+W2REC10SsnFlagLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend W23pSlFlag() As Char      '197 - W2REC10W23pSlFlagLoc thru position W2REC10W23pSlFlagLoc+W2REC10W23pSlFlagLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetplanFlag() As Char       '198 - W2REC10RetplanFlagLoc thru position W2REC10RetplanFlagLoc+W2REC10RetplanFlagLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StatEmployee() As Char      '199 - W2REC10StatEmployeeLoc thru position W2REC10StatEmployeeLoc+W2REC10StatEmployeeLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RecordSource() As Char      '200 - W2REC10RecordSourceLoc thru position W2REC10RecordSourceLoc+W2REC10RecordSourceLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StateGrossIsValid() As Char      '201 - W2REC10StateGrossIsValidLoc thru position W2REC10StateGrossIsValidLoc+W2REC10StateGrossIsValidLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuffixIsValid() As Char      '202 - W2REC10SuffixIsValidLoc thru position W2REC10SuffixIsValidLoc+W2REC10SuffixIsValidLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
            Friend FlagRfu() As Char         '203 - W2REC10FlagRfuLoc thru position W2REC10FlagRfuLoc+W2REC10FlagRfuLen-1
            ''' <summary>
            ''' Each money field is 10 characters wide, running from 214 through 453 in 24
            ''' consecutive slots. Here they stay text; W2REC11 holds the same positions as
            ''' Double.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FedGross() As Char        '214 - W2REC10FedGrossLoc thru position W2REC10FedGrossLoc+W2REC10FedGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FicaGross() As Char       '224 - W2REC10FicaGrossLoc thru position W2REC10FicaGrossLoc+W2REC10FicaGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fica() As Char            '234 - W2REC10FicaLoc thru position W2REC10FicaLoc+W2REC10FicaLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend MedicareGross() As Char   '244 - W2REC10MedicareGrossLoc thru position W2REC10MedicareGrossLoc+W2REC10MedicareGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Medicare() As Char        '254 - W2REC10MedicareLoc thru position W2REC10MedicareLoc+W2REC10MedicareLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fit() As Char             '264 - W2REC10FitLoc thru position W2REC10FitLoc+W2REC10FitLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sit() As Char             '274 - W2REC10SitLoc thru position W2REC10SitLoc+W2REC10SitLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sdi() As Char             '284 - W2REC10SdiLoc thru position W2REC10SdiLoc+W2REC10SdiLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eic() As Char             '294 - W2REC10EicLoc thru position W2REC10EicLoc+W2REC10EicLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CarAmount() As Char      '304 - W2REC10CarAmountLoc thru position W2REC10CarAmountLoc+W2REC10CarAmountLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FringeOther() As Char   '314 - W2REC10FringeOtherLoc thru position W2REC10FringeOtherLoc+W2REC10FringeOtherLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NtxGross() As Char    '324 - W2REC10NtxGrossLoc thru position W2REC10NtxGrossLoc+W2REC10NtxGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Gli() As Char             '334 - W2REC10GliLoc thru position W2REC10GliLoc+W2REC10GliLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sui() As Char             '344 - W2REC10SuiLoc thru position W2REC10SuiLoc+W2REC10SuiLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NqpNon457() As Char     '354 - W2REC10NqpNon457Loc thru position W2REC10NqpNon457Loc+W2REC10NqpNon457Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Nqp457() As Char         '364 - W2REC10Nqp457Loc thru position W2REC10Nqp457Loc+W2REC10Nqp457Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eme() As Char             '374 - W2REC10EmeLoc thru position W2REC10EmeLoc+W2REC10EmeLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend StateGross() As Char     '384 - W2REC10StateGrossLoc thru position W2REC10StateGrossLoc+W2REC10StateGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RetAddBack() As Char       '394 - W2REC10RetAddBackLoc thru position W2REC10RetAddBackLoc+W2REC10RetAddBackLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DepCare() As Char        '404 - W2REC10DepCareLoc thru position W2REC10DepCareLoc+W2REC10DepCareLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross1() As Char    '414 - W2REC10LocalGross1Loc thru position W2REC10LocalGross1Loc+W2REC10LocalGross1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax1() As Char    '424 - W2REC10LocalTax1Loc thru position W2REC10LocalTax1Loc+W2REC10LocalTax1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross2() As Char   '434 - W2REC10LocalGross2Loc thru position W2REC10LocalGross2Loc+W2REC10LocalGross2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax2() As Char   '444 - W2REC10LocalTax2Loc thru position W2REC10LocalTax2Loc+W2REC10LocalTax2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode1() As Char    '454 - W2REC10LocalCode1Loc thru position W2REC10LocalCode1Loc+W2REC10LocalCode1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode2() As Char   '456 - W2REC10LocalCode2Loc thru position W2REC10LocalCode2Loc+W2REC10LocalCode2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DcCode() As Char          '458 - W2REC10DcCodeLoc thru position W2REC10DcCodeLoc+W2REC10DcCodeLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpe() As Char          '459 - W2REC10DcEmpeLoc thru position W2REC10DcEmpeLoc+W2REC10DcEmpeLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpr() As Char          '469 - W2REC10DcEmprLoc thru position W2REC10DcEmprLoc+W2REC10DcEmprLen-1
            ''' <summary>
            ''' Each additional plan group is a 1-character code followed by two 10-character
            ''' amounts, 21 characters in all. Group 1 spans 479 to 499, group 2 spans 500 to
            ''' 520, and group 3 spans 521 to 541.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode1() As Char      '479 - W2REC10AddDcCode1Loc thru position W2REC10AddDcCode1Loc+W2REC10AddDcCode1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe1() As Char      '480 - W2REC10AddDcEmpe1Loc thru position W2REC10AddDcEmpe1Loc+W2REC10AddDcEmpe1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr1() As Char      '490 - W2REC10AddDcEmpr1Loc thru position W2REC10AddDcEmpr1Loc+W2REC10AddDcEmpr1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode2() As Char       '500 - W2REC10AddDcCode2Loc thru position W2REC10AddDcCode2Loc+W2REC10AddDcCode2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe2() As Char       '501 - W2REC10AddDcEmpe2Loc thru position W2REC10AddDcEmpe2Loc+W2REC10AddDcEmpe2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr2() As Char        '511 - W2REC10AddDcEmpr2Loc thru position W2REC10AddDcEmpr2Loc+W2REC10AddDcEmpr2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode3() As Char      '521 - W2REC10AddDcCode3Loc thru position W2REC10AddDcCode3Loc+W2REC10AddDcCode3Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe3() As Char      '522 - W2REC10AddDcEmpe3Loc thru position W2REC10AddDcEmpe3Loc+W2REC10AddDcEmpe3Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr3() As Char       '532 - W2REC10AddDcEmpr3Loc thru position W2REC10AddDcEmpr3Loc+W2REC10AddDcEmpr3Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SickPay() As Char  '542 - W2REC10SickPayLoc thru position W2REC10SickPayLoc+W2REC10SickPayLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret1Ts() As Char        '552 - W2REC10Ret1TsLoc thru position W2REC10Ret1TsLoc+W2REC10Ret1TsLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret2Ts() As Char         '562 - W2REC10Ret2TsLoc thru position W2REC10Ret2TsLoc+W2REC10Ret2TsLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret3Ts() As Char        '572 - W2REC10Ret3TsLoc thru position W2REC10Ret3TsLoc+W2REC10Ret3TsLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Section125() As Char    '582 - W2REC10Section125Loc thru position W2REC10Section125Loc+W2REC10Section125Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend OtherNtx() As Char        '592 - W2REC10OtherNtxLoc thru position W2REC10OtherNtxLoc+W2REC10OtherNtxLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollOasdi() As Char  '602 - W2REC10UncollOasdiLoc thru position W2REC10UncollOasdiLoc+W2REC10UncollOasdiLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollMedi() As Char  '612 - W2REC10UncollMediLoc thru position W2REC10UncollMediLoc+W2REC10UncollMediLen-1
            ''' <summary>
            ''' The two 2-character city codes take 622 to 625. Their gross and tax pairs follow
            ''' at 626 to 665, ten characters each, with city 1 before city 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode1() As Char  '622 - W2REC10CityCode1Loc thru position W2REC10CityCode1Loc+W2REC10CityCode1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode2() As Char  '624 - W2REC10CityCode2Loc thru position W2REC10CityCode2Loc+W2REC10CityCode2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross1() As Char            '626 - W2REC10CityGross1Loc thru position W2REC10CityGross1Loc+W2REC10CityGross1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax1() As Char            '636 - W2REC10CityTax1Loc thru position W2REC10CityTax1Loc+W2REC10CityTax1Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross2() As Char            '646 - W2REC10CityGross2Loc thru position W2REC10CityGross2Loc+W2REC10CityGross2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax2() As Char            '656 - W2REC10CityTax2Loc thru position W2REC10CityTax2Loc+W2REC10CityTax2Len-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FitAddbackGross() As Char      '666 - W2REC10FitAddbackGrossLoc thru position W2REC10FitAddbackGrossLoc+W2REC10FitAddbackGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHsa() As Char              '676 - W2REC10EmployerHsaLoc thru position W2REC10EmployerHsaLoc+W2REC10EmployerHsaLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SitAddbackGross() As Char      '686 - W2REC10SitAddbackGrossLoc thru position W2REC10SitAddbackGrossLoc+W2REC10SitAddbackGrossLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth401k() As Char     '696 - W2REC10Roth401kLoc thru position W2REC10Roth401kLoc+W2REC10Roth401kLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth403b() As Char      '706 - W2REC10Roth403bLoc thru position W2REC10Roth403bLoc+W2REC10Roth403bLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerMsa() As Char              '716 - W2REC10EmployerMsaLoc thru position W2REC10EmployerMsaLoc+W2REC10EmployerMsaLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Seber() As Char              '726 - W2REC10SeberLoc thru position W2REC10SeberLoc+W2REC10SeberLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AdoptionBen() As Char              '736 - W2REC10AdoptionBenLoc thru position W2REC10AdoptionBenLoc+W2REC10AdoptionBenLen-1
            ''' <summary>
            ''' These are ten 10-character slots, RfuAmt_1 through RfuAmt_10, covering positions
            ''' 746 through 845.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_1() As Char     '746 - W2REC10RfuAmtLoc_1 thru position W2REC10RfuAmtLoc_1+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_2() As Char     '756 - W2REC10RfuAmtLoc_2 thru position W2REC10RfuAmtLoc_2+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_3() As Char     '766 - W2REC10RfuAmtLoc_3 thru position W2REC10RfuAmtLoc_3+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_4() As Char     '776 - W2REC10RfuAmtLoc_4 thru position W2REC10RfuAmtLoc_4+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_5() As Char     '786 - W2REC10RfuAmtLoc_5 thru position W2REC10RfuAmtLoc_5+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_6() As Char     '796 - W2REC10RfuAmtLoc_6 thru position W2REC10RfuAmtLoc_6+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_7() As Char     '806 - W2REC10RfuAmtLoc_7 thru position W2REC10RfuAmtLoc_7+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_8() As Char     '816 - W2REC10RfuAmtLoc_8 thru position W2REC10RfuAmtLoc_8+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_9() As Char     '826 - W2REC10RfuAmtLoc_9 thru position W2REC10RfuAmtLoc_9+W2REC10RfuAmtLen-1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_10() As Char     '836 - W2REC10RfuAmtLoc_10 thru position W2REC10RfuAmtLoc_10+W2REC10RfuAmtLen-1
            ''' <summary>
            ''' These 179 characters fill positions 846 to 1024. The whole record is 1024
            ''' characters, and its marshaled size is 1024 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)>
            Friend Rfu() As Char               '846 - W2REC10RfuLoc thru position W2REC10RfuLoc+W2REC10RfuLen-1

            ''' <summary>
            ''' Produces the string form used by the record store, one character per layout
            ''' position, from the current field contents.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    'Fancy marshaling stuff that will convert a structure to a string
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is size - 1, so the array holds exactly size bytes and
                    ' Marshal.Copy fills it completely.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte    'create a byte array
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' StructureToPtr writes the layout into the unmanaged block field by
                    ' field, in declaration order. Each Char array becomes SizeConst bytes in
                    ' the ANSI code page. The block therefore holds the fixed-width record
                    ' position for position.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)         'converts the data in our structure to something in unmanaged memory, then we copy to our byte array
                        Marshal.Copy(ptr, arr, 0, size)
                        ' The block can be released here because arr already holds a managed copy
                        ' of every byte.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string has one character per
                    ' layout position (1024 here). Record position n is string index n-1.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box is shown before the rethrow, so an interactive session
                    ' waits on the user before the caller sees the error. The
                    ' ApplicationException carries the original message and stack trace only
                    ' as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a layout from a stored record string. Fields are filled strictly by
            ''' position: the first 3 characters go to DiNo, the next 9 to Ssn, and so on.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    'Fancy marshaling stuff that will convert a string into our structure
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes, one per character for a
                    ' single-byte code page, plus a terminating zero. PtrToStructure then
                    ' reads the layout's size in bytes from that block. A string made by
                    ' AsString has exactly that length, so AsString and FromString round-trip.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' This returns a new QDBIStruct and leaves the instance FromString is
                    ' called on unchanged, so callers must use the return value.
                    Dim sPacket As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The block can be released here because PtrToStructure has already copied
                    ' the bytes into the returned structure's arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return sPacket
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This turns marshaled layout bytes back into a record string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' The fallback length is the marshaled size of the QDBI layout, so a
                    ' Nothing input still yields a full-width record.
                    Dim lenRecord As Integer = Marshal.SizeOf(W2REC10.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a record of all spaces, the blank form of
                        ' every fixed-width field, instead of an error.
                        Return New String(CChar(Space(1)), lenRecord)
                    End If

                    Dim result As String = ""

                    ' An empty array skips the loop and returns "". Zero bytes become NUL
                    ' characters, not spaces, and stay in the result.
                    For Each b As Byte In byteArray
                        ' Chr maps 0 to 127 straight to ASCII and 128 to 255 through the
                        ' current ANSI code page. This keeps one character per byte, so the
                        ' length of the result equals the length of the array.
                        result &= Chr(b).ToString()
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Encoding.Unicode writes UTF-16 little-endian with two bytes per
                    ' character, so a 1024-character record gives 2048 bytes.
                    Return Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    ''' <summary>
    ''' Mimics the HP/QDBI database record layout
    ''' </summary>
    Partial Public Structure W2REC11
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Any data associated with this record
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' Any extra data associated with this record
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' True if this record has unsaved changes that have not been saved
        ''' </summary>
        Public IsDirty As Boolean


        ''' <summary>
        ''' DINO
        ''' </summary>
        Public DiNo As String '1 - W2REC11DiNoLoc thru position W2REC11DiNoLoc+W2REC11DiNoLen-1

        ''' <summary>
        ''' Filler used for HP database
        ''' </summary>
        Public Filler As Integer '1 - W2REC11FillerLoc thru position W2REC11FillerLoc+W2REC11FillerLen-1

        ''' <summary>
        ''' Social Security Number
        ''' </summary>
        Public Ssn As Integer '4 - W2REC11SsnLoc thru position W2REC11SsnLoc+W2REC11SsnLen-1

        ''' <summary>
        ''' Employee Type (never used)
        ''' </summary>
        Public EmpType As String        '13 - W2REC11EmpTypeLoc thru position W2REC11EmpTypeLoc+W2REC11EmpTypeLen-1

        ''' <summary>
        ''' External Reference Number
        ''' </summary>
        Public ExtrefNo As Integer      '14 - W2REC11ExtrefNoLoc thru position W2REC11ExtrefNoLoc+W2REC11ExtrefNoLen-1

        ''' <summary>
        ''' NOT USED
        ''' </summary>
        Public TaxYear As String          '20 - W2REC11TaxYearLoc thru position W2REC11TaxYearLoc+W2REC11TaxYearLen-1

        ''' <summary>
        ''' Date changed (MMDDYYYY)
        ''' </summary>
        Public DateChanged As Date         '24 - W2REC11DateChangedLoc thru position W2REC11DateChangedLoc+W2REC11DateChangedLen-1

        ''' <summary>
        ''' Employee's last name
        ''' </summary>
        Public LastName As String        '32 - W2REC11LastNameLoc thru position W2REC11LastNameLoc+W2REC11LastNameLen-1

        ''' <summary>
        ''' Employee's First Name
        ''' </summary>
        Public FirstName As String       '52 - W2REC11FirstNameLoc thru position W2REC11FirstNameLoc+W2REC11FirstNameLen-1

        ''' <summary>
        ''' Employee's Middle Initial
        ''' </summary>
        Public Mi As String             '64 - W2REC11MiLoc thru position W2REC11MiLoc+W2REC11MiLen-1

        ''' <summary>
        ''' Employee's Suffix
        ''' </summary>
        Public Suffix As String        '66 - W2REC11SuffixLoc thru position W2REC11SuffixLoc+W2REC11SuffixLen-1

        ''' <summary>
        ''' Employee's Street address
        ''' </summary>
        Public Street As String          '70 - W2REC11StreetLoc thru position W2REC11StreetLoc+W2REC11StreetLen-1

        ''' <summary>
        ''' Employee's City of Residence
        ''' </summary>
        Public City As String         '100 - W2REC11CityLoc thru position W2REC11CityLoc+W2REC11CityLen-1

        ''' <summary>
        ''' Employeee's State of residence
        ''' </summary>
        Public State As String        '118 - W2REC11StateLoc thru position W2REC11StateLoc+W2REC11StateLen-1

        ''' <summary>
        ''' Employee's 5-digit ZIP Code
        ''' </summary>
        Public ZipCode As String       '120 - W2REC11ZipCodeLoc thru position W2REC11ZipCodeLoc+W2REC11ZipCodeLen-1

        ''' <summary>
        ''' Employeees ZIP-4 '-'
        ''' </summary>
        Public ZipDash As String      '125 - W2REC11ZipDashLoc thru position W2REC11ZipDashLoc+W2REC11ZipDashLen-1

        ''' <summary>
        ''' Employee's ZIP-4 Code extension
        ''' </summary>
        Public ZipExt As String       '126 - W2REC11ZipExtLoc thru position W2REC11ZipExtLoc+W2REC11ZipExtLen-1

        ''' <summary>
        ''' Pension/Cost Center (one digit = one character)
        ''' </summary>
        Public PcNo As String          '130 - W2REC11PcNoLoc thru position W2REC11PcNoLoc+W2REC11PcNoLen-1

        ''' <summary>
        ''' Retirement System
        ''' </summary>
        Public RetSystem As String      '132 - W2REC11RetSystemLoc thru position W2REC11RetSystemLoc+W2REC11RetSystemLen-1

        ''' <summary>
        ''' Entity/Agency Code (one digit = one character)
        ''' </summary>
        Public PayLoc As String     '134 - W2REC11PayLocLoc thru position W2REC11PayLocLoc+W2REC11PayLocLen-1

        ''' <summary>
        ''' Sub-Entity/Agency Code (one digit = one character)
        ''' </summary>
        Public PayLoc2 As String    '138 - W2REC11PayLoc2Loc thru position W2REC11PayLoc2Loc+W2REC11PayLoc2Len-1

        ''' <summary>
        ''' Birth Year
        ''' </summary>
        Public BirthYear As String     '142 - W2REC11BirthYearLoc thru position W2REC11BirthYearLoc+W2REC11BirthYearLen-1

        ''' <summary>
        ''' Unused
        ''' </summary>
        Public ExemSit As String         '146 - W2REC11ExemSitLoc thru position W2REC11ExemSitLoc+W2REC11ExemSitLen-1

        ''' <summary>
        ''' Information just used in EMS
        ''' </summary>
        Public EmpInfoRfu As String       '148 - W2REC11EmpInfoRfuLoc thru position W2REC11EmpInfoRfuLoc+W2REC11EmpInfoRfuLen-1

        ''' <summary>
        ''' Control Department
        ''' </summary>
        Public ControlDi As String       '184 - W2REC11ControlDiLoc thru position W2REC11ControlDiLoc+W2REC11ControlDiLen-1

        ''' <summary>
        ''' Control sequence number
        ''' </summary>
        Public ControlSeq As String    '187 - W2REC11ControlSeqLoc thru position W2REC11ControlSeqLoc+W2REC11ControlSeqLen-1

        ''' <summary>
        ''' This is an integer value
        ''' </summary>
        Public StateCode As String      '192 - W2REC11StateCodeLoc thru position W2REC11StateCodeLoc+W2REC11StateCodeLen-1

        ''' <summary>
        ''' Hand Entered Flag (Blank - 'N' = Not Hand Entered,' Y' = Hand Entered)
        ''' </summary>
        Public HandEnteredFlag As String       '194 - W2REC11HandEnteredFlagLoc thru position W2REC11HandEnteredFlagLoc+W2REC11HandEnteredFlagLen-1

        ''' <summary>
        ''' Unused
        ''' </summary>
        Public RetFlag As String       '195 - W2REC11RetFlagLen thru position W2REC11RetFlagLoc+W2REC11RetFlagLen-1

        ''' <summary>
        ''' SSN Flag (Blank = SSN was not confirmed with OASDI, 'Y' = SSN was confirmed with OASDI)
        ''' </summary>
        Public SsnFlag As String      '196 - W2REC11SsnFlagLoc thru position W2REC11SsnFlagLoc+W2REC11SsnFlagLen-1

        ''' <summary>
        ''' Unused
        ''' </summary>
        Public W23pSlFlag As String     '197 - W2REC11W23pSlFlagLoc thru position W2REC11W23pSlFlagLoc+W2REC11W23pSlFlagLen-1

        ''' <summary>
        ''' Retirement Flag (Blank = Not In System, 'Y' = In System)
        ''' </summary>
        Public RetplanFlag As String     '198 - W2REC11RetplanFlagLoc thru position W2REC11RetplanFlagLoc+W2REC11RetplanFlagLen-1

        ''' <summary>
        ''' Earned Income Credit (EIC) Flag ('Y' = Has EIC inputs which must be entered)
        ''' </summary>
        Public StatEmployee As String      '199 - W2REC11StatEmployeeLoc thru position W2REC11StatEmployeeLoc+W2REC11StatEmployeeLen-1

        ''' <summary>
        ''' Record Source
        ''' </summary>
        Public RecordSource As String      '200 - W2REC11RecordSourceLoc thru position W2REC11RecordSourceLoc+W2REC11RecordSourceLen-1

        ''' <summary>
        ''' Invalid State Gross Flag
        ''' </summary>
        Public StateGrossIsValid As String      '201 - W2REC11StateGrossIsValidLoc thru position W2REC11StateGrossIsValidLoc+W2REC11StateGrossIsValidLen-1

        ''' <summary>
        ''' Invalid Suffix Flag
        ''' </summary>
        Public SuffixIsValid As String      '202 - W2REC11SuffixIsValidLoc thru position W2REC11SuffixIsValidLoc+W2REC11SuffixIsValidLen-1

        ''' <summary>
        ''' Retirement Tax year
        ''' </summary>
        Public FlagRfu As String         '203 - W2REC11FlagRfuLoc thru position W2REC11FlagRfuLoc+W2REC11FlagRfuLen-1

        ''' <summary>
        ''' Gross Federal Wages Taxed
        ''' </summary>
        Public FedGross As Double       '214 - W2REC11FedGrossLoc thru position W2REC11FedGrossLoc+W2REC11FedGrossLen-1

        ''' <summary>
        ''' FICA Gross Wages Taxed
        ''' </summary>
        Public FicaGross As Double   '224 - W2REC11FicaGrossLoc thru position W2REC11FicaGrossLoc+W2REC11FicaGrossLen-1

        ''' <summary>
        ''' FICA Tax withheld
        ''' </summary>
        Public Fica As Double            '234 - W2REC11FicaLoc thru position W2REC11FicaLoc+W2REC11FicaLen-1

        ''' <summary>
        ''' Gross Earned Withheld
        ''' </summary>
        Public MedicareGross As Double   '244 - W2REC11MedicareGrossLoc thru position W2REC11MedicareGrossLoc+W2REC11MedicareGrossLen-1

        ''' <summary>
        ''' Medicare Tax Withheld
        ''' </summary>
        Public Medicare As Double        '254 - W2REC11MedicareLoc thru position W2REC11MedicareLoc+W2REC11MedicareLen-1

        ''' <summary>
        ''' Federal Tax Withheld
        ''' </summary>
        Public Fit As Double             '264 - W2REC11FitLoc thru position W2REC11FitLoc+W2REC11FitLen-1

        ''' <summary>
        ''' State Tax Withheld
        ''' </summary>
        Public Sit As Double             '274 - W2REC11SitLoc thru position W2REC11SitLoc+W2REC11SitLen-1

        ''' <summary>
        ''' SDI Withheld
        ''' </summary>
        Public Sdi As Double             '284 - W2REC11SdiLoc thru position W2REC11SdiLoc+W2REC11SdiLen-1

        ''' <summary>
        ''' Earned Income Credit
        ''' </summary>
        Public Eic As Double             '294 - W2REC11EicLoc thru position W2REC11EicLoc+W2REC11EicLen-1

        ''' <summary>
        ''' Data entered into EMS for inquiry only
        ''' </summary>
        Public CarAmount As Double      '304 - W2REC11CarAmountLoc thru position W2REC11CarAmountLoc+W2REC11CarAmountLen-1

        ''' <summary>
        ''' Data entered into EMS for inquiry only
        ''' </summary>
        Public FringeOther As Double   '314 - W2REC11FringeOtherLoc thru position W2REC11FringeOtherLoc+W2REC11FringeOtherLen-1

        ''' <summary>
        ''' Gross taxable in both federal and state 
        ''' </summary>
        Public NtxGross As Double    '324 - W2REC11NtxGrossLoc thru position W2REC11NtxGrossLoc+W2REC11NtxGrossLen-1

        ''' <summary>
        ''' Group Life Insurance (NTX)
        ''' </summary>
        Public Gli As Double             '334 - W2REC11GliLoc thru position W2REC11GliLoc+W2REC11GliLen-1

        ''' <summary>
        ''' Sick Leave Insurance (NTX)
        ''' </summary>
        Public Sui As Double             '344 - W2REC11SuiLoc thru position W2REC11SuiLoc+W2REC11SuiLen-1

        ''' <summary>
        ''' Non-457 Deferred Compensation (NTX)
        ''' </summary>
        Public NqpNon457 As Double     '354 - W2REC11NqpNon457Loc thru position W2REC11NqpNon457Loc+W2REC11NqpNon457Len-1

        ''' <summary>
        '''  457 Deferred Compensation (NTX)
        ''' </summary>
        Public Nqp457 As Double         '364 - W2REC11Nqp457Loc thru position W2REC11Nqp457Loc+W2REC11Nqp457Len-1

        ''' <summary>
        ''' Miscellaneous Earnings (NTX)
        ''' </summary>
        Public Eme As Double            '374 - W2REC11EmeLoc thru position W2REC11EmeLoc+W2REC11EmeLen-1

        ''' <summary>
        ''' State Gross (Totally NTX)
        ''' </summary>
        Public StateGross As Double     '384 - W2REC11StateGrossLoc thru position W2REC11StateGrossLoc+W2REC11StateGrossLen-1

        ''' <summary>
        ''' Retirement Add-Backs
        ''' </summary>
        Public RetAddBack As Double       '394 - W2REC11RetAddBackLoc thru position W2REC11RetAddBackLoc+W2REC11RetAddBackLen-1

        ''' <summary>
        ''' Dependant-Care Benefit
        ''' </summary>
        Public DepCare As Double        '404 - W2REC11DepCareLoc thru position W2REC11DepCareLoc+W2REC11DepCareLen-1

        ''' <summary>
        ''' First Local Gross 
        ''' </summary>
        Public LocalGross1 As Double    '414 - W2REC11LocalGross1Loc thru position W2REC11LocalGross1Loc+W2REC11LocalGross1Len-1

        ''' <summary>
        ''' First Local Tax 
        ''' </summary>
        Public LocalTax1 As Double    '424 - W2REC11LocalTax1Loc thru position W2REC11LocalTax1Loc+W2REC11LocalTax1Len-1

        ''' <summary>
        ''' Second Local Gross 
        ''' </summary>
        Public LocalGross2 As Double   '434 - W2REC11LocalGross2Loc thru position W2REC11LocalGross2Loc+W2REC11LocalGross2Len-1

        ''' <summary>
        ''' Second Local Tax 
        ''' </summary>
        Public LocalTax2 As Double   '444 - W2REC11LocalTax2Loc thru position W2REC11LocalTax2Loc+W2REC11LocalTax2Len-1

        ''' <summary>
        ''' Local Code 
        ''' </summary>
        Public LocalCode1 As String    '454 - W2REC11LocalCode1Loc thru position W2REC11LocalCode1Loc+W2REC11LocalCode1Len-1

        ''' <summary>
        ''' Second Local Code 
        ''' </summary>
        Public LocalCode2 As String   '456 - W2REC11LocalCode2Loc thru position W2REC11LocalCode2Loc+W2REC11LocalCode2Len-1

        ''' <summary>
        ''' DC Plan Code 
        ''' </summary>
        Public DcCode As String          '458 - W2REC11DcCodeLoc thru position W2REC11DcCodeLoc+W2REC11DcCodeLen-1

        ''' <summary>
        ''' DC Plan Employee Amount 
        ''' </summary>
        Public DcEmpe As Double          '459 - W2REC11DcEmpeLoc thru position W2REC11DcEmpeLoc+W2REC11DcEmpeLen-1

        ''' <summary>
        ''' DC Plan Employer Amount 
        ''' </summary>
        Public DcEmpr As Double          '469 - W2REC11DcEmprLoc thru position W2REC11DcEmprLoc+W2REC11DcEmprLen-1

        ''' <summary>
        ''' Additional Plan Code 1 
        ''' </summary>
        Public AddDcCode1 As String      '479 - W2REC11AddDcCode1Loc thru position W2REC11AddDcCode1Loc+W2REC11AddDcCode1Len-1

        ''' <summary>
        ''' Additional Plan 1 Employee Amount 
        ''' </summary>
        Public AddDcEmpe1 As Double     '480 - W2REC11AddDcEmpe1Loc thru position W2REC11AddDcEmpe1Loc+W2REC11AddDcEmpe1Len-1

        ''' <summary>
        ''' Additional plan 1 Employer Amount 
        ''' </summary>
        Public AddDcEmpr1 As Double      '490 - W2REC11AddDcEmpr1Loc thru position W2REC11AddDcEmpr1Loc+W2REC11AddDcEmpr1Len-1

        ''' <summary>
        ''' Additional DC Plan Code 2 
        ''' </summary>
        Public AddDcCode2 As String     '500 - W2REC11AddDcCode2Loc thru position W2REC11AddDcCode2Loc+W2REC11AddDcCode2Len-1

        ''' <summary>
        ''' Additional Plan 2 Employee Amount 
        ''' </summary>
        Public AddDcEmpe2 As Double      '501 - W2REC11AddDcEmpe2Loc thru position W2REC11AddDcEmpe2Loc+W2REC11AddDcEmpe2Len-1

        ''' <summary>
        '''            Additional Plan 2 Employer Amount 
        ''' </summary>
        Public AddDcEmpr2 As Double       '511 - W2REC11AddDcEmpr2Loc thru position W2REC11AddDcEmpr2Loc+W2REC11AddDcEmpr2Len-1

        ''' <summary>
        ''' Additional DC Plan Code 3 
        ''' </summary>
        Public AddDcCode3 As String      '521 - W2REC11AddDcCode3Loc thru position W2REC11AddDcCode3Loc+W2REC11AddDcCode3Len-1

        ''' <summary>
        ''' Additional Plan 3 Employee Amount 
        ''' </summary>
        Public AddDcEmpe3 As Double      '522 - W2REC11AddDcEmpe3Loc thru position W2REC11AddDcEmpe3Loc+W2REC11AddDcEmpe3Len-1

        ''' <summary>
        ''' Additional Plan 3 Employer Amount 
        ''' </summary>
        Public AddDcEmpr3 As Double       '532 - W2REC11AddDcEmpr3Loc thru position W2REC11AddDcEmpr3Loc+W2REC11AddDcEmpr3Len-1

        ''' <summary>
        ''' Taxable Sick Pay ?? 
        ''' </summary>
        Public SickPay As Double    '542 - W2REC11SickPayLoc thru position W2REC11SickPayLoc+W2REC11SickPayLen-1

        ''' <summary>
        ''' Retirement First Tax-Sheltered Contribution 
        ''' </summary>
        Public Ret1Ts As Double         '552 - W2REC11Ret1TsLoc thru position W2REC11Ret1TsLoc+W2REC11Ret1TsLen-1

        ''' <summary>
        ''' Retirement Second Tax-Sheltered Contribution 
        ''' </summary>
        Public Ret2Ts As Double         '562 - W2REC11Ret2TsLoc thru position W2REC11Ret2TsLoc+W2REC11Ret2TsLen-1

        ''' <summary>
        ''' Retirement Third Tax-Sheltered Contribution 
        ''' </summary>
        Public Ret3Ts As Double        '572 - W2REC11Ret3TsLoc thru position W2REC11Ret3TsLoc+W2REC11Ret3TsLen-1

        ''' <summary>
        ''' Section 125 Health Contribution 
        ''' </summary>
        Public Section125 As Double    '582 - W2REC11Section125Loc thru position W2REC11Section125Loc+W2REC11Section125Len-1

        ''' <summary>
        ''' Taxable Other Non-Taxed Gross 
        ''' </summary>
        Public OtherNtx As Double        '592 - W2REC11OtherNtxLoc thru position W2REC11OtherNtxLoc+W2REC11OtherNtxLen-1

        ''' <summary>
        ''' Uncollected OASDI 
        ''' </summary>
        Public UncollOasdi As Double  '602 - W2REC11UncollOasdiLoc thru position W2REC11UncollOasdiLoc+W2REC11UncollOasdiLen-1

        ''' <summary>
        ''' Uncollected Medicare 
        ''' </summary>
        Public UncollMedi As Double  '612 - W2REC11UncollMediLoc thru position W2REC11UncollMediLoc+W2REC11UncollMediLen-1

        ''' <summary>
        ''' First City Code 
        ''' </summary>
        Public CityCode1 As String  '622 - W2REC11CityCode1Loc thru position W2REC11CityCode1Loc+W2REC11CityCode1Len-1

        ''' <summary>
        ''' Second City Code 
        ''' </summary>
        Public CityCode2 As String  '624 - W2REC11CityCode2Loc thru position W2REC11CityCode2Loc+W2REC11CityCode2Len-1

        ''' <summary>
        ''' First City Gross 
        ''' </summary>
        Public CityGross1 As Double            '626 - W2REC11CityGross1Loc thru position W2REC11CityGross1Loc+W2REC11CityGross1Len-1

        ''' <summary>
        ''' First City Tax 
        ''' </summary>
        Public CityTax1 As Double            '636 - W2REC11CityTax1Loc thru position W2REC11CityTax1Loc+W2REC11CityTax1Len-1

        ''' <summary>
        ''' Second City Gross 
        ''' </summary>
        Public CityGross2 As Double            '646 - W2REC11CityGross2Loc thru position W2REC11CityGross2Loc+W2REC11CityGross2Len-1

        ''' <summary>
        ''' Second City Tax 
        ''' </summary>
        Public CityTax2 As Double            '656 - W2REC11CityTax2Loc thru position W2REC11CityTax2Loc+W2REC11CityTax2Len-1

        ''' <summary>
        ''' FIT Addback Gross   (Frinte Benefit Value)
        ''' </summary>
        Public FitAddbackGross As Double      '666 - W2REC11FitAddbackGrossLoc thru position W2REC11FitAddbackGrossLoc+W2REC11FitAddbackGrossLen-1

        ''' <summary>
        ''' Employer Contributions to HSA, HRA, and 125 Plans 
        ''' </summary>
        Public EmployerHsa As Double              '676 - W2REC11EmployerHsaLoc thru position W2REC11EmployerHsaLoc+W2REC11EmployerHsaLen-1

        ''' <summary>
        ''' Sit Addback Gross
        ''' </summary>
        Public SitAddbackGross As Double      '686 - W2REC11SitAddbackGrossLoc thru position W2REC11SitAddbackGrossLoc+W2REC11SitAddbackGrossLen-1

        ''' <summary>
        ''' Roth 401(k) Contributions
        ''' </summary>
        Public Roth401k As Double      '696 - W2REC11Roth401kLoc thru position W2REC11Roth401kLoc+W2REC11Roth401kLen-1

        ''' <summary>
        ''' Roth 403(b) Contributions 
        ''' </summary>
        Public Roth403b As Double      '706 - W2REC11Roth403bLoc thru position W2REC11Roth403bLoc+W2REC11Roth403bLen-1

        ''' <summary>
        ''' Employer Contributions to employee Medical Savings Account (MSA) 
        ''' </summary>
        Public EmployerMsa As Double              '716 - W2REC11EmployerMsaLoc thru position W2REC11EmployerMsaLoc+W2REC11EmployerMsaLen-1

        ''' <summary>
        ''' Simple SEP Contributions 
        ''' </summary>
        Public Seber As Double              '726 - W2REC11SeberLoc thru position W2REC11SeberLoc+W2REC11SeberLen-1

        ''' <summary>
        ''' Non-taxable Adoption Benefits 
        ''' </summary>
        Public AdoptionBen As Double              '736 - W2REC11AdoptionBenLoc thru position W2REC11AdoptionBenLoc+W2REC11AdoptionBenLen-1

        ''' <summary>
        ''' Amount excluded from Social Security and Medicare wages because of the Hiring Incentives to Restore Employment (HIRE) Act
        ''' </summary>
        Public HireExemWages As Double

        ''' <summary>
        ''' City Employer Health Coverage ("Cadillac" tax)
        ''' </summary>
        Public EmployerHealth As Double

        ''' <summary>
        ''' Roth 457(b) Contributions
        ''' </summary>
        Public Roth457b As Double

        ''' <summary>
        ''' Reserved for future W2 boxes
        ''' </summary>
        <ArraySize(6)>
        Public RfuAmt() As Double   '746 - W2REC11RfuAmtLoc_1 thru position W2REC11RfuAmtLoc_1+W2REC11RfuAmtLen-1
        '756 - W2REC11RfuAmtLoc_2 thru position W2REC11RfuAmtLoc_2+W2REC11RfuAmtLen-1
        '766 - W2REC11RfuAmtLoc_3 thru position W2REC11RfuAmtLoc_3+W2REC11RfuAmtLen-1
        '776 - W2REC11RfuAmtLoc_4 thru position W2REC11RfuAmtLoc_4+W2REC11RfuAmtLen-1
        '786 - W2REC11RfuAmtLoc_5 thru position W2REC11RfuAmtLoc_5+W2REC11RfuAmtLen-1
        '796 - W2REC11RfuAmtLoc_6 thru position W2REC11RfuAmtLoc_6+W2REC11RfuAmtLen-1
        '806 - W2REC11RfuAmtLoc_7 thru position W2REC11RfuAmtLoc_7+W2REC11RfuAmtLen-1
        '816 - W2REC11RfuAmtLoc_8 thru position W2REC11RfuAmtLoc_8+W2REC11RfuAmtLen-1
        '826 - W2REC11RfuAmtLoc_9 thru position W2REC11RfuAmtLoc_9+W2REC11RfuAmtLen-1
        '836 - W2REC11RfuAmtLoc_10 thru position W2REC11RfuAmtLoc_10+W2REC11RfuAmtLen-1

        ''' <summary>
        ''' The last chunk of the record is also reserved for future use
        ''' </summary>
        Public Rfu As String  '846 - W2REC11RfuLoc thru position W2REC11RfuLoc+W2REC11RfuLen-1
        '1025 total

        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>
        ''' These shared default instances exist so that Marshal.SizeOf has an object of each
        ''' layout type to measure. They are never filled with record data.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless Sub New, so this argument
        ''' only selects the initializing constructor. A W2REC11 made with plain New W2REC11
        ''' leaves Tag, ExtraData and RfuAmt as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes an upper bound, so this creates seven elements, indexes 0 to 6, each
            ' 0.
            ReDim RfuAmt(6)
        End Sub

        ''' <summary>
        ''' Gets the size of an HP or QDBI base record structure.
        ''' </summary>
        ''' <param name="DataFormatString">HP or QDBI (defaults to HP)</param>
        ''' <returns>Size of the structure</returns>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
            ' other value, including Nothing or an empty string, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf on the boxed instance measures the marshaled layout of its type,
                    ' so the field values of the shared instance play no part in the result.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' This reports the error the same way as the QDBIStruct conversions do: a
                    ' message box first, then an ApplicationException with the original
                    ' message and stack trace as text.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
