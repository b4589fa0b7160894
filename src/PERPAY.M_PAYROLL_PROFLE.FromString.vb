' Converts a payroll profile record between fixed-width text and the typed fields of
' M_PAYROLL_PROFLE, in either a QDBI or an HP layout chosen by a format string. The text is first
' overlaid onto a raw record of fixed-size character arrays (HPStruct for HP, the sQDBIInt record
' for QDBI). QSSHPNET helpers then decode each array into a string, number or date.
' HPStruct.AsString goes the other way, marshaling the 142-byte record back to one character per
' byte. StringToObject and ObjectToString are the IMasterfileRetriever entry points that forward
' to FromString and AsString.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Structure M_PAYROLL_PROFLE
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Parses one raw record into a new profile value. The format string is trimmed and
        ''' uppercased, so " qdbi " selects QDBI; any other value, including an empty one, takes the
        ''' HP branch. Both branches fill the same fields but decode several differently, so a field
        ''' added to one must be mapped in both.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAYROLL_PROFLE
            Try
                ' The code writes indices 0–5 of MppGroup, MppGroupStart and MppGroupEnd and 0–1
                ' of MppDeduction and MppOtRate. The value created here must already hold arrays
                ' that long, or an IndexOutOfRangeException is raised and rewrapped below.
                Dim obj As New M_PAYROLL_PROFLE(Nothing)
                Dim sRtn As String = Trim(UCase(DataFormatString))

                If sRtn = "QDBI" Then
                    ' The raw record is stored into sQDBIInt before its fields are read, so that
                    ' member keeps the last QDBI record parsed.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' In this layout the two-character division number goes through DeflateString
                    ' with length 2 and fill "0"; the HP branch keeps it as plain text.
                    obj.MppDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MppDiNo), 2, "0", True)
                    obj.MppUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppUser))
                    ' The job number is decoded as an unsigned number here but kept as text in the
                    ' HP branch, so what MppJbNo holds depends on the format.
                    obj.MppJbNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MppJbNo), 0)
                    obj.MppPcNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppPcNo))
                    obj.MppRetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppRetSystem))
                    obj.MppRetCoding = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppRetCoding))
                    obj.MppSui = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MppSui), 0)
                    obj.MppFica = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MppFica), 0)
                    obj.MppPaySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppPaySched))
                    obj.MppProfile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppProfile))
                    obj.MppDeduction(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MppDeduction_1), 0)
                    obj.MppDeduction(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MppDeduction_2), 0)
                    ' Overtime rates use QDBISignedNumToVar with 4; the HP branch reads the same
                    ' four bytes with COMP3ToVar and arguments 3 and 4.
                    obj.MppOtRate(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MppOtRate_1), 4)
                    obj.MppOtRate(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MppOtRate_2), 4)
                    obj.MppPayDefaultD = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppPayDefaultD))
                    obj.MppPayDefaultU = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppPayDefaultU))
                    obj.MppGroup(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroup_1))
                    obj.MppGroup(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroup_2))
                    obj.MppGroup(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroup_3))
                    obj.MppGroup(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroup_4))
                    obj.MppGroup(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroup_5))
                    obj.MppGroup(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroup_6))
                    obj.MppGroupStart(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupStart_1))
                    obj.MppGroupStart(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupStart_2))
                    obj.MppGroupStart(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupStart_3))
                    obj.MppGroupStart(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupStart_4))
                    obj.MppGroupStart(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupStart_5))
                    obj.MppGroupStart(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupStart_6))
                    obj.MppGroupEnd(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupEnd_1))
                    obj.MppGroupEnd(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupEnd_2))
                    obj.MppGroupEnd(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupEnd_3))
                    obj.MppGroupEnd(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupEnd_4))
                    obj.MppGroupEnd(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupEnd_5))
                    obj.MppGroupEnd(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppGroupEnd_6))
                    obj.MppAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MppAuditId))
                    ' Audit date and time are decoded as unsigned numeric text here; the HP branch
                    ' decodes the same four-byte fields with the COMP helpers.
                    obj.MppAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MppAuditDate))
                    obj.MppAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MppAuditTime), 0)

                Else  '=======================================================HP
                    ' The text is overlaid on the 142-byte HPStruct, which pads short input, and
                    ' the result is kept in sHPInt. ByteArrayToString, a Shared method, also reads
                    ' sHPInt, so that member is shared by all instances and holds the last HP
                    ' record parsed.
                    sHPInt = sHPInt.FromString(str)
                    obj.MppDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppDiNo))
                    obj.MppUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppUser))
                    obj.MppJbNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppJbNo))
                    obj.MppPcNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppPcNo))
                    obj.MppRetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppRetSystem))
                    obj.MppRetCoding = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppRetCoding))
                    obj.MppSui = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.MppSui), 0)
                    obj.MppFica = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.MppFica), 0)
                    obj.MppPaySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppPaySched))
                    obj.MppProfile = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppProfile))
                    obj.MppDeduction(0) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.MppDeduction_1), 0)
                    obj.MppDeduction(1) = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.MppDeduction_2), 0)
                    ' Each rate occupies four bytes of HPStruct and is decoded by COMP3ToVar with
                    ' arguments 3 and 4.
                    obj.MppOtRate(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.MppOtRate_1), 3, 4)
                    obj.MppOtRate(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.MppOtRate_2), 3, 4)
                    obj.MppPayDefaultD = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppPayDefaultD))
                    obj.MppPayDefaultU = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppPayDefaultU))
                    obj.MppGroup(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroup_1))
                    obj.MppGroup(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroup_2))
                    obj.MppGroup(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroup_3))
                    obj.MppGroup(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroup_4))
                    obj.MppGroup(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroup_5))
                    obj.MppGroup(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroup_6))
                    obj.MppGroupStart(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupStart_1))
                    obj.MppGroupStart(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupStart_2))
                    obj.MppGroupStart(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupStart_3))
                    obj.MppGroupStart(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupStart_4))
                    obj.MppGroupStart(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupStart_5))
                    obj.MppGroupStart(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupStart_6))
                    obj.MppGroupEnd(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupEnd_1))
                    obj.MppGroupEnd(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupEnd_2))
                    obj.MppGroupEnd(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupEnd_3))
                    obj.MppGroupEnd(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupEnd_4))
                    obj.MppGroupEnd(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupEnd_5))
                    obj.MppGroupEnd(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppGroupEnd_6))
                    obj.MppAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MppAuditId))
                    ' Audit date and time are four bytes each and go through COMPToVBDate and
                    ' COMPToVar.
                    obj.MppAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MppAuditDate))
                    obj.MppAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.MppAuditTime), 0)
                End If
                ' The profile fields were set only on obj, not on the instance this method runs
                ' on, so the caller must use the returned value.
                Return obj
            Catch ex As System.Exception
                ' Errors are shown in a message box and then rethrown as ApplicationException,
                ' carrying the original message and stack trace only as text. The original
                ' exception is not attached as InnerException.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read, so the text always comes from the instance this is called
        ''' on, in the layout named by DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The structure returned by FromString is boxed into the interface type, so the caller
        ''' holds a separate copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential layout with Pack 1 and the Ansi charset places the char arrays back to back,
        ''' one byte per character. The record is therefore exactly the sum of the SizeConst values:
        ''' 142 bytes. Field order is byte order, so reordering or resizing a field shifts every
        ''' field after it.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets follow from the sizes: MppDiNo takes bytes 0–1, MppUser 2–9, MppJbNo 10–13,
            ''' MppPcNo 14–15. MppSui is byte 26 and MppFica byte 27.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MppDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MppUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppJbNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MppPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MppRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MppRetCoding() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MppSui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MppFica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MppPaySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MppProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppDeduction_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppDeduction_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppOtRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppOtRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MppPayDefaultD() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MppPayDefaultU() As Char
            ''' <summary>
            ''' The six group codes fill bytes 58–81, the six start values 82–105, and the six end
            ''' values 106–129.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroup_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroup_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroup_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroup_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroup_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroup_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupStart_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupStart_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupStart_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupStart_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupStart_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupStart_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupEnd_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupEnd_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupEnd_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupEnd_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupEnd_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppGroupEnd_6() As Char
            ''' <summary>
            ''' The audit fields close the record: MppAuditId at 130–133, MppAuditDate at 134–137
            ''' and MppAuditTime at 138–141.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MppAuditTime() As Char


            ''' <summary>
            ''' Serialises this record by marshaling it into unmanaged memory and copying the bytes
            ''' out. Each byte then becomes one character, 142 in all.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    '---------size in bytes
                    Dim DIASsize As Integer = Marshal.SizeOf(Me)
                    ' The buffer is sized to the marshaled size, so its length matches what
                    ' StructureToPtr writes and Marshal.Copy reads.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    '---------allocate unmanaged memory
                    Dim ptrthis As IntPtr = Marshal.AllocHGlobal(DIASsize)

                    '---------copy this structure to unmanaged memory
                    Try
                        ' Each char array is written as its fixed count of ANSI bytes at its
                        ' offset in the block.
                        Marshal.StructureToPtr(Me, ptrthis, True)

                        '---------copy from unmanaged memory to byte arr 
                        Marshal.Copy(ptrthis, arr, 0, DIASsize)

                        '---------free the unmanaged memory
                    Finally
                        ' Freeing in Finally releases the block even when marshaling or copying
                        ' throws.
                        Marshal.FreeHGlobal(ptrthis)
                    End Try

                    ' Chr maps each byte to one character; bytes above 127 go through the current
                    ' culture's ANSI code page.
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A shorter input is first padded with spaces to 142 characters, because PtrToStructure
            ''' reads the full record from the start of the converted text. Characters go through the
            ''' system ANSI code page, one byte each.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Returns a new HPStruct and leaves the instance it is called on unchanged, which
                ' is why callers assign the result, as in sHPInt = sHPInt.FromString(str). A
                ' 100-character input gets 42 trailing spaces. Input longer than 142 characters is
                ' not cut, but only its first 142 bytes are read into the fields.
                Try
                    '---------size in bytes
                    Dim DIASsize As Integer = Marshal.SizeOf(Me)

                    '---------allocate unmanaged memory
                    Dim mystr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(DIASsize)))

                    '---------copy from unmanaged memory to structure
                    Dim retval As HPStruct = (CType(Marshal.PtrToStructure(mystr, Me.GetType), HPStruct))

                    '---------free the unmanaged memory
                    Marshal.FreeHGlobal(mystr)

                    Return retval
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Output length equals the array length, one character per byte. A Nothing array
            ''' yields DIASsize spaces, the same length as a full record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is taken from sHPInt, which has the HPStruct layout, because this
                    ' Shared method has no instance to measure.
                    Dim DIASsize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New [String](Space(1), DIASsize)
                    End If

                    Dim str As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        str.Append(Chr(b))
                    Next
                    Return str.ToString()
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character with no
            ''' byte-order mark, so "AB" gives four bytes. This is not the one-byte-per-character
            ''' form the record methods use. A Nothing string makes GetBytes throw, and that error
            ''' is rewrapped as ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure '  HPStruct


	End Structure 'M_PAYROLL_PROFLE


End Class
