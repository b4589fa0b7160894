' Converts one fixed-width personnel master record between text and the D_MASTER_PERS structure,
' for two raw layouts chosen by a format string. The public FromString picks the layout and lets
' the matching raw structure (sQDBIInt, or the private HPStruct held in sHPInt) cut the text into
' fixed-length character fields. It does this by marshalling the text through unmanaged memory,
' then converts each raw field with QSSHPNET helpers into a new D_MASTER_PERS. Each parse
' overwrites the raw structure it used, so the last parsed record stays there between calls. The
' two IMasterfileRetriever methods at the end expose this parse and the AsString serialiser
' through the interface.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

    Partial Public Structure D_MASTER_PERS
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " Public Declarations "
        ''' <summary>
        ''' Parses one record into the new value built in hpInt. The format is trimmed and
        ''' upper-cased first, so " qdbi " selects the QDBI layout, and every other value, including
        ''' an empty one, selects the HP layout described by HPStruct. Any failure shows a message
        ''' box and then surfaces as an ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_MASTER_PERS
            Try
                ' The indexed writes below need RmpRetireeFlag, RmpRetireeCovCode and
                ' RmpRetireeEffRp to hold at least four elements, and RmpMiscFlag at least twenty,
                ' once this value is constructed; otherwise the assignment throws and the catch
                ' block reports it.
                Dim hpInt As New D_MASTER_PERS(Nothing)
                Dim sFormat As String
                sFormat = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The QDBI raw view is replaced by one parsed from str, and every conversion
                    ' in this branch reads from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' This branch never assigns RmpSsn0, so the result keeps whatever the
                    ' constructor left in it.
                    hpInt.RmpSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpSsn)
                    ' Unlike the HP branch, the district number goes through DeflateString with
                    ' width 2 and fill "0" instead of a plain string conversion.
                    hpInt.RmpDiNo = QSSHPNET.DeflateString(sQDBIInt.RmpDiNo, 2, "0", True)
                    ' The report year also gets its own conversion here, with "XX" as the second
                    ' argument, while the HP branch copies it as text.
                    hpInt.RmpRepYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RmpRepYear, "XX")
                    hpInt.RmpRepMonth = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRepMonth)
                    hpInt.RmpLastName = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpLastName)
                    hpInt.RmpFirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpFirstName)
                    hpInt.RmpMid = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMid)
                    ' Raw fields numbered _1 to _4 land in array slots 0 to 3, so each slot index
                    ' is the suffix minus one.
                    hpInt.RmpRetireeFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeFlag_1)
                    hpInt.RmpRetireeFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeFlag_2)
                    hpInt.RmpRetireeFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeFlag_3)
                    hpInt.RmpRetireeFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeFlag_4)
                    hpInt.RmpRetireeCovCode(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeCovCode_1)
                    hpInt.RmpRetireeCovCode(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeCovCode_2)
                    hpInt.RmpRetireeCovCode(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeCovCode_3)
                    hpInt.RmpRetireeCovCode(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeCovCode_4)
                    hpInt.RmpRetireeEffRp(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeEffRp_1)
                    hpInt.RmpRetireeEffRp(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeEffRp_2)
                    hpInt.RmpRetireeEffRp(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeEffRp_3)
                    hpInt.RmpRetireeEffRp(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRetireeEffRp_4)
                    ' The same offset holds for the twenty miscellaneous flags: RmpMiscFlag_1 to
                    ' RmpMiscFlag_20 fill slots 0 to 19.
                    hpInt.RmpMiscFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_1)
                    hpInt.RmpMiscFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_2)
                    hpInt.RmpMiscFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_3)
                    hpInt.RmpMiscFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_4)
                    hpInt.RmpMiscFlag(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_5)
                    hpInt.RmpMiscFlag(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_6)
                    hpInt.RmpMiscFlag(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_7)
                    hpInt.RmpMiscFlag(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_8)
                    hpInt.RmpMiscFlag(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_9)
                    hpInt.RmpMiscFlag(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_10)
                    hpInt.RmpMiscFlag(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_11)
                    hpInt.RmpMiscFlag(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_12)
                    hpInt.RmpMiscFlag(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_13)
                    hpInt.RmpMiscFlag(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_14)
                    hpInt.RmpMiscFlag(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_15)
                    hpInt.RmpMiscFlag(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_16)
                    hpInt.RmpMiscFlag(16) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_17)
                    hpInt.RmpMiscFlag(17) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_18)
                    hpInt.RmpMiscFlag(18) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_19)
                    hpInt.RmpMiscFlag(19) = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpMiscFlag_20)
                    hpInt.RmpRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpRfu)
                    hpInt.RmpAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RmpAuditId)
                    ' QDBI audit date and time are decoded as unsigned numbers, where the HP
                    ' branch decodes COMP fields. CInt throws OverflowException if the decoded
                    ' time is outside the Integer range.
                    hpInt.RmpAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RmpAuditDate)
                    hpInt.RmpAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RmpAuditTime, 0))
                Else
                    ' The shared sHPInt is replaced by an HPStruct parsed from str, so the
                    ' 232-byte HPStruct layout decides which characters of str each field below
                    ' receives.
                    sHPInt = sHPInt.FromString(str)
                    ' Only this branch fills RmpSsn0, from the first character of the record.
                    hpInt.RmpSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.RmpSsn0)
                    hpInt.RmpSsn = QSSHPNET.HPStrToVBStr(sHPInt.RmpSsn)
                    ' Every text field in this branch, including the district number and the
                    ' report year, is a plain string conversion, with no padding or year
                    ' translation.
                    hpInt.RmpDiNo = QSSHPNET.HPStrToVBStr(sHPInt.RmpDiNo)
                    hpInt.RmpRepYear = QSSHPNET.HPStrToVBStr(sHPInt.RmpRepYear)
                    hpInt.RmpRepMonth = QSSHPNET.HPStrToVBStr(sHPInt.RmpRepMonth)
                    hpInt.RmpLastName = QSSHPNET.HPStrToVBStr(sHPInt.RmpLastName)
                    hpInt.RmpFirstName = QSSHPNET.HPStrToVBStr(sHPInt.RmpFirstName)
                    hpInt.RmpMid = QSSHPNET.HPStrToVBStr(sHPInt.RmpMid)
                    hpInt.RmpRetireeFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeFlag_1)
                    hpInt.RmpRetireeFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeFlag_2)
                    hpInt.RmpRetireeFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeFlag_3)
                    hpInt.RmpRetireeFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeFlag_4)
                    hpInt.RmpRetireeCovCode(0) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeCovCode_1)
                    hpInt.RmpRetireeCovCode(1) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeCovCode_2)
                    hpInt.RmpRetireeCovCode(2) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeCovCode_3)
                    hpInt.RmpRetireeCovCode(3) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeCovCode_4)
                    hpInt.RmpRetireeEffRp(0) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeEffRp_1)
                    hpInt.RmpRetireeEffRp(1) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeEffRp_2)
                    hpInt.RmpRetireeEffRp(2) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeEffRp_3)
                    hpInt.RmpRetireeEffRp(3) = QSSHPNET.HPStrToVBStr(sHPInt.RmpRetireeEffRp_4)
                    hpInt.RmpMiscFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_1)
                    hpInt.RmpMiscFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_2)
                    hpInt.RmpMiscFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_3)
                    hpInt.RmpMiscFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_4)
                    hpInt.RmpMiscFlag(4) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_5)
                    hpInt.RmpMiscFlag(5) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_6)
                    hpInt.RmpMiscFlag(6) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_7)
                    hpInt.RmpMiscFlag(7) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_8)
                    hpInt.RmpMiscFlag(8) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_9)
                    hpInt.RmpMiscFlag(9) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_10)
                    hpInt.RmpMiscFlag(10) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_11)
                    hpInt.RmpMiscFlag(11) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_12)
                    hpInt.RmpMiscFlag(12) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_13)
                    hpInt.RmpMiscFlag(13) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_14)
                    hpInt.RmpMiscFlag(14) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_15)
                    hpInt.RmpMiscFlag(15) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_16)
                    hpInt.RmpMiscFlag(16) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_17)
                    hpInt.RmpMiscFlag(17) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_18)
                    hpInt.RmpMiscFlag(18) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_19)
                    hpInt.RmpMiscFlag(19) = QSSHPNET.HPStrToVBStr(sHPInt.RmpMiscFlag_20)
                    hpInt.RmpRfu = QSSHPNET.HPStrToVBStr(sHPInt.RmpRfu)
                    hpInt.RmpAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RmpAuditId)
                    ' The four raw characters of each audit field are read as COMP values here,
                    ' not as text.
                    hpInt.RmpAuditDate = QSSHPNET.COMPToVBDate(sHPInt.RmpAuditDate)
                    hpInt.RmpAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.RmpAuditTime, 0))
                End If
                Return hpInt
            Catch ex As System.Exception
                ' The message box appears before the rethrow, so an interactive user sees it even
                ' when a caller later catches the exception.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original message and stack trace travel only as text inside this message.
                Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Raw HP record layout in which each field is a fixed-length Char array marshalled inline,
        ''' one byte per character. The sizes add up to 232: 16 for the first five fields, 90 for
        ''' the three names, 44 for the four retiree groups, 20 flags, 50 for RmpRfu and 12 for the
        ''' audit fields. Declaration order is byte order, so inserting, removing or resizing a
        ''' field shifts every later field and changes that total.
        ''' </summary>
        Private Structure HPStruct

