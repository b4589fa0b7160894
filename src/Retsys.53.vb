' Converts one fixed-length record between its text form and the fields of M_RCA_GLOBAL, for the
' TELTANORNetBase.IMasterfileRetriever interface. StringToObject hands the text and a format name
' to the public FromString. That method parses the text into a raw record (sQDBIInt for "QDBI",
' otherwise sHPInt through HPStruct.FromString) and copies each raw field into a new M_RCA_GLOBAL
' through a QSSHPNET converter. HPStruct.AsString goes the other way, marshalling the structure to
' bytes and making one character per byte. The raw record is stored back into sHPInt or sQDBIInt
' before copying, so those fields keep the last record parsed.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.CDK

Partial Public Class RETSYS

    Partial Public Structure M_RCA_GLOBAL
        Implements TELTANORNetBase.IMasterfileRetriever

    #Region "Private Structures"
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Sequential layout with Pack 1 and ANSI chars marshals each char as one byte with no
            ''' padding, so each field sits at the running sum of the SizeConst values before it.
            ''' For example, MrgStrsSubAc_1 starts at byte 44 (2+4+4+6+6+6+6+6+2+1+1), and
            ''' MrgAuditTime ends at byte 159, giving the 160-byte record. Reordering or resizing
            ''' any field shifts every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgStrsEmployerNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgPersEmployerNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgPersOfficeCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgRegPersCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgModPersCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgPersCcRfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrgPersCcRfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsOvertimeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrgStripPers() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrgStripStrs() As Char
            ''' <summary>
            ''' The six numbered MrgStrsSubAc_n fields are copied by the public FromString into
            ''' MrgStrsSubAc(n-1), so _1 goes to index 0 and _6 goes to index 5.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgStrsSubAc_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgWscMo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgWscDa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgWscHr() As Char
            ''' <summary>
            ''' Bytes 68 to 71 are the only ones in the middle block not read with HPStrToVBStr; the
            ''' public FromString passes them to a numeric converter that differs by format.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgSubHoursDay() As Char
            ''' <summary>
            ''' The ten numbered MrgCommentType_n fields (bytes 72 to 91) map to MrgCommentType(0)
            ''' through MrgCommentType(9) in the public FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentType_10() As Char
            ''' <summary>
            ''' The ten numbered MrgCommentFlag_n fields (bytes 92 to 111) map to MrgCommentFlag(0)
            ''' through MrgCommentFlag(9).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrgCommentFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MrgPersEmployerId() As Char
            ''' <summary>
            ''' Bytes 122 to 147 are still copied through HPStrToVBStr like any text field, so a
            ''' change to their size must keep the 160-byte total consistent with callers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=26)> Friend MrgRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgAuditId() As Char
            ''' <summary>
            ''' MrgAuditDate and MrgAuditTime (bytes 152 to 159) are read with date and numeric
            ''' converters rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrgAuditTime() As Char

            '''Creates a string from the data contained in the structure
            '''Occurs when converting the structure into a string in order to send the string to
            '''the db server
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer
                    ' Marshal.SizeOf gives the unmanaged size of the layout (160 bytes), not the
                    ' managed size, so the byte array and the buffer match the record exactly.
                    iLen = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' StructureToPtr needs unmanaged memory to write into; the inner Try/Finally
                    ' frees this buffer even when marshalling or copying throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' Writes the char arrays as ANSI bytes into the buffer in field order,
                        ' producing the flat record image.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies the unmanaged image into a managed array so the buffer can be
                        ' released before the string is built.
                        Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns each byte into one character, so the returned string
                    ' is as long as the byte array.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The error text carries both the message and the stack trace; a message box
                    ' is shown before the exception is rethrown, so callers on a UI thread block
                    ' until it is closed.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            '''<summary> Fills the passed structure with data from the string
            ''' str is the string that comes from the DB server
            ''' </summary>
            Friend Function FromString( _
                            ByVal str As String) As HPStruct
                Try
                    ' The size of the marshalled layout sets how much text one record needs, and
                    ' the padding below relies on it.
                    Dim iStructSize As Integer = Marshal.SizeOf(Me)
                    Dim pstrg As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
                    ' PtrToStructure reads Marshal.SizeOf bytes (160) from the buffer, so a
                    ' shorter str was padded with spaces to one full record. The result is a new
                    ' structure and Me is not changed, so callers must assign it, as the public
                    ' FromString does.
                    Dim structout As HPStruct = CType(Marshal.PtrToStructure(pstrg, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the bytes into the managed structure, so
                    ' the unmanaged string can be freed before returning.
                    Marshal.FreeHGlobal(pstrg)
                    Return structout
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' When this throws inside the public FromString, that method's own catch shows
                    ' a second message box and wraps this ApplicationException's text inside its
                    ' own.
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Shared helper, so it reads no instance state; the record size comes from sHPInt
            ''' instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is used only for the Nothing case; otherwise the output length
                    ' follows the array.
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    Dim newString As String
                    If byteArray Is Nothing Then
                        ' With no bytes, the result is a blank record of iLen spaces (160).
                        ' Space(1) gives a one-character string whose first character fills the
                        ' new string.
                        newString = New String(Space(1), iLen)
                    Else
                        newString = ""
                        ' Chr maps each byte to one character in the current ANSI code page, so a
                        ' 160-byte array yields a 160-character string in the same order as the
                        ' record.
                        For Each b As Byte In byteArray
                            newString &= Chr(b).ToString
                        Next
                    End If
                    Return newString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    #End Region

        ''' <summary>
        ''' Selects the raw layout from DataFormatString, parses str into it, then builds a new
        ''' M_RCA_GLOBAL field by field. Me is not modified; the caller gets the result as the
        ''' return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RCA_GLOBAL
            Try
                ' Every field of _this is assigned in both branches, but the array fields are
                ' indexed, not replaced, so MrgStrsSubAc must already hold at least 6 elements and
                ' MrgCommentType and MrgCommentFlag at least 10. Otherwise the assignment throws
                ' and is reported by the catch below.
                Dim _this As New M_RCA_GLOBAL(Nothing)

                ' Trimming and uppercasing make the match ignore case and surrounding spaces; for
                ' example " qdbi " becomes "QDBI" and takes the first branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is assigned back into sQDBIInt, so that field holds
                        ' the last QDBI record read after this call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' MrgDiNo is the only text field in this branch read with DeflateString
                        ' (length 2, fill "0", True) rather than HPStrToVBStr. The HP branch reads
                        ' the same field with HPStrToVBStr, so the two formats can give different
                        ' values for it.
                        _this.MrgDiNo = QSSNETBase.QSSHPNET.DeflateString(sQDBIInt.MrgDiNo, 2, "0", True)
                        _this.MrgStrsEmployerNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsEmployerNo)
                        _this.MrgPersEmployerNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgPersEmployerNo)
                        _this.MrgPersOfficeCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgPersOfficeCode)
                        _this.MrgRegPersCc = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgRegPersCc)
                        _this.MrgModPersCc = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgModPersCc)
                        _this.MrgPersCcRfu1 = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgPersCcRfu1)
                        _this.MrgPersCcRfu2 = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgPersCcRfu2)
                        _this.MrgStrsOvertimeFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsOvertimeFlag)
                        _this.MrgStripPers = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStripPers)
                        _this.MrgStripStrs = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStripStrs)
                        ' Numbered raw fields are placed into a zero-based array, so suffix _n
                        ' lands at index n-1.
                        _this.MrgStrsSubAc(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsSubAc_1)
                        _this.MrgStrsSubAc(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsSubAc_2)
                        _this.MrgStrsSubAc(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsSubAc_3)
                        _this.MrgStrsSubAc(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsSubAc_4)
                        _this.MrgStrsSubAc(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsSubAc_5)
                        _this.MrgStrsSubAc(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgStrsSubAc_6)
                        _this.MrgWscMo = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgWscMo)
                        _this.MrgWscDa = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgWscDa)
                        _this.MrgWscHr = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgWscHr)
                        ' In this branch the field goes through QDBISignedNumToVar with 2, while
                        ' the other branch uses COMP3ToVar with 5 and 2. A change to this field's
                        ' representation must be made in both branches.
                        _this.MrgSubHoursDay = QSSNETBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.MrgSubHoursDay, 2)
                        ' The ten comment types and, below, the ten comment flags follow the same
                        ' n-1 index rule into arrays of ten.
                        _this.MrgCommentType(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_1)
                        _this.MrgCommentType(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_2)
                        _this.MrgCommentType(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_3)
                        _this.MrgCommentType(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_4)
                        _this.MrgCommentType(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_5)
                        _this.MrgCommentType(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_6)
                        _this.MrgCommentType(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_7)
                        _this.MrgCommentType(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_8)
                        _this.MrgCommentType(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_9)
                        _this.MrgCommentType(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentType_10)
                        _this.MrgCommentFlag(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_1)
                        _this.MrgCommentFlag(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_2)
                        _this.MrgCommentFlag(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_3)
                        _this.MrgCommentFlag(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_4)
                        _this.MrgCommentFlag(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_5)
                        _this.MrgCommentFlag(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_6)
                        _this.MrgCommentFlag(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_7)
                        _this.MrgCommentFlag(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_8)
                        _this.MrgCommentFlag(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_9)
                        _this.MrgCommentFlag(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgCommentFlag_10)
                        _this.MrgPersEmployerId = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgPersEmployerId)
                        _this.MrgRfu = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgRfu)
                        _this.MrgAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.MrgAuditId)
                        ' The audit date and time use unsigned-number converters here; the HP
                        ' branch uses COMPToVBDate and COMPToVar for the same two fields.
                        _this.MrgAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MrgAuditDate)
                        _this.MrgAuditTime = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.MrgAuditTime, 0)
                    ' Any other value also lands here, including unknown names such as "XML", so a
                    ' mistyped format is parsed as HP without an error.
                    Case Else    '"" and "ASCII" and "HP"
                        ' HPStruct.FromString pads str to 160 characters and returns a new
                        ' structure, which is stored in sHPInt, so that field holds the last HP
                        ' record parsed.
                        sHPInt = sHPInt.FromString(str)
                        ' The field order and target members match the QDBI branch one for one;
                        ' only the converters for MrgDiNo, MrgSubHoursDay, MrgAuditDate and
                        ' MrgAuditTime differ between the branches.
                        _this.MrgDiNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgDiNo)
                        _this.MrgStrsEmployerNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsEmployerNo)
                        _this.MrgPersEmployerNo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgPersEmployerNo)
                        _this.MrgPersOfficeCode = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgPersOfficeCode)
                        _this.MrgRegPersCc = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgRegPersCc)
                        _this.MrgModPersCc = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgModPersCc)
                        _this.MrgPersCcRfu1 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgPersCcRfu1)
                        _this.MrgPersCcRfu2 = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgPersCcRfu2)
                        _this.MrgStrsOvertimeFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsOvertimeFlag)
                        _this.MrgStripPers = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStripPers)
                        _this.MrgStripStrs = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStripStrs)
                        _this.MrgStrsSubAc(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsSubAc_1)
                        _this.MrgStrsSubAc(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsSubAc_2)
                        _this.MrgStrsSubAc(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsSubAc_3)
                        _this.MrgStrsSubAc(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsSubAc_4)
                        _this.MrgStrsSubAc(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsSubAc_5)
                        _this.MrgStrsSubAc(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgStrsSubAc_6)
                        _this.MrgWscMo = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgWscMo)
                        _this.MrgWscDa = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgWscDa)
                        _this.MrgWscHr = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgWscHr)
                        ' The raw field is four bytes (offsets 68 to 71), and COMP3ToVar is given
                        ' 5 and 2 for it.
                        _this.MrgSubHoursDay = QSSNETBase.QSSHPNET.COMP3ToVar(sHPInt.MrgSubHoursDay, 5, 2)
                        _this.MrgCommentType(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_1)
                        _this.MrgCommentType(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_2)
                        _this.MrgCommentType(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_3)
                        _this.MrgCommentType(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_4)
                        _this.MrgCommentType(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_5)
                        _this.MrgCommentType(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_6)
                        _this.MrgCommentType(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_7)
                        _this.MrgCommentType(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_8)
                        _this.MrgCommentType(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_9)
                        _this.MrgCommentType(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentType_10)
                        _this.MrgCommentFlag(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_1)
                        _this.MrgCommentFlag(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_2)
                        _this.MrgCommentFlag(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_3)
                        _this.MrgCommentFlag(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_4)
                        _this.MrgCommentFlag(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_5)
                        _this.MrgCommentFlag(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_6)
                        _this.MrgCommentFlag(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_7)
                        _this.MrgCommentFlag(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_8)
                        _this.MrgCommentFlag(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_9)
                        _this.MrgCommentFlag(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgCommentFlag_10)
                        _this.MrgPersEmployerId = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgPersEmployerId)
                        _this.MrgRfu = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgRfu)
                        _this.MrgAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.MrgAuditId)
                        ' MrgAuditDate and MrgAuditTime are the last eight bytes of the record
                        ' (152 to 159).
                        _this.MrgAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.MrgAuditDate)
                        _this.MrgAuditTime = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.MrgAuditTime, 0)
                End Select

                ' Returns the newly built value; since M_RCA_GLOBAL is a structure, the caller
                ' receives a copy and Me keeps its prior contents.
                Return _this
            Catch ex As Exception
                ' Exceptions from the internal parsing or from a converter are caught here too, so
                ' one failure can produce two message boxes before the final ApplicationException
                ' reaches the caller.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_GLOBAL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Delegates to the AsString overload that takes the format string, so the text form
        ''' follows the same format selection as parsing.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned M_RCA_GLOBAL is boxed into the interface type, so the caller gets a
        ''' separate copy and this instance is not filled in.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
