Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure W2REC21
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Fixed-width record layout. Each field's Start is the previous Start plus its Len, ending
        ''' with Rfu at 941 + 83 = 1024, so changing any Len shifts every later field and the total
        ''' size. All fields are one-byte Ansi chars, so sequential layout adds no padding and Start
        ''' doubles as a byte offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Private Structure QDBIStruct
            ''' <summary>
            ''' Len counts characters and bytes alike because the Ansi CharSet stores each Char as
            ''' one byte.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'Name=dino  Start=0  Len=3  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char 'Name=ssn  Start=3  Len=9  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char 'Name=emp-type  Start=12  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char 'Name=extref-no  Start=13  Len=6  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char 'Name=tax-year  Start=19  Len=4  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char 'Name=date-changed  Start=23  Len=8  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char 'Name=last-name  Start=31  Len=20  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char 'Name=first-name  Start=51  Len=12  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char 'Name=mi  Start=63  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char 'Name=suffix  Start=65  Len=4  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char 'Name=street  Start=69  Len=30  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char 'Name=city  Start=99  Len=18  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char 'Name=state  Start=117  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char 'Name=zip-code  Start=119  Len=5  Type=2(with decimals) Absolute=1
            ''' <summary>
            ''' ZipCode, ZipDash and ZipExt together span characters 119 to 128, a 5 + 1 + 4 layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char 'Name=zip-dash  Start=124  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char 'Name=zip-ext  Start=125  Len=4  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char 'Name=pc-no  Start=129  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char 'Name=ret-system  Start=131  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char 'Name=pay-loc  Start=133  Len=4  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char 'Name=pay-loc2  Start=137  Len=4  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char 'Name=birth-year  Start=141  Len=4  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char 'Name=exem-sit  Start=145  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char 'Name=emp-info-rfu  Start=147  Len=36  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char 'Name=control-di  Start=183  Len=3  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char 'Name=control-seq  Start=186  Len=5  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char 'Name=state-code  Start=191  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char 'Name=hand-entered-flag  Start=193  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char 'Name=ret-flag  Start=194  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char 'Name=ssn-flag  Start=195  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char 'Name=w2-3p-sl-flag  Start=196  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char 'Name=retplan-flag  Start=197  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char 'Name=stat-employee  Start=198  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char 'Name=record-source  Start=199  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char 'Name=state-gross-is-valid  Start=200  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char 'Name=suffix-is-valid  Start=201  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char 'Name=suppress-w2-print  Start=202  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char 'Name=ssn-chg-flag  Start=203  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char 'Name=flag-rfu  Start=204  Len=9  Type=2(with decimals) Absolute=1
            ''' <summary>
            ''' The amount block starts right after FlagRfu (204 + 9 = 213). From here each amount
            ''' is ten characters of text, not a binary number.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char 'Name=fed-gross  Start=213  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char 'Name=fica-gross  Start=223  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char 'Name=fica  Start=233  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char 'Name=medicare-gross  Start=243  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char 'Name=medicare  Start=253  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char 'Name=fit  Start=263  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char 'Name=sit  Start=273  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char 'Name=sdi  Start=283  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char 'Name=eic  Start=293  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char 'Name=car-amount  Start=303  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char 'Name=fringe-other  Start=313  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char 'Name=ntx-gross  Start=323  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char 'Name=gli  Start=333  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char 'Name=sui  Start=343  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char 'Name=nqp-non457  Start=353  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char 'Name=nqp-457  Start=363  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char 'Name=eme  Start=373  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char 'Name=state-gross  Start=383  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char 'Name=ret-add-back  Start=393  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char 'Name=dep-care  Start=403  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char 'Name=local-gross1  Start=413  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char 'Name=local-tax1  Start=423  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char 'Name=local-gross2  Start=433  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char 'Name=local-tax2  Start=443  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char 'Name=local-code-1  Start=453  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char 'Name=local-code-2  Start=455  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char 'Name=dc-code  Start=457  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char 'Name=dc-empe  Start=458  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char 'Name=dc-empr  Start=468  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char 'Name=add-dc-code-1  Start=478  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char 'Name=add-dc-empe-1  Start=479  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char 'Name=add-dc-empr-1  Start=489  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char 'Name=add-dc-code-2  Start=499  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char 'Name=add-dc-empe-2  Start=500  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char 'Name=add-dc-empr-2  Start=510  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char 'Name=add-dc-code-3  Start=520  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char 'Name=add-dc-empe-3  Start=521  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char 'Name=add-dc-empr-3  Start=531  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char 'Name=sick-pay  Start=541  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char 'Name=ret1-ts  Start=551  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char 'Name=ret2-ts  Start=561  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char 'Name=ret3-ts  Start=571  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char 'Name=section125  Start=581  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char 'Name=other-ntx  Start=591  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char 'Name=uncoll-oasdi  Start=601  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char 'Name=uncoll-medi  Start=611  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char 'Name=city-code1  Start=621  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char 'Name=city-code2  Start=623  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char 'Name=city-gross1  Start=625  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char 'Name=city-tax1  Start=635  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char 'Name=city-gross2  Start=645  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char 'Name=city-tax2  Start=655  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char 'Name=fit-addback-gross  Start=665  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char 'Name=employer-hsa  Start=675  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char 'Name=sit-addback-gross  Start=685  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char 'Name=roth-401k  Start=695  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char 'Name=roth-403b  Start=705  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char 'Name=employer-msa  Start=715  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char 'Name=seber  Start=725  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char 'Name=adoption-ben  Start=735  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char 'Name=hire-exem-wages  Start=745  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char 'Name=employer-health  Start=755  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char 'Name=roth-457b  Start=765  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char 'Name=employer-health-adj  Start=775  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateNtxGross() As Char 'Name=state-ntx-gross  Start=785  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateOtherNtx() As Char 'Name=state-other-ntx  Start=795  Len=10  Type=0(with out decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char 'Name=rfu-amt-1  Start=805  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char 'Name=rfu-amt-2  Start=815  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char 'Name=rfu-amt-3  Start=825  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char 'Name=rfu-amt-4  Start=835  Len=10  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char 'Name=ssn-chg-di-ssn  Start=845  Len=12  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char 'Name=actual-ssn  Start=857  Len=9  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char 'Name=fa-use-flag  Start=866  Len=1  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char 'Name=fa-state-province  Start=867  Len=23  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char 'Name=fa-postal-code  Start=890  Len=15  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char 'Name=fa-country-code  Start=905  Len=2  Type=2(with decimals) Absolute=1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char 'Name=fa-country-name  Start=907  Len=34  Type=2(with decimals) Absolute=1
            ''' <summary>
            ''' Fills the record out to 1024 characters. Shortening an earlier field without growing
            ''' this one changes the record size.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char 'Name=RFU  Start=941  Len=83  Type=2(with decimals) Absolute=1
            Friend Function AsString() As String
                Try
                    'Convert to string.
                    Dim size As Integer 'size of structure
                    ' VB declares arrays by upper bound, so the minus one gives exactly SizeOf
                    ' bytes: 1024 bytes at indexes 0 to 1023.
                    Dim db(Marshal.SizeOf(Me) - 1) As Byte 'byte array to hold structure data
                    Dim ptr As IntPtr
                    size = Marshal.SizeOf(Me)
                    ' The buffer is exactly one record with no terminator. The Copy below uses an
                    ' explicit length, so none is needed.
                    ptr = Marshal.AllocHGlobal(size)
                    ' The Ansi CharSet writes each Char as one byte, so the buffer holds the
                    ' record in its fixed-width text form.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, db, 0, size)
                        ' The copy must finish before this free, because it reads from the unmanaged
                        ' block.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(db)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The user first sees a modal message box, and this line runs only after it is
                    ' dismissed. Callers always get an ApplicationException whose text carries the
                    ' original message and stack trace; the original exception is not attached as
                    ' InnerException, so its type is lost.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'AsString
            ''' <summary>
            ''' Returns a new structure. The instance this is called on is never changed, so the
            ''' result must be assigned to be kept.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    'Convert this to structure.
                    Dim size As Integer
                    size = Marshal.SizeOf(Me)
                    ' PtrToStructure always reads Marshal.SizeOf(Me) bytes, 1024 for this layout,
                    ' so a shorter str is first padded with spaces to a full record.
                    ' StringToHGlobalAnsi allocates one byte per character plus a trailing zero under
                    ' a single-byte code page, so a 1024-character record gives 1025 bytes and the
                    ' terminator is never read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim QDBI As New QDBIStruct
                    QDBI = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' Freed only after PtrToStructure, because the returned structure holds
                    ' managed copies of the char arrays and the unmanaged block is not used again.
                    ' Freeing first would make PtrToStructure read released memory.
                    Marshal.FreeHGlobal(ptr)
                    Return QDBI
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'FromString
            ''' <summary>
            ''' Shared, so it can be called without a record instance; it only turns bytes into
            ''' characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                'Convert a byte array to string.
                Dim strOut As String
                Try
                    Dim Bytes As Integer
                    ' Bytes is used only in the Nothing branch below.
                    Bytes = Marshal.SizeOf(PERPAY.W2REC21.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing byte array yields a record of spaces, as long as
                        ' Marshal.SizeOf of the shared sQDBIInt, instead of an empty string.
                        strOut = New String(Space(1), Bytes)
                    Else
                        Dim strTemp As String = ""
                        Dim byteItem As Byte
                        For Each byteItem In byteArray
                            ' Each byte becomes exactly one character, so the string is as long as
                            ' the byte array and each field's Start is also its character index
                            ' (LastName is characters 31 to 50). Chr maps bytes 0 to 127 as ASCII;
                            ' higher bytes go through the current ANSI code page. A zero byte
                            ' stays in the string as Chr(0) and is never trimmed or turned into a
                            ' space.
                            strTemp = strTemp + Chr(byteItem).ToString
                        Next
                        strOut = strTemp
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' Reached only on success, because the Catch always throws, so strOut is always
                ' assigned here.
                Return strOut
            End Function 'ByteArrayToString
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 with two bytes per character, so a 1024-character
                    ' record becomes 2048 bytes, not the one-byte-per-character form that AsString
                    ' builds.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC21.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'QDBIStruct
    End Structure 'W2REC21
End Class 'PERPAY

    Partial Public Class PERPAY
        Partial Public Structure W2REC23
            Implements IMasterfileRetriever
            Public Tag As Object
            Public ExtraData As Dictionary(Of String, Object)
            Public IsDirty As Boolean
            Public DiNo As Integer
            Public Filler As Integer
            ''' <summary>
            ''' A nine-digit value fits in Integer, since 999,999,999 is less than 2,147,483,647. An
            ''' Integer keeps no leading zeros, so 012345678 is held as 12345678, and writing it
            ''' back to a nine-character field needs zero padding.
            ''' </summary>
            Public Ssn As Integer
            Public EmpType As String
            Public ExtrefNo As Integer
            Public TaxYear As String
            Public DateChanged As Date
            Public LastName As String
            Public FirstName As String
            Public Mi As String
            Public Suffix As String
            Public Street As String
            Public City As String
            Public State As String
            Public ZipCode As String
            Public ZipDash As String
            Public ZipExt As String
            Public PcNo As String
            Public RetSystem As String
            Public PayLoc As String
            Public PayLoc2 As String
            Public BirthYear As String
            Public ExemSit As String
            Public EmpInfoRfu As String
            Public ControlDi As Integer
            Public ControlSeq As String
            Public StateCode As String
            Public HandEnteredFlag As String
            Public RetFlag As String
            Public SsnFlag As String
            Public W23pSlFlag As String
            Public RetplanFlag As String
            Public StatEmployee As String
            Public RecordSource As String
            Public StateGrossIsValid As String
            Public SuffixIsValid As String
            Public SuppressW2Print As String
            Public SsnChgFlag As String
            Public FlagRfu As String
            Public FedGross As Double
            Public FicaGross As Double
            Public Fica As Double
            Public MedicareGross As Double
            Public Medicare As Double
            Public Fit As Double
            Public Sit As Double
            Public Sdi As Double
            Public Eic As Double
            Public CarAmount As Double
            Public FringeOther As Double
            Public NtxGross As Double
            Public Gli As Double
            Public Sui As Double
            Public NqpNon457 As Double
            Public Nqp457 As Double
            Public Eme As Double
            Public StateGross As Double
            Public RetAddBack As Double
            Public DepCare As Double
            Public LocalGross1 As Double
            Public LocalTax1 As Double
            Public LocalGross2 As Double
            Public LocalTax2 As Double
            Public LocalCode1 As String
            Public LocalCode2 As String
            Public DcCode As String
            Public DcEmpe As Double
            Public DcEmpr As Double
            Public AddDcCode1 As String
            Public AddDcEmpe1 As Double
            Public AddDcEmpr1 As Double
            Public AddDcCode2 As String
            Public AddDcEmpe2 As Double
            Public AddDcEmpr2 As Double
            Public AddDcCode3 As String
            Public AddDcEmpe3 As Double
            Public AddDcEmpr3 As Double
            Public SickPay As Double
            Public Ret1Ts As Double
            Public Ret2Ts As Double
            Public Ret3Ts As Double
            Public Section125 As Double
            Public OtherNtx As Double
            Public UncollOasdi As Double
            Public UncollMedi As Double
            Public CityCode1 As String
            Public CityCode2 As String
            Public CityGross1 As Double
            Public CityTax1 As Double
            Public CityGross2 As Double
            Public CityTax2 As Double
            Public FitAddbackGross As Double
            Public EmployerHsa As Double
            Public SitAddbackGross As Double
            Public Roth401k As Double
            Public Roth403b As Double
            Public EmployerMsa As Double
            Public Seber As Double
            Public AdoptionBen As Double
            Public HireExemWages As Double
            Public EmployerHealth As Double
            Public Roth457b As Double
            Public EmployerHealthAdj As Double
            Public StateNtxGross As Double
            Public StateOtherNtx As Double
            ''' <summary>
            ''' Declared with no bounds; the constructor sizes it, and a default W2REC23 leaves it
            ''' Nothing.
            ''' </summary>
            <ArraySize(3)> Public RfuAmt() As Double
            Public SsnChgDiSsn As String
            ''' <summary>
            ''' Same range and leading-zero rule as Ssn: nine digits fit in an Integer, and zeros on
            ''' the left are lost.
            ''' </summary>
            Public ActualSsn As Integer
            Public FaUseFlag As String
            Public FaStateProvince As String
            Public FaPostalCode As String
            Public FaCountryCode As String
            Public FaCountryName As String
            Public Rfu As String
            ''' <summary>
            ''' One shared instance serves every W2REC23 value. GetSize reads only its marshalled
            ''' size, so its field contents never matter.
            ''' </summary>
            Private Shared sHPInt As New HPStruct
            Private Shared sQDBIInt As New QDBIStruct
            ''' <summary>
            ''' The argument is never read. A W2REC23 made without this constructor, such as a Dim
            ''' without New, has Tag, ExtraData and RfuAmt left as Nothing. Copying a W2REC23 copies
            ''' its fields, but the copy shares the same RfuAmt array, ExtraData dictionary and Tag
            ''' object.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                Tag = New Object
                ExtraData = New Dictionary(Of String, Object)
                ' The upper bound is 3, so RfuAmt has four elements, indexes 0 to 3.
                ReDim RfuAmt(3)
            End Sub
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                ' Only this string, after trimming and upper-casing, selects the QDBI size. Any
                ' other value, including Nothing, returns the HP layout size.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ' Marshal.SizeOf gives the unmanaged size of the layout, not the managed
                        ' size of the structure.
                        GetSize = Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC23.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC23.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        GetSize = Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC23.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC23.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End If
            End Function 'GetSize
        End Structure 'W2REC23
    End Class 'PERPAY
