Imports System.Runtime.InteropServices
Imports System.Text

Imports TELTANOR.CDO
Imports TELTANOR.CDO.Fields
Imports TELTANOR.Data
Partial Public Class PERPAY

    ''' <summary>
    ''' ECF W2REC15 structure to hold W2 data
    ''' </summary>
    Partial Public Structure W2REC15
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width text layout of one W2 record. Field order is byte order in the record and
        ''' each SizeConst is a column width. Inserting, removing or resizing a field therefore
        ''' shifts every field after it. Under the default ANSI marshalling each Char takes one byte
        ''' and no field needs padding, so the widths add up to the record length of 1024.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            ''' <summary>
            ''' Worked offsets, counting from 0: DiNo 0-2, Ssn 3-11, EmpType 12, ExtrefNo 13-18,
            ''' TaxYear 19-22 and DateChanged 23-30. That puts LastName at 31-50.
            ''' </summary>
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
            ''' <summary>
            ''' The ten one-character flags from here to SuppressW2Print occupy offsets 193-202, and
            ''' FlagRfu follows at 203-212.
            ''' </summary>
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
            ''' The amount block starts here at offset 213. Each amount is a 10-character column, so
            ''' FicaGross starts at 223 and the 24 amounts through LocalTax2 end at 452.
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
            ''' <summary>
            ''' After the deferred-compensation codes and amounts, CityCode1 starts at offset 621.
            ''' </summary>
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
            ''' Filler to the full record length. The fields above take 845 characters, leaving 179
            ''' of 1024. Width added to any field elsewhere must come out of this one, or the record
            ''' length changes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)> Friend Rfu() As Char

            ''' <summary>
            ''' Returns the record as one fixed-width string, one character per byte, in field
            ''' order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' Copies every field into unmanaged memory at its declared width. This step
                    ' turns declaration order into character position.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message box blocks until someone dismisses it, so a caller running
                    ' without a user waits here. The new exception carries only the original
                    ' message and stack text; the original exception is not attached as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a fixed-width record into a new QDBIStruct. This instance supplies only its
            ''' type and is not changed. A shorter str is first padded with spaces to the full
            ''' record width, because PtrToStructure reads that many bytes from the buffer whatever
            ''' the string's length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' Converts the string to ANSI, one byte per character plus a terminating zero
                    ' byte, to match the one-byte-per-Char layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' The buffer can be released here because PtrToStructure has already built
                    ' managed Char arrays for the result.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the result is as long as the array: 1024
            ''' characters for a full record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(W2REC15.sQDBIInt)
                    ' A missing array yields a blank record of full width rather than an empty
                    ' string, so fixed-position reads on the result still line up.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim result As String = ""
                    For Each currentByte As Byte In byteArray
                        ' Chr maps 0 to 127 to the same ASCII characters. Bytes above 127 depend
                        ' on the ANSI code page in effect, as does the conversion back in
                        ' FromString.
                        result &= Chr(currentByte).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16, two bytes per character, so its output is twice the string length
            ''' and does not reverse ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    ''' <summary>
    ''' ECF W2REC16 structure to hold W2 data
    ''' </summary>
    Partial Public Structure W2REC16
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of the W2 data. Tag and ExtraData stay Nothing
        ''' unless the String constructor is used.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Company Number
        ''' </summary>
        Public DiNo As Integer

        ''' <summary>
        ''' FILLER
        ''' </summary>
        Public Filler As Integer

        ''' <summary>
        ''' Social Security Number
        ''' </summary>
        Public Ssn As Integer

        ''' <summary>
        ''' T = Temporarys, P=Pensioners, C=Casuals, A= Active School
        '''  will always be T as we dont allow others to get here
        ''' </summary>
        Public EmpType As String

        ''' <summary>
        ''' Extract reference no. from ECF Def extension
        ''' </summary>
        Public ExtrefNo As Integer

        ''' <summary>
        '''  Year that this data is valid for
        ''' </summary>
        Public TaxYear As String

        ''' <summary>
        '''  date at any time it is changed
        '''</summary>
        '''<remarks>this was in QDBI and MPE has it as "DATE" as a char[8], so I don't know what the type should be</remarks>
        Public DateChanged As System.DateTime

        ''' <summary>
        ''' Last name on W2
        ''' </summary>
        Public LastName As String

        ''' <summary>
        '''  First name
        '''</summary>
        Public FirstName As String

        ''' <summary>
        ''' Mid Initial
        ''' </summary>
        Public Mi As String

        ''' <summary>
        ''' Only Jr, II, III, sr
        ''' </summary>
        Public Suffix As String

        ''' <summary>
        ''' Street 1 (address info)
        ''' </summary>
        Public Street As String

        ''' <summary>
        ''' city zipcode (address info)
        ''' </summary>
        Public City As String

        ''' <summary>
        ''' State of the returner
        ''' </summary>
        Public State As String

        ''' <summary>
        ''' zipcode info
        ''' </summary>
        Public ZipCode As String

        ''' <summary>
        ''' -
        ''' </summary>
        Public ZipDash As String

        ''' <summary>
        '''  zipcode ext
        ''' </summary>
        Public ZipExt As String

        ''' <summary>
        ''' PC_NO
        ''' </summary>
        Public PcNo As String

        ''' <summary>
        ''' SYSTEM_CODE
        ''' </summary>
        Public RetSystem As String

        ''' <summary>
        ''' This distict (little chaacter 2 division 1) will it be alway have 2 numerica
        ''' </summary>
        Public PayLoc As String

        ''' <summary>
        ''' position 3 = LOCATION   XX_2
        ''' </summary>
        Public PayLoc2 As String

        ''' <summary>
        ''' Extracted from Date of Birth
        ''' </summary>
        Public BirthYear As String

        ''' <summary>
        ''' Status, old or new or excempt must be ='NO' if its not to work
        ''' </summary>
        Public ExemSit As String

        ''' <summary>
        ''' placehold, some data stored here
        ''' </summary>
        Public EmpInfoRfu As String

        ''' <summary>
        '''  company number
        ''' </summary>
        Public ControlDi As Integer

        ''' <summary>
        ''' Ecf record sequencis incremental number that get load into ecf
        ''' </summary>
        Public ControlSeq As String

        ''' <summary>
        ''' Addition code from state
        ''' </summary>
        Public StateCode As String

        ''' <summary>
        ''' Addition data not obtain from ECF if Y means comes from screen entry
        ''' </summary>
        Public HandEnteredFlag As String

        ''' <summary>
        ''' X Arkansas=3
        ''' </summary>
        Public RetFlag As String

        ''' <summary>
        ''' A= Ssn verify, N = Srr notices, F= FICS notice
        ''' </summary>
        Public SsnFlag As String

        ''' <summary>
        ''' Additional code form registrar
        ''' </summary>
        Public W23pSlFlag As String

        ''' <summary>
        ''' R is retirement, L IS NOT AFCELME
        ''' </summary>
        Public RetplanFlag As String

        ''' <summary>
        ''' Y IS State employee
        ''' </summary>
        Public StatEmployee As String

        ''' <summary>
        '''  4th division of BoxF
        ''' </summary>
        Public RecordSource As String

        ''' <summary>
        ''' Additional code E_MSS = " " +
        ''' </summary>
        Public StateGrossIsValid As String

        ''' <summary>
        '''Status of suffix, if suffix is useful
        ''' </summary>
        Public SuffixIsValid As String

        ''' <summary>
        '''  Suppress of printing w2
        ''' </summary>
        Public SuppressW2Print As String

        ''' <summary>
        ''' SsnChgDi  to identify for SSN AND DINO CHNG WE ECC ON INFO it will be load to w2rec
        ''' </summary>
        Public SsnChgFlag As String

        ''' <summary>
        ''' 1st division of boxf that is use to get second ssn of employee
        ''' </summary>
        Public FlagRfu As String

        ''' <summary>
        ''' Federal income tax wage, data decipher from payment and adjustnets
        ''' </summary>
        Public FedGross As Double

        ''' <summary>
        ''' FICA tax wage which include also tips
        ''' </summary>
        Public FicaGross As Double

        ''' <summary>
        ''' OASDI/FICA tax wit held
        ''' </summary>
        Public Fica As Double

        ''' <summary>
        ''' MEDICARE wages
        ''' </summary>
        Public MedicareGross As Double

        ''' <summary>
        ''' MEDICARE tax with held
        ''' </summary>
        Public Medicare As Double

        ''' <summary>
        ''' FIT withhelds
        ''' </summary>
        Public Fit As Double

        ''' <summary>
        ''' SIT with held
        ''' </summary>
        Public Sit As Double

        ''' <summary>
        ''' SDI with held
        ''' </summary>
        Public Sdi As Double

        ''' <summary>
        ''' Advance Eic refunded
        ''' </summary>
        Public Eic As Double

        ''' <summary>
        ''' Any code is basically uslept in
        ''' </summary>
        Public CarAmount As Double

        ''' <summary>
        ''' Imputed amount taxable other fringe bnenfits included in fica and federal gross
        ''' </summary>
        Public FringeOther As Double

        ''' <summary>
        ''' Non taxable ntx wages, tips and other compensation / 20
        ''' </summary>
        Public NtxGross As Double

        ''' <summary>
        ''' Group Life incu amount
        ''' </summary>
        Public Gli As Double

        ''' <summary>
        ''' suta incu amount not in use
        ''' </summary>
        Public Sui As Double

        ''' <summary>
        ''' Non qualifing plan sect 457 , orTDAs as well
        ''' </summary>
        Public NqpNon457 As Double

        ''' <summary>
        ''' Non qualfy pure 457 orTDAs no 125
        ''' </summary>
        Public Nqp457 As Double

        ''' <summary>
        ''' Employee Moving expense under code p none tax
        ''' </summary>
        Public Eme As Double

        ''' <summary>
        ''' state gross with code e applied only to auo, not a-b
        ''' </summary>
        Public StateGross As Double

        ''' <summary>
        ''' Retire plan 125 qc addback code z
        ''' </summary>
        Public RetAddBack As Double

        ''' <summary>
        ''' Depend care assistance
        ''' </summary>
        Public DepCare As Double

        ''' <summary>
        ''' local gross
        ''' </summary>
        Public LocalGross1 As Double

        ''' <summary>
        ''' local withhel
        ''' </summary>
        Public LocalTax1 As Double

        ''' <summary>
        ''' second local cvode
        ''' </summary>
        Public LocalGross2 As Double

        ''' <summary>
        ''' second local tax withheld
        ''' </summary>
        Public LocalTax2 As Double

        ''' <summary>
        ''' first local Code
        ''' </summary>
        Public LocalCode1 As String

        ''' <summary>
        ''' second local code
        ''' </summary>
        Public LocalCode2 As String

        ''' <summary>
        ''' BoxL Dependant care
        ''' </summary>
        Public DcCode As String

        ''' <summary>
        ''' Dependant care depend personal service emploee
        ''' </summary>
        Public DcEmpe As Double

        ''' <summary>
        ''' dependant are company contribut4on
        ''' </summary>
        Public DcEmpr As Double

        ''' <summary>
        ''' Add dent/retir BoxL return
        ''' </summary>
        Public AddDcCode1 As String

        ''' <summary>
        ''' Additional dependandt return emp amount
        ''' </summary>
        Public AddDcEmpe1 As Double

        ''' <summary>
        ''' additional depependact amount return employee
        ''' </summary>
        Public AddDcEmpr1 As Double

        ''' <summary>
        ''' additional code BoxL return
        ''' </summary>
        Public AddDcCode2 As String

        ''' <summary>
        ''' addintional code returns applied to dependant return 2 bozl
        ''' </summary>
        Public AddDcEmpe2 As Double

        ''' <summary>
        ''' add code boxl return amount
        ''' </summary>
        Public AddDcEmpr2 As Double

        ''' <summary>
        ''' additional code BoxL return currently not in used, code sent to col vendor insted of added with boxlcode3 from collage vendor
        ''' </summary>
        Public AddDcCode3 As String

        ''' <summary>
        ''' add code boxl for return 3no use
        ''' </summary>
        Public AddDcEmpe3 As Double

        ''' <summary>
        ''' return 3 not in use
        ''' </summary>
        Public AddDcEmpr3 As Double

        ''' <summary>
        ''' boxv sick pay
        ''' </summary>
        Public SickPay As Double

        ''' <summary>
        ''' return 1 treatment service no use
        ''' </summary>
        Public Ret1Ts As Double

        ''' <summary>
        ''' return 2 , no use
        ''' </summary>
        Public Ret2Ts As Double

        ''' <summary>
        ''' return 3 no use
        ''' </summary>
        Public Ret3Ts As Double

        Public Section125 As Double

        Public OtherNtx As Double

        Public UncollOasdi As Double


        Public UncollMedi As Double

        Public CityCode1 As String

        ''' <summary>
        ''' corresponds to  CORECEL--Will contain 00 when there is no CITY data.
        ''' </summary>
        Public CityCode2 As String


        ''' <summary>
        ''' Cityb gross amount corresponds to  COREC15----Will contain a positive value when there is CITY data.
        ''' </summary>
        Public CityGross1 As Double

        ''' <summary>
        ''' City tax amount   corresponds to  COREC16 ----Will contain a positive value when there is CITY data.
        ''' </summary>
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

        ''' <summary>
        ''' The String constructor sizes this to six elements (upper bound 5), one per RfuAmt_1 to
        ''' RfuAmt_6 column of the fixed-width layout. On a default-constructed value it is Nothing.
        ''' </summary>
        <ArraySize(5)> Public RfuAmt() As Double

        Public SsnChgDiSsn As String
        Public ActualSsn As Integer

        ''' <summary>
        ''' Alpha character flag set to Y or N to indicate the use of the fields below for a foreign address
        ''' </summary>
        Public FaUseFlag As String

        ''' <summary>
        ''' State/Province
        ''' </summary>
        Public FaStateProvince As String

        ''' <summary>
        ''' Postal code
        ''' </summary>
        Public FaPostalCode As String

        ''' <summary>
        ''' Country code
        ''' </summary>
        Public FaCountryCode As String

        ''' <summary>
        ''' Country name
        ''' </summary>
        Public FaCountryName As String

        ''' <summary>
        ''' Rfu
        ''' </summary>
        Public Rfu As String


        ''' <summary>
        ''' These instances exist to be measured by Marshal.SizeOf. The size depends only on the
        ''' type's layout, not on the values held.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The argument is ignored. A Structure cannot declare a parameterless Sub New, so this
        ''' overload is how Tag, ExtraData and RfuAmt get allocated. New W2REC16() and the default
        ''' value leave all three as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)()
            Me.RfuAmt = New Double(5) {}
        End Sub
        ''' <summary>
        ''' New function that can return the size for both QDBI and MPE
        ''' </summary>
        ''' <param name="DataFormatString">string with either QDBI or MPE</param>
        ''' <returns>Length of either format</returns>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI
            ' layout. Any other value, Nothing included, returns the size of the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(W2REC16.sQDBIInt)
                Catch ex As Exception
                    ' Same error pattern as the conversions: a blocking message box first, then a
                    ' new exception with the original's text but not the original itself.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC16.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC16.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(W2REC16.sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC16.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC16.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
