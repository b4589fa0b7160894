Imports System.Runtime.InteropServices

Partial Public Class PERPAY
Partial Public Structure W2REC15
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    'NOTE--> DO NOT add any locking code to this WRAPPER CODE.  It is all 
    'done in the PERPAY class (see present LOCKFILE, GETFILE, SAVEFILE, 
    'etc., for how it is done!

    Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return Me.AsString(DataFormatString)
    End Function

    Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        Return Me.FromString(str, DataFormatString)
    End Function

    ''' <summary>
    ''' Fixed-width image of one W2 record. Fields marshal in declaration order with no gaps, and
    ''' with the default ANSI marshaling each Char takes one byte. The record length is therefore
    ''' the sum of the SizeConst values, 1024 bytes. The SizeConst values set every offset and
    ''' width, and the picture clauses below do not: FirstName takes 12 bytes and Street takes 30.
    ''' Reordering, adding or resizing any field moves every later offset, and stored records would
    ''' no longer line up.
    ''' </summary>
    Private Structure HPStruct


        '***********************Variables Description*******************
        'Rec.15    W2 Data (Record Code=15, data keys to W2 file)
        '*Rec-category          PIC X(02).             |   ' 1 <--Rec.15
        '01 RFU-W2-KEY.
        '02  DI-NO               PIC X(02).
        '02  DI-NO-NUM REDEFINES DI-NO PIC 9(02).
        '02  FILLER              PIC X(01).
        '02  SSN                 PIC X(09).
        '02  SSN-NUM REDEFINES SSN PIC 9(09).
        '*W2-emp-type           PIC X(01).
        '02  EMP-TYPE            PIC X(01).
        '*Extref-no             PIC 9(06).             |   ' 2 <-key for W2
        '02  EXTREF-NO           PIC X(06).             |   ' 2 <-key for W2
        '02  EXTREF-NO-NUM REDEFINES  EXTREF-NO PIC 9(06).
        '*W2-TY                 PIC 9(04).             |   ' 3 <--key for W2
        '02  TAX-YEAR            PIC X(04).             |   ' 3 <--key for W2
        '02  TAX-YEAR-NUM REDEFINES TAX-YEAR PIC 9(04).
        '*Date-changed          PIC 9(8).
        '02  DATE-CHANGED      	PIC X(8).
        '02  DATE-CHANGED-NUM REDEFINES DATE-CHANGED PIC 9(8).
        '02 EMP-NAME-INFO.
        '03  LAST-NAME           PIC X(20).
        '03  FIRST-NAME          PIC X(10).
        '03  MI                  PIC X(1).
        '03  SUFFIX              PIC X(5).
        '02  EMP-ADDRESS-INFO.
        '03  STREET              PIC X(25).
        '03  CITY                PIC X(18).
        '03  STATE               PIC X(02).
        '03  ZIPCODE             PIC 9(5).
        '03  ZIP-DASH            PIC X.
        '03  ZIPEXT              PIC 9(4).
        '03  ZIP-C REDEFINES ZIPEXT PIC X(4).
        '02  EMPLOYER-INFO.
        '03  PC-NO               PIC X(2).
        '03  RET-SYSTEM          PIC X(2).
        '03  PAY-LOC             PIC X(4).
        '03  PAY-LOC2  REDEFINES PAY-LOC  PIC X(4).
        '03  PAY-LOC-NUM REDEFINES PAY-LOC PIC 9(4).
        '03  BIRTH-YEAR          PIC 9(4).
        '03  EXEM-SIT            PIC 9(2).
        '03  EMP-INFO-RFU        PIC X(36).
        '*Audit-code            PIC X(03).
        '02  CONTROL-DI         PIC X(03).
        '*Audit-input-seq       PIC 9(05).
        '02  CONTROL-SEQ        PIC X(05).  ' changed to X(05) for DDMMYY numbering
        '02  CONTROL-SEQ-NUM REDEFINES CONTROL-SEQ PIC 9(05).
        '*State-code            PIC X(02).
        '02  STATE-CODE         PIC X(02).
        '*HE-flag               PIC X.
        '02  HAND-ENTERED-FLAG  PIC X.
        '*Ret-flag              PIC X.
        '02  RET-FLAG           PIC X.
        '*SSN-FLAG              PIC X.
        '02  SSN-FLAG           PIC X.
        '*W2-3P-SL-FLAG         PIC X.
        '02  W2-3P-SL-FLAG      PIC X(01).
        '*Retplan-FLAG          PIC X.
        '02  RETPLAN-FLAG       PIC X(01).
        '*Statutory - Employee  PIC X.
        '02  STAT-EMPLOYEE      PIC X.
        '*Record - Source       PIC X.
        '02  RECORD-SOURCE      PIC X.
        '*W2 State Gross Is Valid   PIC X.
        '02  STATE-GROSS-IS-VALID  PIC X.
        '*Suffix Is Valid       PIC X.
        '02  SUFFIX-IS-VALID    PIC X.
        '*Suppress W2 PRINT     PIC X.
        '02 SUPPRESS-W2-PRINT   PIC X.
        '02 FLAG-RFU            PIC X(10).
        '*W2 Federal Gross      PIC S9(7)V99.             |   '  4
        '02  FED-GROSS          PIC -(7).99.
        '*W2 FICA Gross         PIC S9(7)V99.             |   '  5
        '02  FICA-GROSS         PIC -(7).99.
        '*W2 FICA Tax amt       PIC S9(7)V99.             |   '  6
        '02  FICA               PIC -(7).99.
        '*W2 MEDICARE gross     PIC S9(7)V99              |   '  7
        '02  MEDICARE-GROSS     PIC -(7).99.
        '*W2 MEDICARE tax amt   PIC S9(7)V99.             |   '  8
        '02  MEDICARE           PIC -(7).99.
        '*W2 Federal Income Tax PIC S9(7)V99.             |   '  9
        '02  FIT                PIC -(7).99.
        '*W2 State Inc Tax amt  PIC S9(7)V99.             |   '  10
        '02  SIT                PIC -(7).99.
        '*W2 State Dis Tax amt  PIC S9(7)V99.             |   '  11
        '02  SDI                PIC -(7).99.
        '*W2 EIT Amount         PIC S9(7)V99.             |   '  12
        '02  EIC                PIC -(7).99.   ' changed from EIT
        '*W2 CAR Amount         PIC S9(7)V99.             |   '  13
        '02  CAR-AMOUNT         PIC -(7).99.
        '*W2 fringe amt(Retire) PIC S9(7)V99.             |   '  14
        '02  FRINGE-OTHER       PIC -(7).99.
        '*W2 non tax gross amt  PIC S9(7)V99.             |   '  15
        '02  NTX-GROSS          PIC -(7).99.
        '*gli PIC S9(7)V99.             |   '  16
        '02  GLI                 PIC -(7).99.
        '*sui PIC S9(7)V99.             |   '  17
        '02  SUI                 PIC -(7).99.
        '*nqp-non457 PIC S9(7)V99.             |   '  18
        '02  NQP-NON457          PIC -(7).99.
        '*nqp-457 PIC S9(7)V99.             |   '  19
        '02  NQP-457             PIC -(7).99.
        '*ee-military PIC S9(7)V99.             |   '  20
        '02  EME                 PIC -(7).99.
        '02  STATE-GROSS         PIC -(7).99.
        '*Retirement - Add Back     PIC S9(7)V99.
        '02  RET-ADD-BACK        PIC -(7).99.
        '*Dependent-Care            PIC S9(7)V99.
        '02  DEP-CARE            PIC -(7).99.
        '*Local Tax Gross ONE    PIC S9(7)V99.
        '02  LOCAL-GROSS1        PIC -(7).99.
        '*Local Tax amount ONE   PIC S9(7)V99.
        '02  LOCAL-TAX1          PIC -(7).99.
        '*Local Tax gross TWO    PIC S9(7)V99.
        '02  LOCAL-GROSS2        PIC -(7).99.
        '*Local Tax amount TWO   PIC S9(7)V99.
        '02  LOCAL-TAX2          PIC -(7).99.
        '   CODE  = city/county code (ASSOCIATED WITH EACH LOCAL TAX AMOUNT)
        '02  LOCAL-CODE1        PIC X(02).
        '02  LOCAL-CODE2        PIC X(02).
        '02  DC-CODE               PIC X(01).
        '02  DC-EMPE               PIC S9(7)V99.
        '02  DC-EMPE-ALPHA  REDEFINES DC-EMPE   PIC X(10).
        '02  DC-EMPR               PIC S9(7)V99.
        '02  DC-EMPR-ALPHA  REDEFINES DC-EMPR   PIC X(10).
        '02  ADD-DC-CODE1         PIC X(01).
        '02  ADD-DC-EMPE1         PIC S9(7)V99.
        '02  ADD-DC-EMPE1-ALPHA REDEFINES ADD-DC-EMPE1   PIC X(10).
        '02  ADD-DC-EMPR1         PIC S9(7)V99.
        '02  ADD-DC-EMPR1-ALPHA REDEFINES ADD-DC-EMPR1   PIC X(10).
        '02  ADD-DC-CODE2         PIC X(01).
        '02  ADD-DC-EMPE2         PIC S9(7)V99.
        '02  ADD-DC-EMPE2-ALPHA REDEFINES ADD-DC-EMPE2   PIC X(10).
        '02  ADD-DC-EMPR2         PIC S9(7)V99.
        '02  ADD-DC-EMPR2-ALPHA REDEFINES ADD-DC-EMPR2   PIC X(10).
        '02  ADD-DC-CODE3         PIC X(01).
        '02  ADD-DC-EMPE3         PIC S9(7)V99.
        '02  ADD-DC-EMPE3-ALPHA REDEFINES ADD-DC-EMPE3   PIC X(10).
        '02  ADD-DC-EMPR3         PIC S9(7)V99.
        '02  ADD-DC-EMPR3-ALPHA REDEFINES ADD-DC-EMPR3   PIC X(10).
        '02  SICK-PAY  			PIC S9(7)V99.
        '02  SICK-PAY-ALPHA REDEFINES SICK-PAY  			PIC X(10).
        '02  RET1-TS  				PIC S9(7)V99.
        '02  RET1-TS-ALPHA REDEFINES RET1-TS  				PIC X(10).
        '02  RET2-TS  				PIC S9(7)V99.
        '02  RET2-TS-ALPHA REDEFINES RET2-TS  				PIC X(10).
        '02  RET3-TS  				PIC S9(7)V99.
        '02  RET3-TS-ALPHA REDEFINES RET3-TS  				PIC X(10).
        '02  SECTION-125  	PIC S9(7)V99.
        '02  SECTION-125-ALPHA REDEFINES SECTION-125  	PIC X(10).
        '02  OTHER-NTX  		PIC S9(7)V99.
        '02  OTHER-NTX-ALPHA REDEFINES OTHER-NTX  		PIC X(10).
        '02  UNCOLL-OASDI     PIC S9(7)V99.
        '02  UNCOLL-OASDI-ALPHA REDEFINES UNCOLL-OASDI PIC X(10).
        '02  UNCOLL-MEDI      PIC S9(7)V99.
        '02  UNCOLL-MEDI-ALPHA REDEFINES UNCOLL-MEDI  PIC X(10).
        '02  CITY-CODE1        PIC X(02).
        '02  CITY-CODE2        PIC X(02).
        '02  CITY-GROSS1        PIC S9(7)V99.
        '02  CITY-GROSS1-ALPHA REDEFINES CITY-GROSS1 PIC X(10).
        '02  CITY-TAX1        PIC S9(7)V99.
        '02  CITY-TAX1-ALPHA REDEFINES CITY-TAX1 PIC X(10).
        '02  CITY-GROSS2        PIC S9(7)V99.
        '02  CITY-GROSS2-ALPHA REDEFINES CITY-GROSS2 PIC X(10).
        '02  CITY-TAX2        PIC S9(7)V99.
        '02  CITY-TAX2-ALPHA REDEFINES CITY-TAX2 PIC X(10).
        '02  FIT-ADDBACK-GROSS     PIC S9(7)V99.  ' 12-10-2014
        '02  FIT-ADDBACK-GROSS-ALPHA REDEFINES FIT-ADDBACK-GROSS PIC X(10).  ' 12-10-2014
        '02  EMPLOYER-HSA     PIC S9(7)V99.  ' 12-10-2014
        '02  EMPLOYER-HSA-ALPHA REDEFINES EMPLOYER-HSA PIC X(10).  ' 12-10-2014
        '02  SIT-ADDBACK-GROSS     PIC S9(7)V99.  ' 12-10-2014
        '02  SIT-ADDBACK-GROSS-ALPHA REDEFINES SIT-ADDBACK-GROSS PIC X(10).  ' 12-10-2014
        '02  ROTH-401K     PIC S9(7)V99.  ' 12-10-2014
        '02  ROTH-401K-ALPHA REDEFINES ROTH-401K PIC X(10).  ' 12-10-2014
        '02  ROTH-403B     PIC S9(7)V99.  ' 12-10-2014
        '02  ROTH-403B-ALPHA REDEFINES ROTH-403B PIC X(10).  ' 12-10-2014
        '02  EMPLOYER-MSA     PIC S9(7)V99.  ' 06-25-2015, replacing RFU-AMT-1
        '02  EMPLOYER-MSA-ALPHA REDEFINES EMPLOYER-MSA PIC X(10).  ' 06-25-2015, replacing RFU-AMT-1
        '02  SEBER          PIC S9(7)V99. ' SEPT 2015
        '02  SEBER-ALPHA  REDEFINES SEBER  PIC X(10). ' SEPT 2015
        '02  ADOPTION-BEN   PIC S9(7)V99. ' Oct 2016
        '02  ADOPTION-BEN-ALPHA  REDEFINES ADOPTION-BEN  PIC X(10).
        '02  HIRE-EXEM-WAGES      PIC S9(7)V99. ' Jan-2011
        '02  HIRE-EXEM-WAGES-ALPHA REDEFINES HIRE-EXEM-WAGES  PIC X(10).
        '02  EMPLOYER-HEALTH  PIC S9(7)V99. ' 04-2019, replacing RFU-AMT-1
        '02  EMPLOYER-HEALTH-ALPHA REDEFINES EMPLOYER-HEALTH PIC X(10).  ' 04-2019, replacing RFU-AMT-1
        '02  ROTH-457B     PIC S9(7)V99.  ' 04-2019, replacing RFU-AMT-2
        '02  ROTH-457B-ALPHA REDEFINES ROTH-457B PIC X(10).  ' 04-2019, replacing RFU-AMT-2
        '02  EMPLOYER-HEALTH-ADJ     PIC S9(7)V99.  ' 04-2019, replacing RFU-AMT-3
        '02  EMPLOYER-HEALTH-ADJ-ALPHA REDEFINES EMPLOYER-HEALTH-ADJ  PIC X(10).  ' 04-2019, replacing RFU-AMT-3
        '02  RFU-AMT-1  				PIC S9(7)V99.
        '02  RFU-AMT-1-ALPHA REDEFINES RFU-AMT-1  				PIC X(10).
        '02  RFU-AMT-2  			PIC S9(7)V99.
        '02  RFU-AMT-2-ALPHA REDEFINES RFU-AMT-2  			PIC X(10).
        '02  RFU-AMT-3  				PIC S9(7)V99.
        '02  RFU-AMT-3-ALPHA REDEFINES RFU-AMT-3  				PIC X(10).
        '02  RFU-AMT-4  				PIC S9(7)V99.
        '02  RFU-AMT-4-ALPHA REDEFINES RFU-AMT-4  				PIC X(10).
        '02  RFU-AMT-5  				PIC S9(7)V99.
        '02  RFU-AMT-5-ALPHA REDEFINES RFU-AMT-5  				PIC X(10).
        '02  RFU-AMT-6  					PIC S9(7)V99.
        '02  RFU-AMT-6-ALPHA REDEFINES RFU-AMT-6  					PIC X(10).
        '02  RFU  					PIC X(179).
        '02  RFU-ALPHA REDEFINES RFU  					PIC X(179).


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
        ''' <summary>
        ''' Filler keeps a one-byte slot between DiNo and Ssn. DiNo takes offsets 0 to 1, Filler
        ''' offset 2, and Ssn starts at offset 3.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char
        ''' <summary>
        ''' PayLoc2 has its own 4 bytes at offset 137, right after PayLoc at 133. It does not share
        ''' PayLoc's bytes, so each is written and read separately.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FlagRfu() As Char
        ''' <summary>
        ''' Amount fields like this one are 10 characters of text, the width of the -(7).99 picture:
        ''' 7 sign or digit positions, the point and 2 decimals. Nothing here parses or checks them;
        ''' they stay as stored text.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char
        ''' <summary>
        ''' This amount and the other amounts that follow also take 10 characters each and are kept
        ''' as text.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6() As Char
        ''' <summary>
        ''' Rfu pads the record to its full length. The fields before it total 845 bytes, and 845 +
        ''' 179 = 1024. Shrinking or growing it changes the record size for every reader.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)> Friend Rfu() As Char


        Friend Function AsString() As String
            Try
                Dim nLen As Integer
                Dim bArr() As Byte
                ' SizeOf(Me) gives 1024 for this layout. Both the unmanaged buffer and bArr are
                ' sized from it, so they follow any change in field widths.
                nLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                ReDim bArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                Dim ptrBuf As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(nLen)
                ' Writes each Char array into its fixed slot, one byte per Char, in field order.
                Try
                    System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuf, True)
                    ' Copies the whole buffer, all nLen bytes, so the byte array mirrors the record
                    ' exactly.
                    System.Runtime.InteropServices.Marshal.Copy(ptrBuf, bArr, 0, nLen)
                    ' The buffer is released here, and bArr then holds the only copy of the bytes.
                Finally
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                End Try
                ' Chr returns one Char per byte, so the text is exactly as long as the record,
                ' 1024 characters. Each character sits at the same offset as its byte.
                AsString = ByteArrayToString(bArr)
            Catch ex As System.Exception
                ' The message box blocks until the user closes it. The same text is then thrown as
                ' an ApplicationException. The original exception is not attached as
                ' InnerException, so callers get only its message and stack trace text.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns a new HPStruct filled from str. Me supplies only the type and size and is not
        ''' changed. PtrToStructure reads SizeOf bytes, 1024, from the copy of str, so a shorter str
        ''' is first padded with spaces to that many characters.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As HPStruct
            Try
                Dim rtn As HPStruct
                Dim nSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                ' The ANSI copy gives one byte per character on a single-byte code page and adds a
                ' terminating zero byte. That matches the one-byte Chars the layout reads.
                ' Characters 0 to 127 come back unchanged through AsString followed by FromString.
                Dim ptrBuf As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                ' Fills each Char array to its SizeConst length from consecutive bytes, in the
                ' same order AsString wrote them.
                rtn = System.Runtime.InteropServices.Marshal.PtrToStructure(ptrBuf, Me.GetType())
                ' Freed only after PtrToStructure, since the structure is filled from this buffer.
                ' The arrays in rtn are separate managed copies.
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                FromString = rtn
            Catch ex As System.Exception
                ' Same reporting as AsString: a blocking message box, then an ApplicationException
                ' carrying only the text.
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Converts bytes to text one Char per byte, so the output length always equals the input
        ''' byte count.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                Dim str As String
                Dim ByteArrayLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                ' A Nothing array gives a string of spaces as long as SizeOf(sHPInt) rather than
                ' an error or an empty string. An empty array gives an empty string.
                If byteArray Is Nothing Then
                    str = New String(Space(1), ByteArrayLen)
                Else
                    str = ""
                    Dim b As Byte
                    For Each b In byteArray
                        ' Each pass builds a new string from the previous one, so the work grows
                        ' with the square of the record length.
                        str = str & Chr(b).ToString
                    Next
                End If
                Return (str)
            Catch ex As System.Exception
                ' Same reporting as AsString: a blocking message box, then an ApplicationException
                ' carrying only the text.
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per Char. A 1024-character record
        ''' becomes 2048 bytes, which is not the one-byte-per-Char form that ByteArrayToString
        ''' reads.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Return New System.Text.UnicodeEncoding().GetBytes(str)
            Catch ex As System.Exception
                ' Same reporting as AsString: a blocking message box, then an ApplicationException
                ' carrying only the text.
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function


    End Structure

End Structure
End Class
