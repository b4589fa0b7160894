Imports System.text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY    
    Partial Public Structure W2REC21
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "Interface functions"
        ''' <summary>
        ''' Delegates to the AsString overload that takes the format string, so the text line comes
        ''' from the same fixed-width layout.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString with the format string and returns the record parsed from str.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region
        ''' <summary>
        ''' Fixed-width image of one year-end wage and tax record, 1,024 characters long. It is
        ''' marshaled sequentially, so it converts to and from a text line by a straight byte copy
        ''' with no parsing of individual fields.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The declaration order and SizeConst values are the record layout. Each field starts
            ''' where the previous one ends, and the sizes add up to 1,024. Changing one size or
            ''' moving one field shifts every later field in stored records. A zero-based string
            ''' offset is the start column minus one, so FedGross (214-223) is Substring(213, 10).
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char  '1-2  ALPHA  X(2)  Data Input Number.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char  '3-3    X    Filler.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char  '4-12  ALPHA  S(9)  Social Security Number.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char  '13-13    X    Employee type.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char  '14-19  ALPHA  X(6)  External Reference Number (Employee ID).
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char  '20-23  ALPHA  9(4)  Tax Year.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char  '24-31   DATE  9(8)  Date last changed.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char  '32-51  ALPHA  X(20)  PY1 last name.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char  '52-63  ALPHA  X(12)  PY1 first name.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char  '64-65  ALPHA  X(2)  Middle initial.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char  '66-69  ALPHA  X(4)  Suffix.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char  '70-99  ALPHA  X(30)  Street.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char  '100-117  ALPHA  X(18)  City.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char  '118-119  ALPHA  X(2)  State.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char  '120-124  ALPHA  9(5)  Zip Code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char  '125-125    X    Zip Code dash position.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char  '126-129  ALPHA  9(4)  Zip Code extension.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char  '130-131  ALPHA  X(2)
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char  '132-133   CODE  X(2)  Retirement system code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char  '134-137  ALPHA  X(4)  Payroll location code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char  '138-141  ALPHA  X(4)  Payroll location code-2.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char  '142-145  ALPHA  X(4)  Birth year (YYYY).
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char  '146-147   CODE  9(2)  Exemption situation, year end W-4.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char  '148-183  ALPHA  X(36)  Reference information.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char  '184-186   CODE  9(3)  Control DI value.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char  '187-191  ALPHA  9(5)  Control DI sequence number.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char  '192-193  ALPHA  X(2)  State code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char  '194-194    X    Hand entered record flag.  Valid value is '1'.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char  '195-195    X    Retirement plan flag, year end W-4.  Valid value is '1' or '2'.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char  '196-196    X    Social Security number flag.  Valid value is '1'.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char  '197-197    X
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char  '198-198    X    Statutory retirement plan from W-4.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char  '199-199    X    Statutory employee.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char  '200-200    X    Record source flag.  'R'  = From RETREC.  'A'  = From the 4 year archive record.  Blank = Hand entered.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char  '201-201    X    State gross is valid.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char  '202-202    X    Suffix is valid.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char  '203-203    X    Suppress W-2 print.  Valid values are 'Y' or 'N'.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char  '204-204    X    Social Security change record flag.  Valid value is '1' for display from EDIT program only.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char  '205-213  ALPHA  X(9)  Flags.
            ''' <summary>
            ''' Amounts in 9(8)v99 fields are ten digit characters with two implied decimal places.
            ''' "0000150025" stands for 1,500.25, and the largest value is 99,999,999.99.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char  '214-223  ALPHA  9(8)v99  Federal W2 gross amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char  '224-233  ALPHA  9(8)v99  FICA W2 gross amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char  '234-243  ALPHA  9(8)v99  FICA W2 tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char  '244-253  ALPHA  9(8)v99  Medicare W2 gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char  '254-263  ALPHA  9(8)v99  Medicare tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char  '264-273  ALPHA  9(8)v99  FIT tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char  '274-283  ALPHA  9(8)v99  SIT tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char  '284-293  ALPHA  9(8)v99  SDI tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char  '294-303  ALPHA  9(8)v99  EIC amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char  '304-313  ALPHA  9(8)v99
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char  '314-323  ALPHA  9(8)v99  Uncollected fringe.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char  '324-333  ALPHA  9(8)v99  NTX gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char  '334-343  ALPHA  9(8)v99  Group life insurance amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char  '344-353  ALPHA  9(8)v99  SUI/SDI.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char  '354-363  ALPHA  9(8)v99  Deferred compensation, Non 457/Nonqualified plans.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char  '364-373  ALPHA  9(8)v99  Deferred compensation, 457 plan.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char  '374-383  ALPHA  9(8)v99  Employer-provided moving expense.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char  '384-393  ALPHA  9(8)v99  State gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char  '394-403  ALPHA  9(8)v99  State retirement add back value.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char  '404-413  ALPHA  9(8)v99  Depcare.  Viewing only.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char  '414-423  ALPHA  9(8)v99  Local 1 (BP/LOC FINS/LN GRS) gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char  '424-433  ALPHA  9(8)v99  Local 1 (BP/LOC FINS/LN GRS) tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char  '434-443  ALPHA  9(8)v99  Local 2 (BP/LOC FINS/LN GRS) gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char  '444-453  ALPHA  9(8)v99  Local 2 (BP/LOC FINS/LN GRS) tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char  '454-455  ALPHA  9(2)  Local 1 (BP/LOC FINS/LN GRS) Code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char  '456-457  ALPHA  9(2)  Local 2 (BP/LOC FINS/LN GRS) Code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char  '458-458   CODE  9    DependentCare 1.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char  '459-468  ALPHA  9(8)v99  DependentCare 2.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char  '469-478  ALPHA  9(8)v99  Dependent Care Amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char  '479-479   CODE  9    DependentCare 1.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char  '480-489  ALPHA  9(8)v99  DependentCare 2.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char  '490-499  ALPHA  9(8)v99  Dependent Care Amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char  '500-500   CODE  9    DependentCare 1.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char  '501-510  ALPHA  9(8)v99  DependentCare 2.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char  '511-520  ALPHA  9(8)v99  Dependent Care Amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char  '521-521   CODE  9    DependentCare 1.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char  '522-531  ALPHA  9(8)v99  DependentCare 2.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char  '532-541  ALPHA  9(8)v99  Dependent Care Amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char  '542-551  ALPHA  9(8)v99  Sick pay.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char  '552-561  ALPHA  9(8)v99  TERS/TSDP retirement.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char  '562-571  ALPHA  9(8)v99  Section 414d Fed/SLG.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char  '572-581  ALPHA  9(8)v99  District retirement/can-drop.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char  '582-591  ALPHA  S9(8)S9(2)  Section 125 plan (Fed/FICA).
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char  '592-601  ALPHA  9(8)v99  Other NTX (Fed/FICA).
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char  '602-611  ALPHA  9(8)v99  Uncollected OASDI (Fed/FICA).
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char  '612-621  ALPHA  9(8)v99  Uncollected MEDI (Fed/FICA).
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char  '622-623  ALPHA  9(2)  Local 1 (FINS/LN GRS) Code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char  '624-625  ALPHA  9(2)  Local 2 (FINS/LN GRS) Code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char  '626-635  ALPHA  9(8)v99  Local 1 (FINS/LN GRS) gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char  '636-645  ALPHA  9(8)v99  Local 1 (FINS/LN GRS) tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char  '646-655  ALPHA  9(8)v99  Local 2 (FINS/LN GRS) gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char  '656-665  ALPHA  9(8)v99  Local 2 (FINS/LN GRS) tax.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char  '666-675  ALPHA  9(8)v99  FIT add back gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char  '676-685  ALPHA  9(8)v99  Employer-provided HSA contributions.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char  '686-695  ALPHA  9(8)v99  State addback gross.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char  '696-705  ALPHA  9(8)v99  Designated Roth contributions to 401k.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char  '706-715  ALPHA  9(8)v99  Designated Roth contributions to 403b.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char  '716-725  ALPHA  9(8)v99  Employer-provided MSA contributions.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char  '726-735  ALPHA  9(8)v99  Adjustments to Social Security and Medicare taxes on tips.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char  '736-745  ALPHA  9(8)v99  Qualified adoption expenses reimbursements.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char  '746-755  ALPHA  9(8)v99  Hire exempt wages.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char  '756-765  ALPHA  9(8)v99  Employer-provided health insurance premiums.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char  '766-775  ALPHA  9(8)v99  Designated Roth contributions to 457b.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char  '776-785  ALPHA  9(8)v99  Adjustments to Employer-provided health insurance premiums.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateNtxGross() As Char  '786-795  ALPHA  9(8)v99  State Non-taxable Gross Amount.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateOtherNtx() As Char  '796-805  ALPHA  9(8)v99  State Other non-taxable.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char  '806-815  ALPHA  X(10)  Reserved for future use.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char  '816-825  ALPHA  X(10)  Reserved for future use.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char  '826-835  ALPHA  X(10)  Reserved for future use.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char  '836-845  ALPHA  X(10)  Reserved for future use.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char  '846-857  ALPHA  X(12)  Social Security Change record DI and Social Security Number.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char  '858-866  ALPHA  X(9)  Actual Social Security number.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char  '867-867    X    Use field flag.  Blank or valid value is 'Y'.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char  '868-890  ALPHA  X(23)  State or Province code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char  '891-905  ALPHA  X(15)  Postal code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char  '906-907  ALPHA  X(2)  Country Code.
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char  '908-941  ALPHA  X(34)  Country Name.
            ''' <summary>
            ''' Rfu pads the record out to position 1,024. A new field has to take its characters
            ''' from here so the total stays 1,024 and no existing field moves.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char  '942-1024  ALPHA  X(83)  Reserved for future use.