#Region " Public Declarations "
            ''' <summary>
            ''' A one-character field that only the HP branch of the public FromString copies out.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend RmpSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RmpDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RmpRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RmpRepMonth() As Char
            ''' <summary>
            ''' The three name fields each take 30 characters, bytes 16 to 105 of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RmpLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RmpFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RmpMid() As Char
            ''' <summary>
            ''' Each retiree slot is spread over separate numbered fields, which the public
            ''' FromString gathers into array slots 0 to 3.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_4() As Char
            ''' <summary>
            ''' Four six-character coverage codes, 24 bytes in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_4() As Char
            ''' <summary>
            ''' Four four-character values, 16 bytes in all, ending at byte 149.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpRetireeEffRp_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpRetireeEffRp_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpRetireeEffRp_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpRetireeEffRp_4() As Char
            ''' <summary>
            ''' Twenty one-character flags, bytes 150 to 169.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_20() As Char
            ''' <summary>
            ''' Fifty characters, bytes 170 to 219, that the public FromString copies out as one
            ''' string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RmpRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpAuditId() As Char
            ''' <summary>
            ''' The audit date and time are raw four-byte fields that the HP branch decodes with
            ''' COMPToVBDate and COMPToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpAuditTime() As Char
#End Region

#Region " Public Functions "
            ''' <summary>
            ''' Serialises this raw record to a 232-character string. The structure is marshalled
            ''' into a freshly allocated unmanaged block and copied into a byte array of the same
            ''' size, and ByteArrayToString then turns each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ByteLen As Integer
                    ByteLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Sized from the same SizeOf value as ByteLen, so the copy below fills the
                    ' array exactly.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ByteLen)
                    Try
                        ' Marshalling writes each Char array as SizeConst bytes, in declaration
                        ' order.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, ByteLen)
                    Finally
                        ' Released in Finally so the block is freed even when marshalling or
                        ' copying throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text by copying it into unmanaged memory as ANSI bytes
            ''' and reading those bytes back as the structure, so character n of str becomes byte n
            ''' of the layout. Characters after the 232nd are ignored, because only ByteLen bytes
            ''' are read. Me contributes only its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_MASTER_PERS.HPStruct
                Try
                    Dim ByteLen As Integer
                    ByteLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads ByteLen (232) bytes from this buffer, which holds
                    ' one byte per character plus a terminator, so a shorter str is first padded
                    ' with spaces to ByteLen characters. Characters outside the ANSI code page do not
                    ' arrive unchanged.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ByteLen)))
                    ' The marshaller creates fresh Char arrays for every field, so the result
                    ' shares no arrays with Me or with the buffer.
                    Dim HPInt As D_MASTER_PERS.HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), D_MASTER_PERS.HPStruct)
                    ' The buffer can be freed at once, because the structure holds copies of its
                    ' bytes.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return HPInt
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

