' Defines fixed-width payroll record layouts and converts them between in-memory structures and
' flat text. W2REC18's private QDBIStruct lays out one ANSI record with one byte per character.
' AsString copies the structure into unmanaged memory, then into bytes, then into characters.
' FromString pads text to the record length and reads it back into a new structure.
' XPI_D_EMP_PAY_DED holds deduction values and bookkeeping fields, and it reports the byte size of
' the record format chosen by a format name. It uses shared instances only to measure sizes, and
' every catch block shows a message box before it throws an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure W2REC18
        Implements IMasterfileRetriever

#Region "Private QDBI Structure"

        ''' <summary>
        ''' Sequential layout with CharSet.Ansi puts each field right after the one before it, and
        ''' each character takes one byte. So the record length is the sum of the SizeConst values,
        ''' and a field's offset is the sum of the sizes before it. Reordering or resizing any field
        ''' shifts every field after it and changes the text format that AsString and FromString
        ''' produce.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure QDBIStruct
            ''' <summary>
            ''' Worked offsets: DiNo fills bytes 0 to 2, Ssn fills 3 to 11, EmpType fills 12 and
            ''' ExtrefNo fills 13 to 18. TaxYear therefore starts at byte 19 and ends at 22.
            ''' </summary>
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
            ''' <summary>
            ''' ZipCode, ZipDash and ZipExt sit next to each other, so together they take 5 + 1 + 4
            ''' = 10 consecutive characters of the record.
            ''' </summary>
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
            ''' From here on, most amounts are 10-character text fields rather than numbers. Any
            ''' numeric parsing or formatting has to happen outside this structure.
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char

            ''' <summary>
            ''' Returns the record as a string with exactly one character per byte of the marshaled
            ''' layout. This is the text form that FromString reads back.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf uses only the type's layout, so every instance gets the same
                    ' size no matter what its fields contain.
                    Dim arrSize As Integer = Marshal.SizeOf(Me)
                    'create a byte array and copy the buffer in it
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    'get pointer to allocate unmanaged memory
                    Dim ptr As IntPtr
                    ' The unmanaged buffer is exactly one record long, so the copy below reads no
                    ' more than StructureToPtr wrote.
                    ptr = Marshal.AllocHGlobal(arrSize)
                    'copy the structure to ptr and marshal it
                    ' from managed to unmanaged memory.
                    Try
                        ' This writes each char array as ANSI bytes at its sequential offset,
                        ' following the layout attributes.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Pulls the raw record bytes back into managed memory so they can be
                        ' turned into text after the buffer is released.
                        Marshal.Copy(ptr, arr, 0, arrSize)
                        'and free the space
                    Finally
                        ' Runs in Finally so the buffer is released even if marshaling or copying
                        ' throws; the outer Catch then reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Because ByteArrayToString maps each byte to one character, the returned
                    ' string's length equals arrSize.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Shows the failure on screen before throwing. The new ApplicationException
                    ' carries the original message and stack trace only as text, so callers that
                    ' catch by exception type see ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new QDBIStruct from text and leaves the current instance unchanged. Only
            ''' Me's type and size are used, so the method can be called on any instance.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim arrSize As Integer = Marshal.SizeOf(Me)
                    'get pointer to allocate unmanaged memory
                    Dim ptr As IntPtr
                    ' Padding with spaces to arrSize makes the ANSI buffer at least one full
                    ' record long, so short input fills the trailing fields with spaces. For
                    ' example, a 13-character string ends at ExtrefNo and every later field reads
                    ' as spaces. Longer text is not cut here, but only the first arrSize bytes
                    ' reach the fields.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                    ' Me.GetType() is QDBIStruct, so the bytes are read using the same field order
                    ' and sizes that AsString wrote.
                    Dim p As Object = Marshal.PtrToStructure(ptr, Me.GetType()) ' gets structure from ptr
                    Dim ret As QDBIStruct
                    ' If no structure comes back, a default QDBIStruct, whose char arrays are all
                    ' Nothing, is returned instead.
                    If p Is Nothing Then
                        ret = New QDBIStruct
                    Else
                        ret = CType(p, QDBIStruct) 'structure from ptr is cast into ret
                    End If
                    ' The buffer from StringToHGlobalAnsi has to be released with FreeHGlobal,
                    ' which this line does once the structure has been read out.
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns raw record bytes into a string, one character per byte. AsString uses it as
            ''' its last step.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim piStructSize As Integer
                    ' The size is read before the Nothing check and is only needed when no bytes
                    ' are given.
                    piStructSize = Marshal.SizeOf(sQDBIInt)
                    ' Input of Nothing gives a record-length string of spaces, which works as a
                    ' blank record. Space(1) is a one-character string, and Option Strict Off lets
                    ' it convert to the Char that this String constructor takes.
                    If byteArray Is Nothing Then Return New String(Space(1), piStructSize)
                    Dim encodedString As String = ""
                    ' Chr maps bytes 0 to 127 directly and higher bytes through the current ANSI
                    ' code page, so every byte becomes exactly one character. Byte 65, for
                    ' example, becomes "A".
                    For Each b As Byte In byteArray
                        encodedString &= (Chr(b)).ToString
                    Next
                    Return encodedString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to bytes using UTF-16 rather than the one-byte-per-character form
            ''' that the record layout uses.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding with no arguments is little-endian UTF-16, and GetBytes adds
                    ' no byte order mark. Each character becomes two bytes, so "AB" gives 4 bytes.
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

    End Structure

    <StructLayout(LayoutKind.Sequential)> Partial Public Structure XPI_D_EMP_PAY_DED
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fields declared with Dim in a Structure are Public. Tag and ExtraData stay Nothing
        ''' unless the instance was made with the dummy-argument constructor.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty starts as False, and nothing shown here sets it.
        ''' </summary>
        Dim IsDirty As Boolean

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so this one
        ''' takes an argument that it ignores. Its only job is to create Tag and ExtraData. A value
        ''' made with plain New leaves both as Nothing, so code that uses ExtraData on such a value
        ''' must create it first.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "Dynamic Structure Information"

        ''' <summary>
        ''' These shared instances exist only to be passed to Marshal.SizeOf. The size comes from
        ''' the type's layout, so their field values never matter and they never need to be filled
        ''' in.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI size. Any
            ' other value, including Nothing or an empty string, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' For example, GetSize(" qdbi ") and GetSize("QDBI") both land here and return
                    ' the QDBIStruct record length.
                    Return Marshal.SizeOf(sQDBIInt) 'MPIO size
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format name other than QDBI, including misspellings, silently gets
                    ' this size instead of an error.
                    Return Marshal.SizeOf(sHPInt) 'MPIO size
                Catch ex As Exception
                    ' The error text names this branch differently from the QDBI branch above, so
                    ' the message shows which size lookup failed.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

        ''' <summary>
        ''' These are the deduction row values. GetSize does not measure them; it reports only the
        ''' sizes of the two shared format instances above.
        ''' </summary>
        Dim PiedDiNo As String
        Dim PiedYrNo As String
        Dim PiedId As String
        Dim PiedSsn0 As String
        Dim PiedSsn As String
        Dim PiedSeq As String
        Dim PiedDedCode As String
        ''' <summary>
        ''' Amounts are held here as Double, while the record layouts above store amounts as
        ''' 10-character text.
        ''' </summary>
        Dim PiedDedAmt As Double
        Dim PiedCtdDedAmt As Double
        ''' <summary>
        ''' The audit date is a Date and the audit time is a separate Integer, so a full audit
        ''' timestamp needs both fields.
        ''' </summary>
        Dim PiedAuditDate As Date
        Dim PiedAuditTime As Integer
        Dim PiedAuditId As String

    End Structure
End Class
