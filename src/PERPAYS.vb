' Defines two W-2 record structures, nested in PERPAY, that move between typed values and
' fixed-width character records. W2REC22 holds QDBIStruct, a sequential ANSI layout of fixed-size
' char arrays. AsString marshals that layout to unmanaged memory and reads it back as a string
' with one character per byte. FromString does the reverse, parsing such a string into a new
' QDBIStruct. W2REC20 carries the same fields as typed .NET values, plus Tag, ExtraData and
' IsDirty, and its GetSize reports the byte size of the QDBI or HP layout using shared default
' instances. Every method here that catches an error shows a message box and then rethrows it as
' an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

    Partial Public Structure W2REC22
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with the Ansi charset makes each Char marshal as one byte, so each
        ''' ByValArray field takes exactly its SizeConst bytes, with no padding between fields. The
        ''' sizes add up to 1024 bytes, which is what Marshal.SizeOf returns and how long AsString's
        ''' string is. Declaration order is the record's byte order, so inserting, removing or
        ''' resizing a field shifts every later field and changes the total.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            ''' <summary>
            ''' EmpInfoRfu's 36 characters bring the running total to 183 bytes. The control, state
            ''' and flag fields below take the record to 213 before the amounts begin.
            ''' </summary>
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char
            ''' <summary>
            ''' From here, most amounts are 10-character text slots. The layout enforces no numeric
            ''' format, so whatever characters a slot holds are copied byte for byte into and out of
            ''' the record.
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
            ''' These four slots take the place of W2REC20's four-element RfuAmt array, one slot per
            ''' element.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            ''' <summary>
            ''' Taking the record past the amounts, SsnChgDiSsn starts at byte 845, after 213 bytes
            ''' of identity and flag fields and 632 bytes of amounts and codes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char
            ''' <summary>
            ''' Rfu is sized to fill the layout: the fields before it total 941 bytes, and 941 + 83
            ''' = 1024.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char

            'Must convert structure to string to pass through c++ program (Handler Procs)
            '- insteam, use .fromstring and .asstring and union
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the marshalled (unmanaged) size, 1024 bytes, not the
                    ' managed size. The byte buffer and the unmanaged block are both sized from
                    ' it, so the Copy below fills the buffer exactly.
                    Dim siStruct As Integer = Marshal.SizeOf(Me)
                    Dim tmp1(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr1 As IntPtr = Marshal.AllocHGlobal(siStruct)
                    Try
                        ' StructureToPtr writes each char array into the unmanaged block as ANSI
                        ' bytes, in field order, producing the fixed-width record.
                        Marshal.StructureToPtr(Me, ptr1, True)
                        Marshal.Copy(ptr1, tmp1, 0, siStruct)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(ptr1)
                    End Try
                    ' The result is one character per record byte, so a full record gives a
                    ' 1024-character string.
                    Return ByteArrayToString(tmp1)
                Catch ex As Exception
                    ' The caught exception survives only as text inside the new
                    ' ApplicationException's message; no inner exception is attached, so callers
                    ' can catch the type but not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'AsString
            ''' <summary>
            ''' FromString returns a new QDBIStruct parsed from str and leaves Me unchanged, so
            ''' callers must use the return value. Me is used only for its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim siStruct As Integer = Marshal.SizeOf(Me)
                    Dim ptrNew As IntPtr
                    ' StringToHGlobalAnsi converts to the system ANSI code page and adds a null
                    ' terminator. PtrToStructure then reads a full record's worth of bytes, so a
                    ' shorter str is first padded with spaces to a full-width record such as
                    ' AsString returns.
                    ptrNew = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(siStruct)))
                    ' PtrToStructure reads exactly siStruct bytes from the start of the buffer and
                    ' splits them into the char arrays by position. Input longer than a record
                    ' contributes only its leading bytes: for a 1030-character string, the last 6
                    ' are ignored.
                    Dim tmpq As QDBIStruct = Marshal.PtrToStructure(ptrNew, Me.GetType())
                    ' The buffer can be freed at this point because PtrToStructure has already
                    ' copied its bytes into the managed arrays of tmpq.
                    Marshal.FreeHGlobal(ptrNew)
                    Return tmpq
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the output length always equals the
            ''' array length. Byte values 0 to 127 map straight to ASCII. Values 128 to 255 go
            ''' through the current code page, matching the ANSI bytes written by StructureToPtr.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' iSize is only used for the Nothing case below, where it sets the length of
                    ' the blank record.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing array gives a record-length string of spaces, a blank record
                    ' rather than an empty string. CType(Space(1), Char) supplies the single space
                    ' character that is repeated.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)
                    Dim byteString As String = ""
                    For Each singleByte As Byte In byteArray
                        ' Zero bytes become NUL characters and are kept, not trimmed, so the
                        ' string keeps its full record width.
                        byteString += Chr(singleByte).ToString  '08/11/07 () added .tostring
                    Next
                    Return byteString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'ByteArrayToString
            ''' <summary>
            ''' Uses UnicodeEncoding (UTF-16), which writes two bytes per character. A
            ''' 1024-character record from AsString therefore gives 2048 bytes, so this is not the
            ''' inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding()
                Try
                    ' GetBytes throws ArgumentNullException for a Nothing string; the Catch below
                    ' reports it and rethrows it like any other error.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "W2REC22" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure W2REC20
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New. The ignored string
        ''' argument lets callers get an instance with its reference fields created; a
        ''' default-constructed W2REC20 has Tag, ExtraData and RfuAmt all set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' Upper bound 3 gives four elements, indices 0 to 3. That matches the ArraySize(3)
            ' attribute on RfuAmt and the four RfuAmt_n slots in the character layout.
            RfuAmt = New Double(3) {}
        End Sub

        ''' <summary>
        ''' Tag holds any object a caller attaches; the constructor puts a plain placeholder object
        ''' here, not a value read from a record.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is a name-to-value bag for data outside the fixed fields. It exists only after
        ''' New(dummy) has run, so code that adds to it must expect Nothing on default-constructed
        ''' instances.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty starts as False on any new instance, and nothing in this structure changes it.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' DiNo and other identifiers are held as Integer, so leading zeros that their fixed-width
        ''' text slots may carry cannot be kept in this field alone.
        ''' </summary>
        Public DiNo As Integer
        ''' <summary>
        ''' Filler has no field of the same name in the QDBI character layout; every other record
        ''' field here mirrors one there by name.
        ''' </summary>
        Public Filler As Integer
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer
        Public TaxYear As String
        ''' <summary>
        ''' DateChanged is a DateTime here, while the character layout keeps it as an 8-character
        ''' slot.
        ''' </summary>
        Public DateChanged As DateTime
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
        ''' <summary>
        ''' Amounts are Doubles here, compared with the 10-character text slots of the character
        ''' layout.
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
        ''' ArraySize carries the same upper bound, 3, that the constructor uses to allocate RfuAmt.
        ''' </summary>
        <ArraySize(3)>
        Public RfuAmt() As Double
        ''' <summary>
        ''' SsnChgDiSsn stays a String, matching its 12-character slot, while ActualSsn below is an
        ''' Integer, like Ssn.
        ''' </summary>
        Public SsnChgDiSsn As String
        Public ActualSsn As Integer
        Public FaUseFlag As String
        Public FaStateProvince As String
        Public FaPostalCode As String
        Public FaCountryCode As String
        Public FaCountryName As String
        Public Rfu As String

        ''' <summary>
        ''' The two shared instances never hold record data; GetSize passes them to Marshal.SizeOf
        ''' only to measure each layout's marshalled size.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Only "QDBI", after Trim and UCase, selects the QDBI layout size. Any other value,
        ''' including Nothing, returns the HP layout's size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' UCase runs before Trim, so the comparison is case-insensitive and ignores
            ' surrounding spaces: both "qdbi " and "QDBI" choose the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns the marshalled byte size of the QDBIStruct layout, the record length
                    ' that the string-conversion methods work with.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    ' The QDBI branch labels its error GetSizeQDBI and the other branch labels it
                    ' GetSizeMPE, so a message shows which layout's size failed.
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "W2REC20" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "W2REC20" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Every format string other than QDBI, including an empty one, falls through
                    ' to the size of the HP layout.
                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "W2REC20" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "W2REC20" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If

        End Function 'GetSize
    End Structure

End Class
