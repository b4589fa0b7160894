' Two payroll record types are defined here, nested in PERPAY, with two views of the same fields.
' W2REC09 holds a private fixed-width layout, QDBIStruct, that turns one flat text record into
' per-field character arrays and back again through unmanaged memory. W2REC10 holds the same
' fields as typed .NET values, with amounts as Double and the SSN as Integer, plus working fields
' (Tag, ExtraData, IsDirty) that have no place in the record. GetSize on W2REC10 gives the byte
' length of one record in the QDBI layout or in the HP layout, so callers can size reads and
' buffers. Every failure shows a message box and then throws an ApplicationException.
Imports TELTANOR.QDbDataTypes
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY



    Partial Public Structure W2REC09
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Structure"
        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order with no reordering. With the
        ''' default ANSI character set each Char of a ByValArray marshals to one byte, so each
        ''' SizeConst is that field's width in bytes. Inserting, removing or resizing a field shifts
        ''' every later field in the flat record.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' The widths of all fields add up to 1024 bytes (193 through ExemSit to StateCode, 20
            ''' more through FlagRfu, 453 after the 24 ten-character amounts, and so on to Rfu).
            ''' Marshal.SizeOf of this structure and the record length both depend on that total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> Friend FlagRfu As Char()
            ''' <summary>
            ''' Each amount is ten characters of text in the record, while W2REC10 holds the
            ''' matching value as a Double.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen As Char()
            ''' <summary>
            ''' RfuAmt_1 through RfuAmt_10 are ten separate fixed fields here; W2REC10 gathers the
            ''' same ten slots into its RfuAmt array.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_10 As Char()
            ''' <summary>
            ''' The trailing 179 characters of Rfu bring the layout to its 1024-byte total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)> Friend Rfu As Char()

            ''' <summary>
            ''' Flattens this structure into a string with one character per marshaled byte, laid
            ''' out in field order.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' The size comes from the marshaled layout, not from the managed arrays, so a
                    ' Char() longer or shorter than its SizeConst does not change the buffer
                    ' length.
                    Dim BytesRequired As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr = Marshal.AllocHGlobal(BytesRequired)
                    Try
                        ' StructureToPtr writes each Char() as its fixed number of ANSI bytes into
                        ' the freshly allocated block. Copy then pulls those exact bytes into a
                        ' managed array before the Finally block frees the native memory.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, BytesRequired)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Example: a LastName of "SMITH" followed by 15 spaces appears at offsets 43
                    ' through 62 of the returned string, right after DiNo, Ssn, EmpType, ExtrefNo,
                    ' TaxYear and DateChanged (3+9+1+6+4+8 = 31 characters plus FirstName's 12).
                    Return ByteArrayToString(byteArray)


                Catch ex As Exception
                    ' The user sees the error in a blocking message box before the exception is
                    ' rethrown. Only the message text and the stack trace text are carried into
                    ' the ApplicationException, and the original exception is not attached as its
                    ' inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new QDBIStruct from a flat record string and leaves Me
            ''' unchanged. Me serves only to supply the size and the type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim BytesRequired As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes with a terminating null.
                    ' PtrToStructure then reads the full marshaled size from this buffer, so a
                    ' shorter str is first padded with spaces to that many characters.
                    Dim ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BytesRequired)))
                    ' PtrToStructure splits the buffer into fields by offset. For example,
                    ' characters 0 to 2 become DiNo and characters 3 to 11 become Ssn. Characters
                    ' beyond the marshaled size are ignored, because PadRight never shortens a
                    ' longer string.
                    Dim aStructure As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The native buffer is freed only after PtrToStructure has copied the data
                    ' into managed arrays, so aStructure does not point at freed memory.
                    Marshal.FreeHGlobal(ptr)
                    Return aStructure

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts each byte to one character with Chr, so the result has exactly as many
            ''' characters as there are bytes (1024 for a marshaled QDBIStruct). Chr maps bytes
            ''' above 127 through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' This length is used only for the Nothing case below, so that a missing array
                    ' still produces a record-sized string.
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' Space(1) is narrowed to its single space character, which makes the
                        ' result a run of blanks of the record length.
                        Return New String(Space(1), length)
                    End If

                    Dim Rtrn As String = ""
                    ' Each pass builds a new string by concatenation, so the work grows with the
                    ' square of the record length.
                    For Each B As Byte In byteArray
                        Rtrn = Rtrn & Chr(B).ToString
                    Next
                    Return Rtrn

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two UTF-16 bytes per character. Its output is therefore
            ''' twice the length of the one-byte-per-character layout that AsString and FromString
            ''' use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC09.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

    End Structure


    Partial Public Structure W2REC10
        Implements TELTANORNetBase.IMasterfileRetriever


#Region "Public Properties"
        ''' <summary>
        ''' Tag and ExtraData hold caller data that is not part of the record. They are created only
        ''' by the constructor that takes an argument.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty is a plain public flag; nothing in this structure sets or clears it.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        ''' <summary>
        ''' Filler has no field of the same name in QDBIStruct.
        ''' </summary>
        Public Filler As Integer
        ''' <summary>
        ''' Ssn is an Integer here but nine characters in the record, so any leading zeros exist
        ''' only in the text form.
        ''' </summary>
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer
        Public TaxYear As String
        ''' <summary>
        ''' DateChanged is a Date here but an eight-character field in the record.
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
        Public ControlDi As String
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
        ''' <summary>
        ''' ReDim with upper bound 9 gives ten elements, indexes 0 to 9. These match the ten
        ''' RfuAmt_1 to RfuAmt_10 fields of the QDBI layout.
        ''' </summary>
        <ArraySize(9)> Public RfuAmt() As Double
        Public Rfu As String
#End Region

#Region "Structure Declaration"
        ''' <summary>
        ''' These shared instances are never filled. They exist only so Marshal.SizeOf can measure
        ''' each layout, and that size depends only on the type's declared layout, not on field
        ''' contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' The argument is never read. A W2REC10 created as New W2REC10() or left as Nothing skips
        ''' this body, so Tag, ExtraData and RfuAmt stay Nothing until they are set elsewhere.
        ''' </summary>
        Sub New(dummy As String)

            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

            ' Allocating the array here lets callers index RfuAmt(0) through RfuAmt(9) without a
            ' null check on instances built through this constructor.
            ReDim Me.RfuAmt(9)

        End Sub
        ''' <summary>
        ''' Gives the byte length of one record in the chosen format, so callers can size buffers or
        ''' split a file into records.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased, and then only "QDBI" selects the QDBI layout.
            ' Any other value, including Nothing, returns the size of the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' For the QDBI layout this is 1024, the sum of the SizeConst widths declared
                    ' in QDBIStruct.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' This branch measures HPStruct, so its result follows that type's layout and
                    ' can differ from the QDBI size.
                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


#End Region


    End Structure


End Class