#Region " Private Functions "
            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string has as many characters as
            ''' the array has bytes; Chr maps bytes above 127 through the current ANSI code page. A
            ''' Shared function has no Me, so the fallback length comes from the size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim ByteLen As Integer
                    ByteLen = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' For a Nothing array the result is ByteLen spaces, 232 for the HP layout.
                        Return New String(CType(Space(1), Char), ByteLen)
                    Else
                        Dim sb As String
                        sb = ""
                        For Each bt As Byte In byteArray
                            ' Bytes are appended one at a time, in array order, so byte 0 becomes
                            ' the first character.
                            sb = sb & Chr(bt).ToString
                        Next
                        Return sb
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian without a byte-order mark, two bytes per character:
            ''' "AB" gives the four bytes 41 00 42 00, and a 232-character record gives 464 bytes. A
            ''' Nothing string makes GetBytes throw, and the catch block reports it.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

        End Structure 'HPStruct

        ''' <summary>
        ''' Interface entry for serialising; the text comes from this structure's own AsString for
        ''' the requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry for parsing. It returns the D_MASTER_PERS built by the public
        ''' FromString, boxed as IMasterfileRetriever, so the caller holds a boxed copy, and parse
        ''' errors arrive as that method's ApplicationException.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function
    End Structure ' D_MASTER_PERS 


End Class 'RETSYS
