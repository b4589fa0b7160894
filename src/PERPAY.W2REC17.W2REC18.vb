' Maps a fixed-width W2 record between a flat 1024-character string and named fields, and provides
' the typed in-memory form of that record plus a size lookup for its stored layouts. W2REC17 nests
' a private QDBIStruct whose character-array fields lie back to back. FromString copies a string
' into a new QDBIStruct through unmanaged memory, and AsString runs the same path in reverse,
' marshaling the struct to bytes and turning each byte into one character. W2REC18 holds the same
' field names as Integer, Double, Date and String values; its constructor creates the
' reference-type members, and GetSize reports the marshaled length of one of two layouts chosen by
' a format string. Every conversion error is first shown in a message box and then rethrown as an
' ApplicationException that carries the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports TELTANOR.TELTANORDatabases.APPUSER
Imports TELTANOR.TELTANORDatabases.SESSION

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORFunctions

Partial Public Class PERPAY

    Partial Public Structure W2REC17
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Each field is a run of single-byte characters placed in declaration order with no gaps,
        ''' so the sizes sum to exactly 1024 bytes: DiNo takes offsets 0–2, Ssn 3–11, EmpType 12,
        ''' ExtrefNo 13–18, TaxYear 19–22 and DateChanged 23–30. Reordering, resizing, adding or
        ''' removing a field shifts every later offset and changes the length that FromString pads
        ''' to and AsString produces, so the declarations must stay in step with the stored record
        ''' format.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char '-----> Dist. Number
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            ''' <summary>
            ''' The name and address block starts with LastName at offset 31 and runs through
            ''' ZipExt, which ends at offset 128.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char '-----> w23Lname;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char '-----> w23Fname;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char '-----> w23Miinit;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char '-----> w23SufName;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char '-----> w23Addr
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char '-----> w23CityName
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char '-----> statecty()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char '-----> w2Zip()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char ' 4 Zip Plus ()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char ' 4 Zip Plus ()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            ''' <summary>
            ''' ControlDi, ControlSeq and StateCode occupy offsets 183–185, 186–190 and 191–192.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char '-----> w23DiNo;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char '-----> w23Seq;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char '-----> w23Stcode;
            ''' <summary>
            ''' The single-character flags run from this one at offset 193 through SsnChgFlag at
            ''' offset 203, followed by nine reserved characters in FlagRfu at 204–212.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char '-----> REFERENCE DI MPE
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char ' SSN STATUS (BLANK = SSN GOOD) ' * = CP GREATER THAN 9 OR LESS THAN 5 ' $ = CP EQUAL TO MC ' / = CP EQUAL TO MC +1 AND LESS THAN 5 ' % = CP EQUAL TO MC -1 AND LESS THAN 5 ' " = NOT WITHIN MATH ALGORITHM (UNREPORTED)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char ' -> StateGrossIsValid    ' 5000
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char ' -> SuffixIsValid        ' 5001
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char ' -> SuppressW2Print   ' 5002
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char
            ''' <summary>
            ''' From here on, amounts are stored as 10-character text fields: FedGross sits at
            ''' offsets 213–222, FicaGross at 223–232, and so on in steps of ten through DepCare,
            ''' which ends at offset 412.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char '-----> AMOUNT BOX
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char '-----> Med Benefit
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char '-----> FROM DTACC (TOTAL) 'RETIREMENT DEDUCTION 2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char '-----> DEP CARE FSA
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char '-----> 529 LOCAL GROSS INFORMATION
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char '-----> 529 LOCAL GROSS INFORMATION 2 (Secondary)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char '-----> LOCALITY CODES
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char '-----> LOCALITY CODES
            ''' <summary>
            ''' Each Dc group is a 1-character code followed by two 10-character amounts, so it
            ''' takes 21 characters. DcCode starts at offset 457, and the three AddDc groups that
            ''' follow end at offset 540.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char '-----> SERIES E DCP CODE (SUPP TO MC)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char '-----> FOR PRT995 MAILOUTS (COBOL)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char '-----> FOR PRT995 MAILOUTS (HOLDING)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char '-----> FOR PRT995 MAILOUTS
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char '-----> Sick Pay Indicator
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char '-----> NON-TAXABLE BOX 1 SEC 125
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char '-----> NON-TAXABLE BOX 11 OTHER  ' OasdiModFica;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char ' UncollOasdi;
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char '-----> FED INFO RPT
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char '-----> HSA Deduction Data Element Summary
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char '-----> Info Report
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char '-----> ROTH SAVINGS 401 (k) Deduction
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char '-----> ROTH SAVINGS 403 (b) Deduction
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend StateNtxGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend StateOtherNtx() As Char '-----> State Other Nontaxable Income
            ''' <summary>
            ''' The four reserved 10-character amounts occupy offsets 805–844; there are as many of
            ''' them as the entries W2REC18's constructor allocates for RfuAmt.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            ''' <summary>
            ''' SsnChgDiSsn takes offsets 845–856 and ActualSsn takes 857–865.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char
            ''' <summary>
            ''' FaUseFlag at offset 866 and the four Fa fields from here fill offsets 867–940.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char
            ''' <summary>
            ''' Rfu pads the layout from offset 941 through 1023, which makes Marshal.SizeOf report
            ''' 1024 for the whole struct; changing its width changes the record length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char

            ''' <summary>
            ''' Serializes this record into a string whose length equals Marshal.SizeOf, 1024 here.
            ''' The struct is marshaled into an unmanaged buffer, the bytes are copied back into a
            ''' managed array, and ByteArrayToString maps each byte to one character.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' Marshal.SizeOf(Me) depends only on the layout, not on what the fields
                    ' contain, so it is the same for every instance.
                    Dim iLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The VB upper bound is SizeOf - 1, so with a size of 1024 the array has
                    ' indexes 0–1023, which is exactly one element per marshaled byte.
                    Dim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLength)
                    Try
                        ' StructureToPtr writes each character array as single-byte characters at
                        ' that field's offset inside the unmanaged buffer.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, ByteArray, 0, iLength)
                    Finally
                        ' Freeing in Finally releases the unmanaged buffer even when marshaling or
                        ' the copy throws; after the copy only the managed array is needed.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return (ByteArrayToString(ByteArray))

                Catch ex As Exception

                    ' The message box blocks until the user closes it. The rethrown
                    ' ApplicationException embeds the original message and stack trace as text
                    ' instead of as InnerException, so callers see ApplicationException rather
                    ' than the original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct built from str and leaves Me unchanged, so the caller must
            ''' assign the result. Characters map to fields purely by position: the first three
            ''' become DiNo, the next nine Ssn, and so on.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight never shortens a string, so a str longer than the record is passed
                    ' through whole, but only its first 1024 bytes are read back into fields.
                    ' StringToHGlobalAnsi converts the text to single-byte ANSI characters in a
                    ' newly allocated buffer, which has to be released with FreeHGlobal.
                    Dim stringpointer As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' This starting value is replaced by the result of PtrToStructure on the next
                    ' statement.
                    Dim tempStructure As New QDBIStruct
                    ' PtrToStructure reads a full Marshal.SizeOf(QDBIStruct) bytes from the
                    ' start of the buffer, 1024 for this layout, and fills the fields in
                    ' declaration order. A shorter str is therefore first padded with spaces to
                    ' that length. Only the type of Me is used here, not its contents.
                    tempStructure = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(stringpointer, Me.GetType), QDBIStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays inside
                    ' tempStructure, so the buffer can be released before the struct is returned.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(stringpointer)

                    Return tempStructure

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the result has exactly as many
            ''' characters as the array has bytes; for example, the bytes 65 and 32 give "A ". A
            ''' Nothing array instead yields a string of spaces whose length is the marshaled size
            ''' of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' Space(1) is the one-character string " ", which Option Strict Off lets New
                    ' String accept as its fill character; it is repeated iLength times.
                    If byteArray Is Nothing Then Return New String(Space(1), iLength)
                    Dim OutS As String = ""
                    For Each OneByte As Byte In byteArray
                        ' Chr gives the ASCII character for values 0–127; values 128–255 are
                        ' converted through the current ANSI code page.
                        OutS += Chr(OneByte).ToString
                    Next
                    Return OutS
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character in little-endian order, so "A"
            ''' becomes 65, 0. A 1024-character record string therefore gives 2048 bytes, twice the
            ''' one-byte-per-character count that ByteArrayToString works with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure W2REC18
        Implements IMasterfileRetriever
        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this constructor takes a String
        ''' that it never reads. Its job is to create Tag, ExtraData and RfuAmt, which stay Nothing
        ''' in a W2REC18 made by declaration alone or by New W2REC18().
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 3 gives four elements, indexes 0–3, which matches ArraySize(3) on
            ' the field and the four RfuAmt_ columns in W2REC17's character layout.
            ReDim RfuAmt(3)
        End Sub
        ''' <summary>
        ''' Tag holds any object a caller attaches; the String constructor sets it to a plain new
        ''' Object, and otherwise it is Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' A string-keyed map of arbitrary values. It is Nothing unless the String constructor has
        ''' run, so code that adds to it needs an instance created that way.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty starts False in every new instance, including one from the String constructor,
        ''' which does not set it.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' DiNo is an Integer here, while the same-named field in W2REC17's layout is three
        ''' characters, so leading zeros are not kept in this form; "007" would be held as 7.
        ''' </summary>
        Public DiNo As Integer
        ''' <summary>
        ''' Filler has no same-named field in W2REC17's character layout.
        ''' </summary>
        Public Filler As Integer
        ''' <summary>
        ''' A nine-digit value fits an Integer, whose maximum is 2,147,483,647, but leading zeros
        ''' are lost, so 001234567 is held as 1234567.
        ''' </summary>
        Public Ssn As Integer ' SSN
        Public EmpType As String ' 0 = STATE,LOCAL 
        ' 1 = K-12
        ' 2 = COLLEGES
        ' 3 = HOLDING IN PROGRESS
        Public ExtrefNo As Integer
        Public TaxYear As String '######## UPDATED W2 LAYOUT  BEGINS HERE ########
        ''' <summary>
        ''' DateChanged is a Date here, against eight characters in W2REC17's layout; an instance
        ''' where it was never set holds Date.MinValue.
        ''' </summary>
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
        ''' <summary>
        ''' ControlDi is an Integer, while ControlSeq beside it stays a String.
        ''' </summary>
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
        ''' <summary>
        ''' Amounts from here on are Doubles, whereas W2REC17's layout keeps each one as ten
        ''' characters; a Double carries no fixed width or decimal position of its own.
        ''' </summary>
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
        ''' The attribute's 3 matches the upper bound passed to ReDim in the constructor. An
        ''' instance not built by that constructor has RfuAmt as Nothing.
        ''' </summary>
        <ArraySize(3)> _
        Public RfuAmt() As Double
        Public SsnChgDiSsn As String
        ''' <summary>
        ''' ActualSsn is an Integer like Ssn, so the same nine-digit range and loss of leading zeros
        ''' apply.
        ''' </summary>
        Public ActualSsn As Integer
        Public FaUseFlag As String
        Public FaStateProvince As String
        Public FaPostalCode As String
        Public FaCountryCode As String
        Public FaCountryName As String
        Public Rfu As String

        ''' <summary>
        ''' Any format string that is not "QDBI" after trimming and upper-casing, including empty
        ''' or Nothing, is answered with the HPStruct size. The error texts call the two branches
        ''' GetSizeQDBI and GetSizeMPE.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trim and UCase make the test ignore case and surrounding spaces, so " qdbi " selects
            ' QDBIStruct, while "QDB" or "QDBI2" falls through to HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared instance returns the unmanaged size of its
                    ' type, so the contents of the field never affect the result.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' HPStruct's size comes from the shared sHPInt instance in the same way.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Shared default instances that give GetSize an object of each layout type to pass to
        ''' Marshal.SizeOf; one copy per type serves every W2REC18 value.
        ''' </summary>
        Private Shared sHPInt As PERPAY.W2REC18.HPStruct
        Private Shared sQDBIInt As PERPAY.W2REC18.QDBIStruct
    End Structure

End Class
