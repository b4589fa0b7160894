' Defines two fixed-width text layouts, HPStruct and QDBIStruct, for one detail record, and
' converts each between a string and its field arrays. Every field is a Char array marshaled in
' place at its SizeConst width, one byte per character. Field order and sizes alone therefore fix
' each field's offset: HPStruct is 286 characters and QDBIStruct is 314. AsString marshals a
' structure into unmanaged memory, copies the bytes out and turns each byte into one character.
' FromString goes the other way: it writes a padded string as ANSI bytes and marshals them back
' into a new structure.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

Partial Public Structure D_PI_EMP_DETAIL : Implements IMasterfileRetriever


#Region "IMasterfileRetriever Implementation"
    ''' <summary>
    ''' Lays out the 286-character form. Fields are marshaled in declaration order with no gaps
    ''' between byte-sized arrays. Inserting, removing or resizing any field shifts every later
    ''' offset and changes the width that FromString pads to.
    ''' </summary>
    Private Structure HPStruct

        ''' <summary>
        ''' DpdDiSsn through DpdSsn fill offsets 0 to 15, with the 9-character DpdSsn at offsets 7
        ''' to 15.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdDiSsn As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdYear As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdTerm As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSubTerm As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSsn0 As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DpdSsn As Char()
        ''' <summary>
        ''' A second set of leading fields fills offsets 16 to 33. Here DpdDiSsn2 comes after the
        ''' term fields instead of first.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdDiNo As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdYearNo As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdTerm2 As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSubTerm2 As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdDiSsn2 As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSsn02 As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DpdSsn2 As Char()
        ''' <summary>
        ''' DpdRecordId starts at offset 34 here but at 18 in QDBIStruct, which has a single,
        ''' 18-character set of leading fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdRecordId As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdDivisionCode As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdDeptCode As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdSection As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DpdCourse As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend DpdCourseDesc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdInstrMethod As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdStatus As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSrsPayType As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdIrregDaysHrs As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdHrsNeContact As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSplitRetro As Char()
        ''' <summary>
        ''' Filler reserves offsets 92 to 95 so that the fields after it keep their positions. It
        ''' round-trips through AsString and FromString like any other field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Filler As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdDays As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdTimeBegin As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdTimeEnd As Char()
        ''' <summary>
        ''' These two fields, and the hours, units, old rate, old payment and audit fields, are 4
        ''' characters here but 8 in QDBIStruct. Those eleven fields add 44 characters there.
        ''' HPStruct's leading fields add 16 here, so the widths differ by 44 - 16 = 28, giving 286
        ''' versus 314.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdDateStart As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdDateEnd As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdWeeks As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdConcurrentId As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdWeeklyLoadHrs As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdTotalDays As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdFinalsAdj As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdTotalHours As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdRoom As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdUnits As Char()
        ''' <summary>
        ''' DpdAcctclassExt, the widest field, covers offsets 148 to 197.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend DpdAcctclassExt As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdSalarySched As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdRangeOrClass As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdStep As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdRetAc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdRetPc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdRetCc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdPayType As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdPaySched As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdStaDedProfile As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdOldRate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdOldPayment As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdPayrollBeg As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdPayrollEnd As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdDatePosted As Char()
        ''' <summary>
        ''' Rfu covers offsets 246 to 273, the same 28-character width as in QDBIStruct.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=28)> Friend Rfu As Char()
        ''' <summary>
        ''' The three audit fields close the record at offsets 274 to 285.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdAuditId As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdAuditDate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdAuditTime As Char()

        ''' <summary>
        ''' Returns exactly Marshal.SizeOf(Me) characters, one per marshaled byte. The unmanaged
        ''' buffer exists only inside the inner Try, and its Finally frees it even when marshaling
        ''' throws.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim objSize As Integer = Marshal.SizeOf(Me)
                Dim strTemp As Byte() = New Byte((Marshal.SizeOf(Me) - 1)) {}
                Dim ptrTemp As IntPtr = Marshal.AllocHGlobal(objSize)
                Try
                    ' Each Char array is written as that many single bytes at its offset, so
                    ' DpdSsn's 9 characters land at bytes 7 to 15.
                    Marshal.StructureToPtr(Me, ptrTemp, True)
                    Marshal.Copy(ptrTemp, strTemp, 0, objSize)
                Finally
                    Marshal.FreeHGlobal(ptrTemp)
                End Try
                ' The conversion works only on the managed copy, which is why it can run after the
                ' unmanaged buffer has been freed.
                Return ByteArrayToString(strTemp)
            Catch ex As Exception
                ' A failure is shown in a message box and then rethrown as ApplicationException.
                ' The original message and stack trace travel only as text, so callers cannot
                ' catch by the original exception type.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Builds a new record from str and leaves Me unchanged, so the caller must use the return
        ''' value. Me supplies only the type and size. str is read as one full record: a shorter
        ''' str is first padded with spaces to the record width, and any characters past that
        ''' width are ignored.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As HPStruct
            Try
                Dim objSize As Integer = Marshal.SizeOf(Me)
                ' Padding to objSize ensures at least that many ANSI bytes exist for
                ' PtrToStructure to read. For a null str no padding happens, and
                ' StringToHGlobalAnsi returns IntPtr.Zero.
                Dim ptrTemp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
                ' Exactly objSize bytes are read. For example, "ABC" gives DpdDiSsn "AB", DpdYear
                ' "C " and spaces in every later field.
                Dim objTemp As Object = Marshal.PtrToStructure(ptrTemp, Me.GetType())
                ' PtrToStructure returns Nothing for IntPtr.Zero, so a null str yields a default
                ' HPStruct whose Char arrays are all Nothing.
                Dim tData As HPStruct = If(objTemp Is Nothing, New HPStruct(), CType(objTemp, HPStruct))
                ' In the null case this frees IntPtr.Zero, which FreeHGlobal treats as a no-op.
                Marshal.FreeHGlobal(ptrTemp)
                Return tData
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Maps each byte to one character with Chr, so the output length equals the array length:
        ''' 286 for an AsString buffer. Chr maps bytes above 127 through the current ANSI code page.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                ' The width of the all-space result for a null array comes from sHPInt in the
                ' enclosing D_PI_EMP_DETAIL, not from Me.
                Dim objSize As Integer = Marshal.SizeOf(PERPAY.D_PI_EMP_DETAIL.sHPInt)
                If byteArray Is Nothing Then
                    ' A null array yields spaces rather than an empty string, so callers still get
                    ' a string of record width.
                    Return New String(CChar(Space(1)), objSize)
                End If
                Dim temp As New Text.StringBuilder()
                For Each c As Byte In byteArray
                    temp.Append(Chr(c))
                Next
                Return temp.ToString()
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' UnicodeEncoding produces UTF-16 little-endian at two bytes per character, so a
        ''' 286-character string becomes 572 bytes. That is not the one-byte-per-character layout
        ''' used by AsString and FromString.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As New Text.UnicodeEncoding()
                Return encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
    ''' <summary>
    ''' Lays out the 314-character form of the same record. It has one set of leading fields:
    ''' DpdDiSsn 3, DpdYear 4, DpdTerm, DpdSubTerm and DpdSsn 9, for 18 characters in all. Fields
    ''' that HPStruct holds in 4 characters take 8 here. Its methods match HPStruct's except for the
    ''' return type and the source of the null-array width.
    ''' </summary>
    Private Structure QDBIStruct

        ''' <summary>
        ''' DpdDiSsn is 3 characters and DpdYear 4 here, against 2 and 2 in HPStruct, so even the
        ''' leading offsets differ between the layouts.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DpdDiSsn As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdYear As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdTerm As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSubTerm As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DpdSsn As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdRecordId As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdDivisionCode As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdDeptCode As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdSection As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DpdCourse As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend DpdCourseDesc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdInstrMethod As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdStatus As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSrsPayType As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdIrregDaysHrs As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdHrsNeContact As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdSplitRetro As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Filler As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdDays As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdTimeBegin As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdTimeEnd As Char()
        ''' <summary>
        ''' DpdDateStart and DpdDateEnd take 8 characters each, at offsets 94 and 102.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdDateStart As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdDateEnd As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdWeeks As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdConcurrentId As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdWeeklyLoadHrs As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdTotalDays As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdFinalsAdj As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdTotalHours As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdRoom As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdUnits As Char()
        ''' <summary>
        ''' DpdAcctclassExt starts at offset 156 here versus 148 in HPStruct, because of the wider
        ''' fields before it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend DpdAcctclassExt As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdSalarySched As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdRangeOrClass As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdStep As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdRetAc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdRetPc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpdRetCc As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpdPayType As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdPaySched As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpdStaDedProfile As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdOldRate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdOldPayment As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdPayrollBeg As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpdPayrollEnd As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdDatePosted As Char()
        ''' <summary>
        ''' Rfu covers offsets 262 to 289. The three 8-character audit fields after it end the
        ''' record at offset 313.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=28)> Friend Rfu As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdAuditId As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdAuditDate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpdAuditTime As Char()

        ''' <summary>
        ''' Works like HPStruct.AsString but produces 314 characters.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim objSize As Integer = Marshal.SizeOf(Me)
                Dim strTemp As Byte() = New Byte((Marshal.SizeOf(Me) - 1)) {}
                Dim ptrTemp As IntPtr = Marshal.AllocHGlobal(objSize)
                Try
                    Marshal.StructureToPtr(Me, ptrTemp, True)
                    Marshal.Copy(ptrTemp, strTemp, 0, objSize)
                Finally
                    Marshal.FreeHGlobal(ptrTemp)
                End Try
                Return ByteArrayToString(strTemp)
            Catch ex As Exception
                ' Both layouts report failures with the same D_PI_EMP_DETAIL text, so the message
                ' alone does not show which layout failed.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns a new QDBIStruct and leaves Me unchanged. A shorter str is first padded with
        ''' spaces to 314 characters; anything past that width is ignored.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
                Dim objSize As Integer = Marshal.SizeOf(Me)
                ' For "ABC", DpdDiSsn gets "ABC" and DpdYear gets four spaces, whereas HPStruct
                ' splits the same text into "AB" and "C ".
                Dim ptrTemp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
                Dim objTemp As Object = Marshal.PtrToStructure(ptrTemp, Me.GetType())
                ' A null str again gives a default structure whose arrays are all Nothing.
                Dim tData As QDBIStruct = If(objTemp Is Nothing, New QDBIStruct(), CType(objTemp, QDBIStruct))
                Marshal.FreeHGlobal(ptrTemp)
                Return tData
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                ' The null-array width comes from sQDBIInt in the enclosing structure.
                Dim objSize As Integer = Marshal.SizeOf(PERPAY.D_PI_EMP_DETAIL.sQDBIInt)
                If byteArray Is Nothing Then
                    Return New String(CChar(Space(1)), objSize)
                End If
                Dim temp As New Text.StringBuilder()
                ' Each byte becomes one character, so a 314-byte AsString buffer yields 314
                ' characters.
                For Each c As Byte In byteArray
                    temp.Append(Chr(c))
                Next
                Return temp.ToString()
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Uses the same UTF-16 encoding as HPStruct's version, so a 314-character string becomes
        ''' 628 bytes.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As New Text.UnicodeEncoding()
                Return encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
#End Region
End Structure
End Class
