' Defines HPStruct, a fixed-width record layout, and converts between it and a flat string one
' byte per character in both directions. ObjectToString and StringToObject fulfil
' IMasterfileRetriever by handing off to this structure's own AsString and FromString overloads
' that take a format string. Inside HPStruct, AsString marshals the fields to unmanaged memory,
' copies the bytes out and turns them into characters through ByteArrayToString. FromString
' reverses this by marshaling an ANSI copy of a space-padded string into a new HPStruct. Field
' order and SizeConst values fix every offset, so both directions depend on them matching the
' record layout exactly.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure W2REC16
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The obj argument takes no part in the result. The text comes from this instance's own
        ''' AsString overload, with DataFormatString passed straight through.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns whatever this instance's two-argument FromString overload produces for str and
        ''' DataFormatString. That overload belongs to this structure and is distinct from the
        ''' one-argument HPStruct.FromString further down.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' HPStruct has no StructLayout attribute, so it takes the default sequential layout and
        ''' its fields sit in declaration order. Each ByValArray Char field marshals as SizeConst
        ''' one-byte ANSI characters. The sizes add up to 1024, which is what Marshal.SizeOf
        ''' returns, the length AsString produces and the length FromString pads to. Resizing,
        ''' reordering or inserting a field shifts every later offset.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiNo takes offsets 0-1 and Filler takes offset 2. Every later field starts where the
            ''' previous one ends, with no padding, because each element is a single byte.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Filler() As Char
            ''' <summary>
            ''' Ssn occupies offsets 3 through 11 of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EmpType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ExtrefNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TaxYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateChanged() As Char
            ''' <summary>
            ''' TaxYear takes offsets 19-22 and DateChanged takes 23-30, so LastName covers offsets
            ''' 31 through 50.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend LastName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend FirstName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Mi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Suffix() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Street() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> _
            Friend City() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend State() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend ZipCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend ZipDash() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ZipExt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RetSystem() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PayLoc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PayLoc2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BirthYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ExemSit() As Char
            ''' <summary>
            ''' EmpInfoRfu covers offsets 147 through 182. It is followed by the control fields and
            ''' the run of one-character flags.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=36)> _
            Friend EmpInfoRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend ControlDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend ControlSeq() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend StateCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend HandEnteredFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RetFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend SsnFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend W23pSlFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RetplanFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend StatEmployee() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RecordSource() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend StateGrossIsValid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend SuffixIsValid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend SuppressW2Print() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend SsnChgFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend FlagRfu() As Char
            ''' <summary>
            ''' The flag block ends at offset 212, so FedGross starts at offset 213. From here
            ''' twenty-four ten-character amounts run unbroken to offset 452.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend FedGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend FicaGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Fica() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend MedicareGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Medicare() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Fit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Sit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Sdi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Eic() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend CarAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend FringeOther() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend NtxGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Gli() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Sui() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend NqpNon457() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Nqp457() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Eme() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend StateGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RetAddBack() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend DepCare() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend LocalGross1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend LocalTax1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend LocalGross2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend LocalTax2() As Char
            ''' <summary>
            ''' LocalCode1 sits at offsets 453-454, immediately after the last of the ten-character
            ''' amounts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend LocalCode1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend LocalCode2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DcCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend DcEmpe() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend DcEmpr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AddDcCode1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AddDcEmpe1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AddDcEmpr1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AddDcCode2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AddDcEmpe2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AddDcEmpr2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AddDcCode3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AddDcEmpe3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AddDcEmpr3() As Char
            ''' <summary>
            ''' The three AddDc groups end at offset 540, so SickPay starts at offset 541.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend SickPay() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Ret1Ts() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Ret2Ts() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Ret3Ts() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Section125() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend OtherNtx() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend UncollOasdi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend UncollMedi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CityCode1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CityCode2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend CityGross1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend CityTax1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend CityGross2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend CityTax2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend FitAddbackGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EmployerHsa() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend SitAddbackGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Roth401k() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Roth403b() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EmployerMsa() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Seber() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend AdoptionBen() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend HireExemWages() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EmployerHealth() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Roth457b() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EmployerHealthAdj() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RfuAmt_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RfuAmt_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RfuAmt_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RfuAmt_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RfuAmt_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend RfuAmt_6() As Char
            ''' <summary>
            ''' The six RfuAmt fields end at offset 844, so SsnChgDiSsn covers offsets 845 through
            ''' 856.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend SsnChgDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend ActualSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend FaUseFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=23)> _
            Friend FaStateProvince() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> _
            Friend FaPostalCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend FaCountryCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=34)> _
            Friend FaCountryName() As Char
            ''' <summary>
            ''' Rfu covers offsets 941 through 1023 and is the last field. Its 83 characters bring
            ''' the total to exactly 1024.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=83)> _
            Friend Rfu() As Char
            ''' <summary>
            ''' Builds the record text by marshaling Me into unmanaged memory, copying all SizeOf
            ''' bytes into arrByte, then mapping each byte to one character. For this layout the
            ''' result is 1024 characters long. Any exception is shown in a message box and then
            ''' rethrown as an ApplicationException. That exception carries only the text of the
            ''' original message and stack trace, not the original exception object.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ReturnVal As String
                    ' iTotLen and the array bound on the next line both come from SizeOf. An upper
                    ' bound of SizeOf-1 gives exactly SizeOf elements, so the Copy below fills
                    ' arrByte exactly.
                    Dim iTotLen As Int32 = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arrByte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' This method owns the unmanaged buffer. The Finally below releases it whether
                    ' marshaling succeeds or throws.
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iTotLen)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes at its sequential
                        ' offset. Conversion uses the system ANSI code page.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, iPtr, True)
                        ' The bytes must reach managed memory here, before the Finally frees iPtr.
                        Runtime.InteropServices.Marshal.Copy(iPtr, arrByte, 0, iTotLen)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)
                    End Try
                    ' The array passed here is never Nothing, so ByteArrayToString's all-spaces
                    ' branch is not taken from this path.
                    ReturnVal = ByteArrayToString(arrByte)
                    Return ReturnVal
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it, and only then is the
                    ' ApplicationException thrown to the caller.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' Return the string of the hp structure

            End Function
            ''' <summary>
            ''' Reverse of AsString. It returns a new HPStruct built from str and leaves Me
            ''' unchanged; Me supplies only the size and the type. A shorter string is first padded
            ''' with spaces to the full record length, because PtrToStructure reads SizeOf bytes
            ''' from the start of the buffer whatever the length of the string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' The whole conversion sits inside this Try, and failures are reported the same
                ' way as in AsString: a message box, then an ApplicationException.
                Try
                    Dim il As Integer

                    ' Get the length of the hpString
                    il = Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Do a bit copy from the hp string into a new HP Structure
                    Dim ptrString As IntPtr
                    ' For example, a 200-character str gets 824 trailing spaces, so every field
                    ' past the text reads as spaces. A str longer than 1024 is not trimmed; only
                    ' its first 1024 bytes are read. Offsets stay aligned only while each
                    ' character converts to a single ANSI byte. When str is Nothing, Nothing is
                    ' passed on and StringToHGlobalAnsi returns IntPtr.Zero.
                    ptrString = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(il)))
                    Dim ob As Object
                    ' PtrToStructure creates a fresh HPStruct and fills each Char array from its
                    ' offset. Me.GetType only names the target type; none of Me's field values are
                    ' read. For IntPtr.Zero it returns Nothing.
                    ob = Runtime.InteropServices.Marshal.PtrToStructure(ptrString, Me.GetType)
                    Dim hps As HPStruct
                    ' This branch is reached when str was Nothing. The result is then a default
                    ' HPStruct whose arrays are all Nothing, not space-filled.
                    If ob Is Nothing Then
                        hps = New HPStruct
                    Else
                        hps = DirectCast(ob, HPStruct)
                    End If
                    ' The ANSI copy can be released here because the new structure already holds
                    ' its own managed arrays. FreeHGlobal does nothing when given IntPtr.Zero.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptrString)
                    Return hps
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' Return the copied hpstructure
            End Function
            ''' <summary>
            ''' Maps each byte to exactly one character with Chr, so the output length equals the
            ''' array length and every field offset is preserved. Bytes 0-127 become the matching
            ''' ASCII characters, and higher values go through the current ANSI code page. The
            ''' method is Shared, so it uses no instance state.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Purpose: To convert a byte array to a string
                    Dim iStructSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' CChar(Space(1)) is a single space, so a Nothing array yields a blank
                        ' string as long as the marshaled size of sHPInt.
                        Return New String(CChar(Space(1)), iStructSize)
                        ' Make a string of spaces by taking the length of the structure an filling with blanks
                    End If
                    ' Starting from an empty string means an empty array returns "" rather than
                    ' Nothing.
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        ' Each pass builds a new string. Zero bytes become NUL characters rather
                        ' than spaces, so unset bytes stay visible in the result.
                        str += Chr(b).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian with two bytes per character, so a
            ''' 1024-character record gives 2048 bytes. The rest of this structure uses one byte per
            ''' character instead. A Nothing str makes GetBytes throw ArgumentNullException, which
            ''' is reported and rethrown below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Purpose: To convert a string to a byte array
                    ' code below converts the string on a character by character basis into the byte array
                    Dim encoding As New System.Text.UnicodeEncoding
                    Dim byteArray() As Byte

                    byteArray = encoding.GetBytes(str)

                    Return byteArray
                Catch ex As Exception
                    ' Reported the same way as the other helpers: a message box first, then an
                    ' ApplicationException built from the original exception's text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC16.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' Get the bytes using the unicode encoding
                ' Return the byte array
            End Function

        End Structure
    End Structure

End Class
