' Holds a wage and tax record of PERPAY in two forms: W2REC22 keeps one record as typed public
' fields (Integer, String, Date, Double), and the QDBIStruct nested in W2REC23 describes nearly
' the same field names as a fixed-width text layout of 1024 one-byte characters. QDBIStruct
' converts between that layout and a String in both directions. AsString marshals the struct into
' unmanaged memory and turns each byte into one character. FromString pads a string, copies it to
' ANSI memory and marshals it back into a new struct. W2REC22.GetSize reports the byte length of
' the QDBI layout or of an HP layout, using shared default instances only as type samples for
' Marshal.SizeOf. Each conversion method shows a message box on failure and then throws an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class PERPAY
    Partial Public Structure W2REC23
        Implements IMasterfileRetriever
#Region "Brace Matching Region"

#End Region

#Region "IMasterFileRetriever Code REGION: DO NOT MODIFY CODE IN THIS REGION BY HAND"
        ''' <summary>
        ''' Field order and each SizeConst fix the byte offset of every field, because the struct is
        ''' marshalled sequentially with one byte per Char. The widths add up to 1024 bytes.
        ''' Reordering a field or changing any width moves every later field, and also changes the
        ''' size returned by GetSize and the length of every string read or written.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            ''' <summary>
            ''' Ssn takes bytes 3 to 11, directly after the three bytes of DiNo at offsets 0 to 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            ''' <summary>
            ''' LastName starts at byte 31, after 3+9+1+6+4+8 bytes of the fields before it.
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
            ''' <summary>
            ''' EmpInfoRfu fills bytes 147 to 182, so ControlDi begins at 183 and ControlSeq at 186.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
            ''' <summary>
            ''' The eleven one-character flags from HandEnteredFlag to SsnChgFlag take bytes 193 to
            ''' 203. FlagRfu then fills bytes 204 to 212.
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char
            ''' <summary>
            ''' Amounts are held here as 10-character text. FedGross starts at byte 213, and the 24
            ''' amounts up to LocalTax2 end at byte 452.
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
            ''' <summary>
            ''' The eight amounts from SickPay to UncollMedi take bytes 541 to 620.
            ''' </summary>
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateNtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateOtherNtx() As Char
            ''' <summary>
            ''' These four 10-byte slots (bytes 805 to 844) line up with the four elements of
            ''' W2REC22.RfuAmt.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char
            ''' <summary>
            ''' Rfu takes bytes 941 to 1023, which brings the total to exactly 1024. Widening
            ''' another field without shrinking this one by the same amount changes the record
            ''' length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char

            ''' <summary>
            ''' Returns the record as a string of one character per byte, so a record always yields
            ''' a string of Marshal.SizeOf(Me) characters, 1024 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    ' Marshal.SizeOf works on a boxed copy of Me. The result depends only on the
                    ' layout, so the same value sizes both the managed array and the unmanaged
                    ' buffer.
                    size = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes each Char array at its fixed offset as single ANSI bytes. The
                        ' unmanaged block is then copied byte for byte into the managed array.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        ' Releasing the buffer in Finally frees it even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The byte array always has the full record length here, so the Nothing branch
                    ' of ByteArrayToString is never taken from this call.
                    Return ByteArrayToString(a)
                Catch ex As Exception
                    ' The ApplicationException carries only the original message and stack trace
                    ' as text; the original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to a full record. PtrToStructure reads
            ''' Marshal.SizeOf bytes from the buffer that StringToHGlobalAnsi allocates, and that
            ''' buffer only holds the padded string's characters plus a terminator. The string is
            ''' converted to the ANSI code page first, so characters that code page cannot represent
            ''' do not survive the round trip.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size As Integer
                    size = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' PadRight never shortens a string. A 10-character input becomes 1024
                    ' characters, but a 1100-character input stays 1100 long and only its first
                    ' 1024 bytes are read into the fields.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tempMPE As QDBIStruct
                    ' PtrToStructure builds a new struct from the buffer and leaves Me unchanged,
                    ' so callers must use the returned value.
                    tempMPE = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return tempMPE
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts marshalled record bytes back into text, mapping each byte to one character
            ''' through Chr, so the string length equals the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim size As Integer
                    ' The size comes from the shared QDBIStruct sample. It matters only for the
                    ' Nothing case, which yields a full record of 1024 spaces.
                    size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim reportString As String
                    reportString = ""
                    ' Chr maps bytes above 127 through the current ANSI code page, matching the
                    ' ANSI conversion used by FromString.
                    For Each b As Byte In byteArray
                        ' The result is built by concatenation, so a 1024-byte record goes through
                        ' 1024 successive string copies.
                        reportString = reportString & Chr(b).ToString()
                    Next
                    Return reportString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 little-endian bytes, two per character. A 1024-character record
            ''' string therefore gives 2048 bytes, not the one-byte-per-character layout that
            ''' ByteArrayToString reads. A Nothing input raises ArgumentNullException inside
            ''' GetBytes, which is then rethrown as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim uniEncoding As New System.Text.UnicodeEncoding()
                    Return uniEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region
    End Structure
    Partial Public Structure W2REC22
        Implements IMasterfileRetriever