#Region "Internal conversion functions"
            ''' <summary>
            ''' Serializes this structure into a 1,024-character line in field order. Every field
            ''' must hold exactly its SizeConst characters for the copy to line up.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf counts each Char array at its SizeConst, one byte per
                    ' character under the default ANSI marshaling of structures, so the buffer is
                    ' 1,024 bytes.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' StructureToPtr copies each Char array into its fixed slot in the unmanaged
                    ' buffer. The bytes are then copied back into arr so the buffer can be
                    ' released before the text is built.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' MsgBox blocks until the user closes it, and only then is the
                    ' ApplicationException raised. The new exception carries the original message
                    ' and stack trace as text only.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses a 1,024-character line into the fields in declaration order. The first 2
            ''' characters go to DiNo, the next 1 to Filler, and so on through Rfu.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts str to the system ANSI code page and adds a
                    ' terminating zero. PtrToStructure then reads exactly Marshal.SizeOf bytes, so
                    ' a shorter str is first padded with spaces to the full 1,024-character
                    ' record, and characters past position 1,024 are never read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me supplies only the target type. Me is not changed; a new HPStruct is
                    ' returned.
                    Dim s As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return s
                Catch ex As Exception
                    ' The same failure reporting as AsString: the user sees the message first, and
                    ' the caller still receives an ApplicationException.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns the raw marshaled bytes back into a line of text for AsString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a line of spaces as long as the marshaled size of
                        ' sHPInt rather than an empty string, so callers still get blanks of that
                        ' width.
                        Return New [String](CChar(Space(1)), size)
                    End If
                    Dim sTemp As String = ""
                    ' Each byte becomes one character, so the string has the same length as the
                    ' array. An empty array gives "".
                    For Each dummy As Byte In byteArray
                        sTemp = sTemp & (Chr(dummy)).ToString()
                    Next dummy
                    Return sTemp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with no byte order mark from
                    ' GetBytes, at two bytes per character, so "AB" becomes 41 00 42 00. That is
                    ' twice the one-byte-per-character width used by AsString and FromString.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure
    End Structure
End Class
