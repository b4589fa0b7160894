Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared


Partial Public Class PERPAY

   Partial Public Structure W2REC17
      Implements IMasterfileRetriever

      ''' <summary>
      ''' obj is not read; the text always comes from this record, converted by the AsString
      ''' overload that takes a format string.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         Return FromString(str, DataFormatString)
      End Function

      ''' <summary>
      ''' Fixed-width layout of one W-2 master record. Fields are marshaled in declaration order,
      ''' and each SizeConst is that field's width in positions, so reordering, adding or resizing a
      ''' field moves every later field. The widths add up to 1024: the first 213 positions hold
      ''' identity, address and flags, and the rest hold amounts, dependent care, the foreign
      ''' address and the 83-position Rfu tail. Fields named Filler, Rfu, FlagRfu, EmpInfoRfu or
      ''' RfuAmt only hold positions, but they must keep their widths.
      ''' </summary>
      Private Structure HPStruct
         ''' <summary>
         ''' Every field is raw character text, amounts included. Nothing here parses or formats
         ''' numbers, so a 10-position amount is stored exactly as the characters it was given.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend DiNo() as char 'Payroll company code
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend Filler() as char 'FILLER
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>  _
         Friend Ssn() as char 'EMPLOYEE SOCIAL SECURITY NUMBER
            '<length>9</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend EmpType() as char 'EMPLOYEE TYPE
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>  _
         Friend ExtrefNo() as char 'W-2 CLIENT REFERENCE
            '<length>6</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  _
         Friend TaxYear() as char 'TAX YEAR
            '<length>4</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  _
         Friend DateChanged() as char 'DATE LAST MAINTAINED
            '<length>8</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>  _
         Friend LastName() as char 'EMPLOYEE LAST NAME
            '<length>20</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>  _
         Friend FirstName() as char 'EMPLOYEE FIRST NAME
            '<length>12</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend Mi() as char 'EMPLOYEE MIDDLE NAME
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  _
         Friend Suffix() as char 'EMPLOYEE NAME SUFFIX
            '<length>4</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>  _
         Friend Street() as char 'STREET ADDRESS
            '<length>30</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>  _
         Friend City() as char 'CITY
            '<length>18</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend State() as char 'EMPLOYEE STATE OF RESIDENCE
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>  _
         Friend ZipCode() as char 'EMPLOYEE ZIP CODE
            '<length>5</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend ZipDash() as char 'EMPLOYEE ZIP CODE 4 DASH
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  _
         Friend ZipExt() as char 'EMPLOYEE ZIP CODE 4
            '<length>4</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend PcNo() as char 'Payroll cycle number.
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend RetSystem() as char 'Retirement System
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  _
         Friend PayLoc() as char 'Pay location division number
            '<length>4</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  _
         Friend PayLoc2() as char 'Pay location department number
            '<length>4</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  _
         Friend BirthYear() as char 'Birth Year
            '<length>4</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend ExemSit() as char 'number of exemptions for state of employment
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>  _
         Friend EmpInfoRfu() as char 'EMPLOYEE INFO FILLER
            '<length>36</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>  _
         Friend ControlDi() as char 'Control-DI-NO from Record 1.
            '<length>3</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>  _
         Friend ControlSeq() as char 'Control-SEQ-NO from record 1.
            '<length>5</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend StateCode() as char 'State Code.
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend HandEnteredFlag() as char 'Hand Entered Flag
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend RetFlag() as char 'Retirement Flag
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend SsnFlag() as char 'Social Security Number Flag
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend W23pSlFlag() as char 'Master W-2 Update Flag
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend RetplanFlag() as char 'Retirement Plan Flag.
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend StatEmployee() as char 'Statutory Employee Flag.
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend RecordSource() as char 'Record Source flag
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend StateGrossIsValid() as char 'State gross is valid flag.
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend SuffixIsValid() as char 'Employee Name Suffix Flag.
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend SuppressW2Print() as char 'Suppress W2 Print.
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend SsnChgFlag() as char 'SSN Changed Flag.
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>  _
         Friend FlagRfu() as char 'Flag filler area.
            '<length>9</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend FedGross() as char 'Federal Gross
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend FicaGross() as char 'FICA GROSS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Fica() as char 'FICA THIS YEAR
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend MedicareGross() as char 'MEDICARE GROSS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Medicare() as char 'MEDICARE THIS YEAR
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Fit() as char 'FEDERAL WITHHELD
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Sit() as char 'STATE WITHHELD
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Sdi() as char 'STATE DISABILITY
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Eic() as char 'EARNED INCOME CREDIT
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend CarAmount() as char 'Company car allocation.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend FringeOther() as char 'All other fringe benefits.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend NtxGross() as char 'Non-taxable gross.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Gli() as char 'Group life insurance.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Sui() as char 'State Unemployment Insurance
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend NqpNon457() as char 'non-qualified plans other than 457.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Nqp457() as char 'non-qualified plans 457.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Eme() as char 'Employer matching 401(m).
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend StateGross() as char 'GROSS KEPT BY STATE
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend RetAddBack() as char 'Retirement addback gross.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend DepCare() as char 'TOTAL DEPENDENT CARE BENEFI
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend LocalGross1() as char 'LOCAL NON-NTXDISTRICT GROSS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend LocalTax1() as char 'LOCAL TAX THIS YEAR OF DISTRICT 1
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend LocalGross2() as char 'LOCAL NON-NTXDISTRICT GROSS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend LocalTax2() as char 'LOCAL TAX THIS YEAR OF DISTRICT 2
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend LocalCode1() as char 'LOCAL NON-NTXDISTRICT CODE 1
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend LocalCode2() as char 'LOCAL NON-NTXDISTRICT CODE 2
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend DcCode() as char 'DEPENDENT CARE FLEX CODE
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend DcEmpe() as char 'EMPLOYEE DEPENDENT CARE BENEF
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend DcEmpr() as char 'EMPLOYER DEPENDENT CARE BENEF
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend AddDcCode1() as char 'Additional Dependent Care Code1
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AddDcEmpe1() as char 'Additional Dependent Care EE 1
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AddDcEmpr1() as char 'Additional Dependent Care ER 1
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend AddDcCode2() as char 'Additional Dependent Care Code2
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AddDcEmpe2() as char 'Additional Dependent Care EE 2
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AddDcEmpr2() as char 'Additional Dependent Care ER 2
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend AddDcCode3() as char 'Additional Dependent Care Code3
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AddDcEmpe3() as char 'Additional Dependent Care EE 3
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AddDcEmpr3() as char 'Additional Dependent Care ER 3
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend SickPay() as char 'Non-taxed sick pay EE.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Ret1Ts() as char 'RETENTION #1
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Ret2Ts() as char 'RETENTION #2
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Ret3Ts() as char 'RETENTION #3
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Section125() as char 'Section 125 contributions.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend OtherNtx() as char 'Summary of record 3 and 4.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend UncollOasdi() as char 'Uncollected OASDI Tips.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend UncollMedi() as char 'Uncolleted MEDICARE Tips.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend CityCode1() as char 'City Code 1.
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend CityCode2() as char 'City Code 2.
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend CityGross1() as char 'City Gross 1
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend CityTax1() as char 'City Tax 1
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend CityGross2() as char 'City Gross 2
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend CityTax2() as char 'City Tax 2
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend FitAddbackGross() as char 'Federal w/holding addback gross.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend EmployerHsa() as char 'Employer contributions to an HSA.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend SitAddbackGross() as char 'State w/holding addback gross.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Roth401k() as char 'Roth 401 (k) contribution.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Roth403b() as char 'Roth 403 (b) contribution.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend EmployerMsa() as char 'Employer Contributions to an Archer MSA.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Seber() as char 'Simple retirement account.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend AdoptionBen() as char 'Adoption Benefits.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend HireExemWages() as char 'Employee hire exeption wages.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend EmployerHealth() as char 'Employer contributions to Health Savings Accounts.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend Roth457b() as char 'Designated/Roth Contributions under section 457(b).
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend EmployerHealthAdj() as char 'Employer Contributions Adjustment to QHSA.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend StateNtxGross() as char 'State Non-Taxable Gross.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend StateOtherNtx() as char 'State Other Non-Taxable Wages.
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend RfuAmt_1() as char 'BLANKS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend RfuAmt_2() as char 'BLANKS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend RfuAmt_3() as char 'BLANKS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>  _
         Friend RfuAmt_4() as char 'BLANKS
            '<length>10</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>  _
         Friend SsnChgDiSsn() as char 'DI-SSN-CHG
            '<length>12</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>  _
         Friend ActualSsn() as char 'EMPLOYEE SOCIAL SECURITY NUMBER AFTER CHANGE
            '<length>9</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  _
         Friend FaUseFlag() as char 'Foreign Address Flag
            '<length>1</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>  _
         Friend FaStateProvince() as char 'Foreign Address State/Province
            '<length>23</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>  _
         Friend FaPostalCode() as char 'Foreign Address Postal Code
            '<length>15</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  _
         Friend FaCountryCode() as char 'Foreign Address Country Code
            '<length>2</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)>  _
         Friend FaCountryName() as char 'Foreign Address Country Name
            '<length>34</length>

    
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)>  _
         Friend Rfu() as char 'Record length filler.
            '<length>83</length>

    
         Friend Function AsString() as String
            ' Any marshaling failure is shown to the user and then rethrown, so no partial or
            ' empty string is ever returned.
            Try
               ' Marshal.SizeOf gives the marshaled size of the whole layout. The unmanaged block
               ' and aBytes both use it, so the copy covers every field exactly once.
               Dim iLen as Integer = Marshal.SizeOf(Me)
               Dim aBytes(Marshal.SizeOf(Me)-1) As Byte
               ' Memory from AllocHGlobal is not garbage collected, so it has to be released by
               ' FreeHGlobal once the bytes are copied out.
               Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, aBytes, 0, iLen)
                  ' Released before the conversion to text, because aBytes already holds its own copy
                  ' of the record.
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               ' Each byte becomes one character through Chr, so the string has exactly as many
               ' characters as the record has bytes. Chr maps bytes above 127 through the current
               ' ANSI code page, so those characters depend on the machine's culture settings.
               AsString = ByteArrayToString(aBytes)
            Catch ex as Exception
               ' MsgBox is modal, so the exception below is raised only after the user dismisses
               ' the message.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC17.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               ' The caller receives a new ApplicationException that carries the original message
               ' and stack trace as text. The original exception is not attached as
               ' InnerException, so its type is not available to the caller.
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC17.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            end Try
         End Function

         Friend Function FromString(ByVal str as string) As HPStruct
            Try
               Dim iLen as Integer = Marshal.SizeOf(Me)
               ' StringToHGlobalAnsi writes one byte per character plus a terminating zero.
               ' PtrToStructure then reads the full structure size from that buffer, so str is
               ' padded with spaces to one character per record position, which is 1024 for this
               ' layout; characters beyond that are not read.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
               ' The result is a new HPStruct; Me only supplies the type and is left unchanged.
               Dim aHPInfo As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()),HPStruct)
               ' Freed only after PtrToStructure has copied the bytes into the managed arrays of
               ' aHPInfo, so the returned value does not depend on this buffer.
               Marshal.FreeHGlobal(ptr)
               Return aHPInfo
            Catch ex as Exception
               ' Same handling as AsString: the user sees the error first, then the caller gets an
               ' ApplicationException built from the message and stack trace text.
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Turns marshaled record bytes into the string form, one character per byte. A Nothing
         ''' array gives a string of spaces as wide as sHPInt marshals to, not an empty string,
         ''' while an empty array gives "".
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               Dim iLen As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  Return New String(" "c, iLen)
               End If
               Dim s as String = ""
               For Each b As Byte In byteArray
                  s &= CStr(Chr(b))
               Next
               Return s
            Catch ex as Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' UnicodeEncoding is UTF-16 little-endian, and GetBytes adds no byte-order mark, so each
         ''' character takes two bytes: "AB" gives 4 bytes. This is not the one-byte-per-position
         ''' form that AsString and FromString work with.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               ' A Nothing string raises ArgumentNullException, which the handler below shows to
               ' the user and rethrows as an ApplicationException.
               Return New UnicodeEncoding().GetBytes(str)
            Catch ex as Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

      End Structure

   End Structure
End Class
