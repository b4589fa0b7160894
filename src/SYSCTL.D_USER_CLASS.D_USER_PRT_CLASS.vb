' Converts fixed-width user/class text records between two layouts and the typed D_USER_CLASS
' fields, and reports record sizes for D_USER_PRT_CLASS. A format name of "QDBI" selects the
' 142-byte QDBIStruct layout, and any other name selects the 186-byte HPStruct layout. The public
' FromString has the chosen private structure marshal the padded text into fixed char arrays, then
' decodes each array into a typed field. StringToObject sends IMasterfileRetriever calls to
' FromString, and the shared sHPInt and sQDBIInt records are overwritten by each parse. GetSize
' returns their marshaled sizes, and every failure is shown in a message box and rethrown as
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class SYSCTL

    Partial Public Structure D_USER_CLASS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' HP layout of 186 one-byte characters, laid out field after field: UciUserId 0,
        ''' UciClassId 30, UserId 60, ClassId 90, FiscalYear 120, AuditId 122, AuditDate 126,
        ''' AuditTime 130, the two flags 134 and 135, Filler 136 and Priority 154. SecYr_1 to
        ''' SecYr_6 start at 156 in steps of 4, and the six year flags sit at 180 to 185. Resizing
        ''' or reordering any field shifts every later offset and changes the record length.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UciUserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UciClassId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend ClassId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend FiscalYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            ''' <summary>
            ''' The audit date and time are 4 bytes each here, against 8 characters in QDBI, and the
            ''' public FromString decodes them with the COMP conversions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend Filler() As Char
            ''' <summary>
            ''' Priority is 2 bytes here but 4 characters in the QDBI layout, so the two branches of
            ''' the public FromString decode it differently.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Priority() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_6() As Char
            ''' <summary>
            ''' The six one-character year flags pair by number with SecYr_1 to SecYr_6 and end up
            ''' in SecYrFlag indexes 0 to 5.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_6() As Char

            ''' <summary>
            ''' Convert memory into a string
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the unmanaged layout size (186 here), so the byte array
                    ' and the unmanaged buffer are exactly one record long.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each char array as ANSI bytes at its fixed offset,
                        ' giving the record in field order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Freed in Finally, so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is as long as the
                    ' record: 186 characters for HP.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The user sees the error in a message box first, and the rethrown
                    ' ApplicationException carries the same text, original message and stack trace
                    ' included, to the caller.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert a string into this structure 
            ''' </summary>
            ''' <param name="str">string to convertfrom</param>
            ''' <returns>String as this structure</returns>
            Friend Function FromString(str As String) As HPStruct
                ' rtn is only assigned on success, because the Catch always rethrows, so no
                ' half-built value is returned.
                Dim rtn As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to one whole record. PtrToStructure
                    ' reads Marshal.SizeOf bytes from this ANSI copy (186 for HP), one byte per
                    ' character.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me supplies only the type, and PtrToStructure builds a new boxed HPStruct
                    ' from the buffer, so this instance is left as it was.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, (Me.GetType))
                    Dim rtn0 As HPStruct
                    ' A Nothing str gives a zero pointer from StringToHGlobalAnsi, for which
                    ' PtrToStructure returns Nothing; the fallback is a default HPStruct whose
                    ' arrays are all Nothing.
                    If obj Is Nothing Then
                        rtn0 = New HPStruct
                    Else
                        rtn0 = CType(obj, SYSCTL.D_USER_CLASS.HPStruct)
                    End If
                    rtn = rtn0
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' buffer can be freed before returning.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return rtn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert Byte array into a string
            ''' </summary>
            ''' <returns>A string</returns>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' For a Nothing array the result is a blank record: a string of spaces as long
                    ' as sHPInt's marshaled size (186), built from Space(1) converted to a single
                    ' Char.
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim str As String = ""
                        ' Chr maps each byte through the current ANSI code page, so bytes 0 to 127
                        ' keep their value and higher bytes depend on that code page; the string
                        ' length equals the byte count.
                        For Each bt As Byte In byteArray
                            str &= Chr(CInt(bt)).ToString
                        Next
                        Return str
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert string to byte array
            ''' </summary>
            ''' <param name="str">string to convertfrom</param>
            ''' <returns>byte array</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding
                    ' UnicodeEncoding gives UTF-16 little-endian without a byte-order mark, two
                    ' bytes per character, so a 186-character record becomes 372 bytes, unlike the
                    ' one byte per character used by the marshaling above.
                    enc = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout of 142 one-byte characters with no Uci fields: UserId 0, ClassId 30,
        ''' FiscalYear 60, AuditId 64, AuditDate 72, AuditTime 80, flags 88 and 89, Filler 90 and
        ''' Priority 108. SecYr_1 to SecYr_6 start at 112 in steps of 4, and the year flags sit at
        ''' 136 to 141. Audit and priority fields are twice as wide as in HPStruct, and FiscalYear
        ''' has 4 characters instead of 2.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend ClassId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FiscalYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Priority() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SecYr_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SecYrFlag_6() As Char

            ''' <summary>
            ''' Convert memory into a string
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Same marshal-and-copy steps as the HP AsString, over 142 bytes.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert a string into this structure 
            ''' </summary>
            ''' <param name="str">string to convertfrom</param>
            ''' <returns>String as this structure</returns>
            Friend Function FromString(str As String) As QDBIStruct
                Dim rtn As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Same padding as the HP version: a shorter str is padded to the full 142 bytes
                    ' of a QDBI record.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Only the first 142 bytes of the padded ANSI copy are read, so a longer input
                    ' string is cut to one record.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, (Me.GetType))
                    Dim rtn0 As QDBIStruct
                    ' As in the HP version, a Nothing str ends here with a default QDBIStruct.
                    If obj Is Nothing Then
                        rtn0 = New QDBIStruct
                    Else
                        rtn0 = CType(obj, SYSCTL.D_USER_CLASS.QDBIStruct)
                    End If
                    rtn = rtn0
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return rtn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert Byte array into a string
            ''' </summary>
            ''' <returns>A string</returns>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The blank record for a Nothing array here is sQDBIInt's size, 142 spaces.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim str As String = ""
                        For Each bt As Byte In byteArray
                            str &= Chr(CInt(bt)).ToString
                        Next
                        Return str
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Convert string to byte array
            ''' </summary>
            ''' <param name="str">string to convertfrom</param>
            ''' <returns>byte array</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding
                    enc = New System.Text.UnicodeEncoding
                    ' Two bytes per character, so a full 142-character QDBI record gives 284
                    ' bytes.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Builds a new D_USER_CLASS from one record, changing only the shared parse record and not
        ''' Me. The format name is trimmed and upper-cased, so "qdbi " picks QDBI, while Nothing,
        ''' empty or any other name picks HP.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_USER_CLASS
            Try
                ' Indexes 0 to 5 of SecYr and SecYrFlag are assigned below, so the arrays on this
                ' new value must have at least six entries or the assignment throws.
                Dim [structure] As New D_USER_CLASS(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is kept in the shared sQDBIInt, which after the call
                        ' holds the last QDBI record read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout has no Uci fields, so UciUserId and UciClassId are
                        ' filled from UserId and ClassId, and each pair ends up equal.
                        [structure].UciUserId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UserId))
                        [structure].UciClassId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ClassId))
                        [structure].UserId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UserId))
                        [structure].ClassId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ClassId))
                        ' FiscalYear is 4 characters here and goes through QDBIYearToVBStr with a
                        ' two-space second argument, while the HP branch reads its 2-character
                        ' year as plain text.
                        [structure].FiscalYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FiscalYear), "  ")
                        [structure].AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Audit date, audit time and priority use the HPUnsigned conversions on 8-
                        ' and 4-character fields. CInt throws for a value it cannot convert or one
                        ' outside the Int32 range, and the Catch turns that into an
                        ' ApplicationException.
                        [structure].AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        [structure].AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        [structure].EnabledFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EnabledFlag))
                        [structure].AccessFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccessFlag))
                        [structure].Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                        [structure].Priority = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Priority), 0))
                        ' SecYr_1 to SecYr_6 fill zero-based indexes 0 to 5, and the year flags
                        ' below follow the same numbering.
                        [structure].SecYr(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_1))
                        [structure].SecYr(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_2))
                        [structure].SecYr(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_3))
                        [structure].SecYr(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_4))
                        [structure].SecYr(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_5))
                        [structure].SecYr(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_6))
                        [structure].SecYrFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_1))
                        [structure].SecYrFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_2))
                        [structure].SecYrFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_3))
                        [structure].SecYrFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_4))
                        [structure].SecYrFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_5))
                        [structure].SecYrFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_6))
                    Case Else
                        ' Any name other than QDBI parses the 186-byte HP layout into the shared
                        ' sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        ' The HP record carries its own Uci ids, so here they can differ from
                        ' UserId and ClassId.
                        [structure].UciUserId = QSSHPNET.HPStrToVBStr(New String(sHPInt.UciUserId))
                        [structure].UciClassId = QSSHPNET.HPStrToVBStr(New String(sHPInt.UciClassId))
                        [structure].UserId = QSSHPNET.HPStrToVBStr(New String(sHPInt.UserId))
                        [structure].ClassId = QSSHPNET.HPStrToVBStr(New String(sHPInt.ClassId))
                        [structure].FiscalYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.FiscalYear))
                        [structure].AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' The 4-byte audit date and time and the 2-byte priority are decoded with
                        ' the COMP conversions instead of the HPUnsigned ones used for QDBI.
                        [structure].AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        [structure].AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        [structure].EnabledFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EnabledFlag))
                        [structure].AccessFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.AccessFlag))
                        [structure].Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                        [structure].Priority = CInt(QSSHPNET.COMPToVar(New String(sHPInt.Priority), 0))
                        [structure].SecYr(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_1))
                        [structure].SecYr(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_2))
                        [structure].SecYr(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_3))
                        [structure].SecYr(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_4))
                        [structure].SecYr(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_5))
                        [structure].SecYr(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_6))
                        [structure].SecYrFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_1))
                        [structure].SecYrFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_2))
                        [structure].SecYrFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_3))
                        [structure].SecYrFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_4))
                        [structure].SecYrFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_5))
                        [structure].SecYrFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_6))
                End Select
                Return [structure]
            Catch ex As Exception
                ' A failure in any field conversion ends the whole parse: no partly filled value
                ' is returned.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_USER_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this value through AsString with the same format name, so both directions
        ''' select the layout the same way.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns a new D_USER_CLASS boxed as IMasterfileRetriever, and the value it is called
            ' on stays unchanged, so callers must use the returned value.
            Return [FromString](str, DataFormatString)
        End Function
    End Structure

    Partial Public Structure D_USER_PRT_CLASS
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the one-argument constructor runs, because a
        ''' structure's default value sets every field to its zero value.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' At structure level, Dim makes these Upc fields private.
        ''' </summary>
        Dim UpcUserId As String
        Dim UpcPrinterClass As String
        Dim UpcAuditId As String
        Dim UpcAuditDate As Date
        Dim UpcAuditTime As Int32
        Dim UpcMiscFlag As String

        ''' <summary>
        ''' Shared, so all instances use one record of each layout. GetSize reads only their
        ''' marshaled size, which comes from the field attributes and not the contents: 186 for HP
        ''' and 142 for QDBI.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless instance constructor, so this
        ''' one takes an argument whose value is not read. Calling it is how a new value gets a
        ''' fresh Tag and an empty ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record length for the named format: 142 for QDBI, and 186 for any other
        ''' name, Nothing included.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' This test trims and upper-cases, as D_USER_CLASS.FromString does, so "qdbi" or " QDBI"
            ' returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Assigning to GetSize and then calling Exit Function returns that value.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                    Exit Function
                Catch ex As Exception
                    ' Same message-box-then-rethrow handling as the conversion methods.
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP size comes from sHPInt's field attributes, 186 bytes, whether or not
                    ' a record has been parsed into it.
                    GetSize = Marshal.SizeOf(sHPInt)
                    Exit Function
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_USER_PRT_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
