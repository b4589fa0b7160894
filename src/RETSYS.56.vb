' Converts one fixed-width master-file record between a raw character string and the typed public
' fields of M_RCA_GLOB_GROUP. To read a record, StringToObject calls the public FromString. That
' method loads the string into one of two holders, chosen by the format: the QDBI layout in
' sQDBIInt, or the HPStruct layout in sHPInt. It then converts each raw field with a QSSHPNET
' helper into a new value. To write a record, ObjectToString delegates to AsString with the
' format, and HPStruct.AsString marshals the layout back into one character per byte. The routines
' that hold a Try block show a message box and then rethrow as ApplicationException.
Imports System.Runtime.InteropServices

Partial Public Class RETSYS

    Partial Public Structure M_RCA_GLOB_GROUP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Filled from a two-character raw field. The QDBI branch reads it through DeflateString
        ''' with 2, "0" and True, while every other text field in both branches goes through
        ''' HPStrToVBStr.
        ''' </summary>
        Public MrggDiNo As String
        Public MrggGroup As String
        Public MrggStrsEmployerNo As String
        Public MrggPersEmployerNo As String
        Public MrggPersOfficeCode As String
        Public MrggRegPersCc As String
        Public MrggModPersCc As String
        Public MrggPersCcRfu1 As String
        Public MrggPersCcRfu2 As String
        Public MrggStrsOvertimeFlag As String
        Public MrggStripPers As String
        Public MrggStripStrs As String
        ''' <summary>
        ''' Holds the six sub-account codes. FromString writes indices 0 through 5 from
        ''' MrggStrsSubAc_1 to MrggStrsSubAc_6, so this array must already have at least six slots
        ''' when a record is parsed.
        ''' </summary>
        <ArraySize(5)>
        Public MrggStrsSubAc() As String
        Public MrggWscMo As String
        Public MrggWscDa As String
        Public MrggWscHr As String
        ''' <summary>
        ''' Not text in the record: a four-byte raw field becomes this Double through a numeric
        ''' helper chosen by the format. Both branches pass 2 as the second argument.
        ''' </summary>
        Public MrggSubHoursDay As Double
        ''' <summary>
        ''' Ten comment types are written at indices 0 through 9 from MrggCommentType_1 to
        ''' MrggCommentType_10, so the array needs ten slots.
        ''' </summary>
        <ArraySize(9)>
        Public MrggCommentType() As String
        ''' <summary>
        ''' Paired by index with MrggCommentType: flag (n) comes from raw field
        ''' MrggCommentFlag_(n+1), exactly as type (n) does.
        ''' </summary>
        <ArraySize(9)>
        Public MrggCommentFlag() As String
        Public MrggPersEmployerId As String
        Public MrggRfu As String
        Public MrggAuditId As String
        ''' <summary>
        ''' Built from a four-byte raw field by a date helper that differs between the QDBI and HP
        ''' branches.
        ''' </summary>
        Public MrggAuditDate As Date
        ''' <summary>
        ''' Set with CInt on a helper's numeric result, so a raw value outside the Integer range
        ''' raises an OverflowException. The Catch in FromString then rewraps it.
        ''' </summary>
        Public MrggAuditTime As Integer

        Partial Private Structure HPStruct                  '  This is what the above datastructure looks like to the Pick Computer
            ''' <summary>
            ''' The order and SizeConst of these fields fix the byte offsets of the record, so
            ''' resizing or moving one shifts every field after it. Worked offsets: MrggDiNo 0–1,
            ''' MrggGroup 2–3, MrggStrsEmployerNo 4–7, MrggPersEmployerNo 8–11, MrggPersOfficeCode
            ''' 12–17.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggStrsEmployerNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggPersEmployerNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MrggPersOfficeCode() As Char
            ''' <summary>
            ''' The three cost-centre fields and the two six-character spare fields run from offset
            ''' 18 to 41. Next come MrggStrsOvertimeFlag at 42–43 and the one-character strip fields
            ''' at 44 and 45.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MrggRegPersCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MrggModPersCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MrggPersCcRfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MrggPersCcRfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsOvertimeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MrggStripPers() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MrggStripStrs() As Char
            ''' <summary>
            ''' Six two-character sub-account slots fill offsets 46–57. The public MrggStrsSubAc
            ''' array receives them at indices 0–5, one lower than these suffixes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsSubAc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsSubAc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsSubAc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsSubAc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsSubAc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggStrsSubAc_6() As Char
            ''' <summary>
            ''' The three four-character Wsc fields sit at 58–69 and MrggSubHoursDay at 70–73. The
            ''' latter holds raw numeric bytes rather than printable text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggWscMo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggWscDa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggWscHr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggSubHoursDay() As Char
            ''' <summary>
            ''' Ten two-character comment types occupy offsets 74–93.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentType_10() As Char

            ''' <summary>
            ''' Ten two-character comment flags occupy offsets 94–113.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MrggCommentFlag_10() As Char

            ''' <summary>
            ''' MrggPersEmployerId covers 114–123 and MrggRfu covers 124–149.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend MrggPersEmployerId() As Char  '-------Crosswalk Employer ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=26)>
            Friend MrggRfu() As Char
            ''' <summary>
            ''' The last three four-byte fields cover 150–161, which makes the record end at 162.
            ''' Date and time are stored as raw numbers and decoded by the outer FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MrggAuditTime() As Char

            ''' <summary>
            ''' Returns the record as a string with one character per marshalled byte. It measures
            ''' the marshalled size, copies the structure into an unmanaged block, and pulls that
            ''' block into a managed byte array. ByteArrayToString then maps the bytes to
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' The char arrays are written as single bytes at their fixed offsets, so
                        ' the buffer is laid out exactly as the record.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, buffer, 0, iSize)
                    Finally
                        ' Because this sits in Finally, the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    AsString = ByteArrayToString(buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to the whole 162-character record. Each
            ''' character becomes one ANSI byte, and the structure is read back from that buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me) '    get size of object
                    ' StringToHGlobalAnsi allocates only the string plus a terminator, so padding
                    ' to iSize keeps the following read inside the block. A longer input is not
                    ' cut, but only its first iSize bytes are read: a 170-character string loses
                    ' its last 8.
                    Dim Ptr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize))) '    allocate pointer
                    Dim tmp = Marshal.PtrToStructure(Ptr, Me.GetType)
                    ' PtrToStructure returns a boxed copy. If it yields Nothing, a default
                    ' HPStruct whose arrays are all Nothing is returned instead.
                    Dim t As HPStruct = If(tmp Is Nothing, New HPStruct, DirectCast(tmp, HPStruct))
                    ' The block can be freed here because the structure just read holds managed
                    ' copies of the bytes.
                    Marshal.FreeHGlobal(Ptr)
                    Return t
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns bytes into a string through Chr, one character per byte, so the result is as
            ''' long as the array; bytes above 127 are mapped through the current ANSI code page.
            ''' When the array is Nothing, it instead returns spaces as long as the marshalled
            ''' sHPInt record.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The length is measured before the Nothing check but is used only in that
                    ' case.
                    Dim length = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), length)
                    Dim tmpStr As String = ""
                    For Each E As Byte In byteArray
                        tmpStr = tmpStr & Chr(E).ToString
                    Next
                    Return tmpStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Builds a new M_RCA_GLOB_GROUP from a raw record and leaves the current instance
        ''' unchanged. The format is trimmed and upper-cased, so " qdbi" selects the QDBI layout.
        ''' Any other value, including an empty one, takes the HPStruct layout. Each branch maps the
        ''' raw fields one to one, in record order, into the public fields.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RCA_GLOB_GROUP
            Try
                ' The array fields are assigned by index below, so the value built here must
                ' already carry MrggStrsSubAc with six slots and both comment arrays with ten.
                Dim newObj As New M_RCA_GLOB_GROUP(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The QDBI holder is overwritten on each call and still holds the last
                        ' parsed record afterwards. Every field below is read from that copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        newObj.MrggDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.MrggDiNo, 2, "0", True)
                        newObj.MrggGroup = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggGroup)
                        newObj.MrggStrsEmployerNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsEmployerNo)
                        newObj.MrggPersEmployerNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggPersEmployerNo)
                        newObj.MrggPersOfficeCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggPersOfficeCode)
                        newObj.MrggRegPersCc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggRegPersCc)
                        newObj.MrggModPersCc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggModPersCc)
                        newObj.MrggPersCcRfu1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggPersCcRfu1)
                        newObj.MrggPersCcRfu2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggPersCcRfu2)
                        newObj.MrggStrsOvertimeFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsOvertimeFlag)
                        newObj.MrggStripPers = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStripPers)
                        newObj.MrggStripStrs = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStripStrs)
                        newObj.MrggStrsSubAc(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsSubAc_1)
                        newObj.MrggStrsSubAc(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsSubAc_2)
                        newObj.MrggStrsSubAc(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsSubAc_3)
                        newObj.MrggStrsSubAc(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsSubAc_4)
                        newObj.MrggStrsSubAc(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsSubAc_5)
                        newObj.MrggStrsSubAc(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggStrsSubAc_6)
                        newObj.MrggWscMo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggWscMo)
                        newObj.MrggWscDa = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggWscDa)
                        newObj.MrggWscHr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggWscHr)
                        ' Decoded with QDBISignedNumToVar and 2, whereas the HP branch uses
                        ' COMP3ToVar with 5 and 2. A change to the field width must be reflected
                        ' in both calls.
                        newObj.MrggSubHoursDay = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MrggSubHoursDay, 2)
                        newObj.MrggCommentType(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_1)
                        newObj.MrggCommentType(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_2)
                        newObj.MrggCommentType(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_3)
                        newObj.MrggCommentType(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_4)
                        newObj.MrggCommentType(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_5)
                        newObj.MrggCommentType(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_6)
                        newObj.MrggCommentType(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_7)
                        newObj.MrggCommentType(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_8)
                        newObj.MrggCommentType(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_9)
                        newObj.MrggCommentType(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentType_10)
                        newObj.MrggCommentFlag(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_1)
                        newObj.MrggCommentFlag(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_2)
                        newObj.MrggCommentFlag(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_3)
                        newObj.MrggCommentFlag(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_4)
                        newObj.MrggCommentFlag(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_5)
                        newObj.MrggCommentFlag(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_6)
                        newObj.MrggCommentFlag(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_7)
                        newObj.MrggCommentFlag(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_8)
                        newObj.MrggCommentFlag(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_9)
                        newObj.MrggCommentFlag(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggCommentFlag_10)
                        newObj.MrggPersEmployerId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggPersEmployerId)
                        newObj.MrggRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggRfu)
                        newObj.MrggAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrggAuditId)
                        ' In the QDBI layout, the audit date and time go through HPUnsigned
                        ' helpers, the time with 0 as the second argument before CInt. The HP
                        ' branch uses the COMP helpers for the same two fields.
                        newObj.MrggAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MrggAuditDate)
                        newObj.MrggAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.MrggAuditTime, 0))
                    Case Else
                        ' Default path: the string is marshalled through HPStruct into sHPInt.
                        ' Every text field here, MrggDiNo included, goes through HPStrToVBStr.
                        sHPInt = sHPInt.FromString(str)
                        newObj.MrggDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggDiNo)
                        newObj.MrggGroup = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggGroup)
                        newObj.MrggStrsEmployerNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsEmployerNo)
                        newObj.MrggPersEmployerNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggPersEmployerNo)
                        newObj.MrggPersOfficeCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggPersOfficeCode)
                        newObj.MrggRegPersCc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggRegPersCc)
                        newObj.MrggModPersCc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggModPersCc)
                        newObj.MrggPersCcRfu1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggPersCcRfu1)
                        newObj.MrggPersCcRfu2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggPersCcRfu2)
                        newObj.MrggStrsOvertimeFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsOvertimeFlag)
                        newObj.MrggStripPers = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStripPers)
                        newObj.MrggStripStrs = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStripStrs)
                        newObj.MrggStrsSubAc(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsSubAc_1)
                        newObj.MrggStrsSubAc(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsSubAc_2)
                        newObj.MrggStrsSubAc(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsSubAc_3)
                        newObj.MrggStrsSubAc(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsSubAc_4)
                        newObj.MrggStrsSubAc(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsSubAc_5)
                        newObj.MrggStrsSubAc(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggStrsSubAc_6)
                        newObj.MrggWscMo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggWscMo)
                        newObj.MrggWscDa = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggWscDa)
                        newObj.MrggWscHr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggWscHr)
                        ' The four raw bytes at offsets 70–73 are decoded by COMP3ToVar with 5 and
                        ' 2 into the Double.
                        newObj.MrggSubHoursDay = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MrggSubHoursDay, 5, 2)
                        newObj.MrggCommentType(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_1)
                        newObj.MrggCommentType(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_2)
                        newObj.MrggCommentType(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_3)
                        newObj.MrggCommentType(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_4)
                        newObj.MrggCommentType(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_5)
                        newObj.MrggCommentType(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_6)
                        newObj.MrggCommentType(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_7)
                        newObj.MrggCommentType(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_8)
                        newObj.MrggCommentType(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_9)
                        newObj.MrggCommentType(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentType_10)
                        newObj.MrggCommentFlag(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_1)
                        newObj.MrggCommentFlag(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_2)
                        newObj.MrggCommentFlag(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_3)
                        newObj.MrggCommentFlag(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_4)
                        newObj.MrggCommentFlag(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_5)
                        newObj.MrggCommentFlag(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_6)
                        newObj.MrggCommentFlag(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_7)
                        newObj.MrggCommentFlag(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_8)
                        newObj.MrggCommentFlag(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_9)
                        newObj.MrggCommentFlag(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggCommentFlag_10)
                        newObj.MrggPersEmployerId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggPersEmployerId)
                        newObj.MrggRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggRfu)
                        newObj.MrggAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.MrggAuditId)
                        ' The raw date at offsets 154–157 is converted by COMPToVBDate. The time
                        ' at 158–161 follows, through COMPToVar with 0 and CInt.
                        newObj.MrggAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.MrggAuditDate)
                        newObj.MrggAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.MrggAuditTime, 0))
                End Select
                ' The caller receives a fresh value. Only the shared layout holder and newObj were
                ' changed.
                Return newObj
            Catch ex As Exception
                ' The message box blocks before the rethrow. The new ApplicationException carries
                ' the original message and stack trace in its text, not as InnerException.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialisation for the interface delegates to AsString with the same format string.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed result is returned as a new value boxed to the interface type. The instance
        ''' this is called on keeps its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
