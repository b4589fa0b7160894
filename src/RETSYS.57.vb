' Converts between fixed-width record text and marshaled structures for record types nested in
' RETSYS. For the QDBIStruct layout, FromString pads the text, copies it into unmanaged memory as
' ANSI bytes and marshals it into a new structure. AsString reverses this: it marshals the
' structure to bytes, and ByteArrayToString turns each byte back into one character. Shared
' default instances are kept only so Marshal.SizeOf can give a layout's byte width, which GetSize
' returns for a chosen data format. Every helper catches any exception, shows a message box and
' then throws an ApplicationException, so a failure both needs a user to dismiss a dialog and
' stops the caller. M_RCA_LIMIT holds typed field values plus caller data, and its collections are
' allocated only by its argument-taking constructor.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared
Imports System.Runtime.InteropServices
Partial Public Class RETSYS
    Partial Public Structure M_RCA_GLOB_GROUP
        Implements IMasterfileRetriever


        Partial Private Structure HPStruct

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so "ABC" gives
            ''' 6 bytes. That is twice the one-byte-per-character width that the marshaled layouts
            ''' in this file use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    ' The message box blocks until someone dismisses it, so this path needs an
                    ' interactive session. The ApplicationException thrown next carries the
                    ' original message and stack trace only as text, not as an InnerException.
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure 'HPStruct

        ''' <summary>
        ''' Because this is a structure with default sequential ANSI marshaling, each Char array
        ''' with SizeConst n takes n bytes, in declaration order. So MrggDiNo covers bytes 0–2,
        ''' MrggGroup 3–4 and MrggStrsEmployerNo 5–8, and the last field, MrggAuditTime, covers
        ''' 171–178. Adding, removing or resizing a field moves every later offset and changes the
        ''' width that FromString pads to and AsString produces.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' DISTRICT CODE              * A(3)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend MrggDiNo() As Char
            ''' <summary>
            ''' GROUP                      * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggGroup() As Char
            ''' <summary>
            ''' STRS EMPLOYER NO           * A(4)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MrggStrsEmployerNo() As Char
            ''' <summary>
            ''' PERS EMPLOYER NO           * A(4)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MrggPersEmployerNo() As Char
            ''' <summary>
            ''' PERS OFFICE CODE           * A(6)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MrggPersOfficeCode() As Char
            ''' <summary>
            ''' REG PERS CC                * N(6)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MrggRegPersCc() As Char
            ''' <summary>
            ''' MOD PERS CC                * N(6)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MrggModPersCc() As Char
            ''' <summary>
            ''' PERS CC RFU 1              * N(6)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MrggPersCcRfu1() As Char
            ''' <summary>
            ''' PERS CC RFU 2              * N(6)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend MrggPersCcRfu2() As Char
            ''' <summary>
            ''' STRS OVERTIME FLAG         * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsOvertimeFlag() As Char
            ''' <summary>
            ''' STRIP PERS                 * A
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MrggStripPers() As Char
            ''' <summary>
            ''' STRIP STRS                 * A
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MrggStripStrs() As Char
            ''' <summary>
            ''' STRS SUB AC 1              * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsSubAc_1() As Char
            ''' <summary>
            ''' STRS SUB AC 2              * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsSubAc_2() As Char
            ''' <summary>
            ''' STRS SUB AC 3              * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsSubAc_3() As Char
            ''' <summary>
            ''' STRS SUB AC 4              * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsSubAc_4() As Char
            ''' <summary>
            ''' STRS SUB AC 5              * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsSubAc_5() As Char
            ''' <summary>
            ''' STRS SUB AC 6              * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggStrsSubAc_6() As Char
            ''' <summary>
            ''' WSC MO                     * 9(4)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MrggWscMo() As Char
            ''' <summary>
            ''' WSC DA                     * 9(4)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MrggWscDa() As Char
            ''' <summary>
            ''' WSC HR                     * 9(4)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MrggWscHr() As Char
            ''' <summary>
            ''' SUB HOURS/DAY              * 9(6)V9(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MrggSubHoursDay() As Char
            ''' <summary>
            ''' COMMENT TYPE 1             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_1() As Char
            ''' <summary>
            ''' COMMENT TYPE 2             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_2() As Char
            ''' <summary>
            ''' COMMENT TYPE 3             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_3() As Char
            ''' <summary>
            ''' COMMENT TYPE 4             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_4() As Char
            ''' <summary>
            ''' COMMENT TYPE 5             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_5() As Char
            ''' <summary>
            ''' COMMENT TYPE 6             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_6() As Char
            ''' <summary>
            ''' COMMENT TYPE 7             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_7() As Char
            ''' <summary>
            ''' COMMENT TYPE 8             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_8() As Char
            ''' <summary>
            ''' COMMENT TYPE 9             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_9() As Char
            ''' <summary>
            ''' COMMENT TYPE 10            * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentType_10() As Char
            ''' <summary>
            ''' COMMENT FLAG 1             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_1() As Char
            ''' <summary>
            ''' COMMENT FLAG 2             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_2() As Char
            ''' <summary>
            ''' COMMENT FLAG 3             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_3() As Char
            ''' <summary>
            ''' COMMENT FLAG 4             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_4() As Char
            ''' <summary>
            ''' COMMENT FLAG 5             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_5() As Char
            ''' <summary>
            ''' COMMENT FLAG 6             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_6() As Char
            ''' <summary>
            ''' COMMENT FLAG 7             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_7() As Char
            ''' <summary>
            ''' COMMENT FLAG 8             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_8() As Char
            ''' <summary>
            ''' COMMENT FLAG 9             * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_9() As Char
            ''' <summary>
            ''' COMMENT FLAG 10            * A(2)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MrggCommentFlag_10() As Char
            ''' <summary>
            ''' PERS EMPLOYER ID           * X(10)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend MrggPersEmployerId() As Char
            ''' <summary>
            ''' RFU                        * X(26)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=26)> _
            Friend MrggRfu() As Char
            ''' <summary>
            ''' MRGG AUDIT ID              * X(8)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MrggAuditId() As Char
            ''' <summary>
            ''' MRGG AUDIT DATE            * 9(8)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MrggAuditDate() As Char
            ''' <summary>
            ''' MRGG AUDIT TIME            * 9(8)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MrggAuditTime() As Char

            ''' <summary>
            ''' Produces record text from the current field values. The structure is marshaled into
            ''' a temporary unmanaged buffer of Marshal.SizeOf bytes, copied into a managed array,
            ''' and converted to one character per byte. The result therefore has the layout's
            ''' width, 179 characters for the fields above.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' This method allocates the buffer and frees it in the Finally below, so it is
                    ' released even when StructureToPtr or Copy throws.
                    Dim mPtr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' Fields are written at the offsets given by the layout, so the byte array
                        ' below holds them in declaration order with no separators.
                        Marshal.StructureToPtr(Me, mPtr, True)
                        Marshal.Copy(mPtr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(mPtr)
                    End Try

                    ' ByteArrayToString maps bytes back to characters one for one. A record parsed
                    ' by FromString and left unchanged therefore comes back as the same text when
                    ' its content is ASCII.
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a raw record string into this layout. PtrToStructure reads Marshal.SizeOf
            ''' bytes from the copied buffer, so a shorter str is first padded with spaces to that
            ''' length: 179 characters for the fields declared here.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_RCA_GLOB_GROUP.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' A Nothing str is passed through unpadded, so StringToHGlobalAnsi returns a
                    ' zero pointer. Otherwise the text is padded with spaces and converted to the
                    ' system ANSI code page. Text longer than the layout is not cut, but only the
                    ' first size bytes are read. Example: "ABC" becomes "ABC" followed by 176
                    ' spaces, so MrggDiNo is "ABC" and every other field is all spaces.
                    Dim mPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a new boxed instance from the buffer. Casting to a
                    ' nullable lets a Nothing result, as when the pointer is zero, reach the
                    ' default on the next line instead of failing the cast.
                    Dim bStruct As RETSYS.M_RCA_GLOB_GROUP.QDBIStruct? = DirectCast(Marshal.PtrToStructure(mPtr, Me.GetType()), RETSYS.M_RCA_GLOB_GROUP.QDBIStruct?)
                    ' A new structure is returned and Me is not changed, so callers must use the
                    ' return value. A Nothing input gives a default instance whose Char arrays are
                    ' Nothing.
                    FromString = If(bStruct, New RETSYS.M_RCA_GLOB_GROUP.QDBIStruct())
                    ' Freeing here is possible because PtrToStructure has already copied the bytes
                    ' into new managed Char arrays, which do not refer to this buffer.
                    Marshal.FreeHGlobal(mPtr)


                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts bytes to text with Chr, one character per byte, so the output is exactly as
            ''' long as the array. Values 0–127 map to ASCII, and 128–255 depend on the current ANSI
            ''' code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The fallback width is the marshaled size of the shared sQDBIInt instance of
                    ' M_RCA_GLOB_GROUP. A Nothing array therefore still yields a blank record of
                    ' full width.
                    Dim numArrBytesNeeded As Integer = Marshal.SizeOf(RETSYS.M_RCA_GLOB_GROUP.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) supplies the space character, repeated numArrBytesNeeded times.
                        Return New String(Space(1), numArrBytesNeeded)
                    End If
                    ' An empty array never enters the loop, so the result is "", unlike the
                    ' full-width blank string returned for Nothing.
                    Dim sTemp As String = ""
                    Dim bTemp As Byte
                    For Each bTemp In byteArray
                        sTemp &= Chr(bTemp).ToString
                    Next bTemp
                    Return sTemp
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' GetBytes throws for a Nothing str, and the handler below turns that into an
            ''' ApplicationException after showing the message box.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure 'M_RCA_GLOB_GROUP

    Partial Public Structure M_RCA_LIMIT
        Implements IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' M_RCA_LIMIT is a structure, so copying an instance copies only this reference. All
        ''' copies then share one dictionary, and the same holds for Tag's object and the
        ''' MrlRfuAmounts array.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public MrlDiNo As String
        Public MrlYrNo As String
        Public MrlRs As String
        Public MrlAc As String
        Public MrlClass As String
        Public MrlUnitType As String
        Public MrlPeriodType As String
        Public MrlLimitAmount As Double
        <ArraySize(1)> Public MrlRfuAmounts() As Double
        Public MrlAuditId As String
        Public MrlAuditDate As Date
        Public MrlAuditTime As Integer

        ''' <summary>
        ''' These default instances exist only for GetSize to measure. Marshal.SizeOf works from
        ''' their type's marshaled layout, so their empty field values do not affect the result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so this constructor takes an
        ''' argument and ignores it. Only instances created through it have Tag, ExtraData and
        ''' MrlRfuAmounts allocated. A default instance or New M_RCA_LIMIT() leaves all three as
        ''' Nothing, and using ExtraData then throws a NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' VB array bounds are upper bounds, so ReDim with 1 creates two elements, indices 0
            ' and 1, each starting at 0.0.
            ReDim MrlRfuAmounts(1)
        End Sub

        ''' <summary>
        ''' Only "QDBI", after trimming and upper-casing, selects the QDBI layout size. Any other
        ''' value, including Nothing or an empty string, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trimming and upper-casing make the check tolerant of case and padding. " qdbi "
            ' becomes "QDBI" and takes the first branch, while "HP" or "QDB" take the HP branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf returns the unmanaged byte count, which for Char-array
                    ' layouts equals the record's width in characters.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message names GetSizeQDBI, and the other branch's message names
                    ' GetSizeMPE, so the text shows which layout's sizing failed.
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure 'M_RCA_LIMIT


End Class