#Region "Brace Matching Region"

#End Region
        ''' <summary>
        ''' Tag, ExtraData and IsDirty have no counterpart in QDBIStruct; they ride along with the
        ''' record in memory only. Tag and ExtraData are created only by the String constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' DiNo is numeric here but takes three characters in the QDBI layout.
        ''' </summary>
        Public DiNo As Integer
        ''' <summary>
        ''' Filler has no field of its own in QDBIStruct.
        ''' </summary>
        Public Filler As Integer
        ''' <summary>
        ''' A nine-digit value fits in Integer, because 999999999 is below the Integer maximum of
        ''' 2147483647.
        ''' </summary>
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer
        Public TaxYear As String
        ''' <summary>
        ''' DateChanged is a Date here but eight characters wide in the QDBI layout.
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
        ''' ControlDi is an Integer here, while ControlSeq stays a String, though both are text in
        ''' QDBIStruct.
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
        Public SuppressW2Print As String '--> Only for MI produce Federal W-2 alone letter (H), exclude from W-2 printing.
        Public SsnChgFlag As String '--> This box's value is from the remarks file.  non-blank means it is from SSN change to U.
        Public FlagRfu As String
        ''' <summary>
        ''' Each monetary field is a Double here but a 10-character text field in QDBIStruct.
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
        Public CityCode1 As String '--> Changed to 2 but is 1 still in datafile as 3 did not need to add code to expand since col 178 is blank
        Public CityCode2 As String '--> Changed to 2 but is 1 still in datafile as 3 did not need to add code to expand since col 179 is blank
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
        ''' Unlike the QDBI layout, which has four separate slots, the reserved amounts are kept as
        ''' one array.
        ''' </summary>
        <ArraySize(3)>
        Public RfuAmt() As Double
        Public SsnChgDiSsn As String '--> This is from the W23QNEW.dat file, and should overwrite other Ssn fields
        Public ActualSsn As Integer '--> This is filled in with Ssn whenever it is being passed out. If this was defined as a different type than the Ssn field, it allowed comparison of columns with just numeric data.
        Public FaUseFlag As String '--> This is to determine the use of the Foreign Address fields below.  Use if 'Y'
        Public FaStateProvince As String
        Public FaPostalCode As String
        Public FaCountryCode As String
        Public FaCountryName As String
        Public Rfu As String

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so the value of
        ''' dummy is ignored and it only serves to run this setup. A W2REC22 created without this
        ''' constructor has Tag, ExtraData and RfuAmt all set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 3 creates indices 0 to 3, four elements matching
            ' RfuAmt_1 to RfuAmt_4 in QDBIStruct.
            ReDim RfuAmt(3)
        End Sub

        ''' <summary>
        ''' The shared instances are never filled in; they exist only so Marshal.SizeOf has a typed
        ''' value to measure, and a default structure still boxes to a non-Nothing object.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing
        ''' <summary>
        ''' The string is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
        ''' the QDBI layout. Any other value, including Nothing, returns the HP layout size.
        ''' For QDBI the result is 1024.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Only an exact match to QDBI after trimming and upper-casing takes this branch; every
            ' other string falls through to the HP size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC22.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC22.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch measures HPStruct through its shared sample in the same way.
                    ' Its error message uses the label GetSizeMPE, so the two branches can be told
                    ' apart in a report.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC22.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC22.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


    End Structure
End Class
