' Converts M_PEND_RET_CODE values to and from fixed-length text records in one of two layouts,
' chosen by a format name. "QDBI", compared after trimming and upper-casing, selects the QDBI
' layout, and every other name selects the HP layout. The public AsString copies each field into a
' shared HPStruct or QDBIStruct buffer, padding it and converting it with QSSHPNET helpers; the
' buffer's own AsString then marshals it to unmanaged memory and turns the bytes into a string.
' FromString runs the reverse path and builds a new value, and the IMasterfileRetriever members
' only forward to these two methods. M_PI_RULES supplies its fields, an initializing constructor
' and GetSize, which returns the marshaled record length for a format.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo

Partial Public Class PERPAY
    Partial Public Structure M_PEND_RET_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HP-layout record: each field is a fixed-length character array marshaled inline in
        ''' declaration order, so the widths 2+2+30+8+50+4+4+4 = 104 characters fix both the
        ''' record's layout and its length. Changing a SizeConst or the field order changes the
        ''' position of every later field in every record written or read through it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrsDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrsCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PrsName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrsAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PrsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrsAuditId() As Char
            ''' <summary>
            ''' PrsAuditDate and PrsAuditTime are filled by QSSHPNET.VBDateToCOMP and VarToCOMP and
            ''' read back by COMPToVBDate and COMPToVar, so this 4-character width must stay in step
            ''' with what those helpers produce and expect.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrsAuditTime() As Char

            ''' <summary>
            ''' Serializes the current field values. StructureToPtr writes the record into an
            ''' unmanaged block of exactly Marshal.SizeOf(Me) bytes, the bytes are copied back into
            ''' a managed array of the same size, and ByteArrayToString turns each byte into one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String
                Dim str As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, iSize)
                    Finally
                        ' Freeing in the Finally releases the unmanaged block even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    str = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Each failure in these methods is first shown to the user in a message box
                    ' and then rethrown as an ApplicationException carrying the original message
                    ' and stack trace. Callers therefore get both a dialog and an exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string. Me only supplies the record length and
            ''' the type to marshal into, and its own fields are left unchanged. Only the first
            ''' record-length bytes of the converted string are read, so extra characters in a
            ''' longer string are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim mSt As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The string is converted with the system ANSI code page and gets a
                    ' terminating null. PtrToStructure then reads a full record, so a shorter string
                    ' is first padded with spaces to the record length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure fills each fixed-length array from its slice of the block, in
                    ' field order. For example, PrsDiNo gets bytes 0-1, PrsCode gets 2-3, and
                    ' PrsName gets 4-33.
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim pmSt As HPStruct = CType(o, HPStruct)
                    mSt = pmSt
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return mSt
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string has exactly one character
            ''' per byte. A 104-byte record therefore gives a 104-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim str As String
                Try
                    ' The record length is only needed for the Nothing case below, where a string
                    ' of that many spaces stands in for an empty record.
                    Dim sSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        str = New String(Space(1), sSize)
                        Exit Try
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    str = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character, so this output is twice the string
            ''' length. It is not the inverse of the one-byte-per-character mapping in
            ''' ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim unicode As New System.Text.UnicodeEncoding()
                    Return unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' QDBI-layout record with the same fields as HPStruct. PrsDiNo is 3 characters wide and
        ''' the three audit fields are 8 each, so the widths sum to 3+2+30+8+50+8+8+8 = 117
        ''' characters. The audit fields hold the unsigned numeric text from VBDateToHPUnsignedNum
        ''' and VarToHPUnsignedNum rather than the 4-character COMP form.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PrsDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrsCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PrsName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrsAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PrsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrsAuditTime() As Char
            ''' <summary>
            ''' Same marshaling path as HPStruct.AsString, producing one character per byte of the
            ''' 117-character QDBI record.
            ''' </summary>
            Friend Function AsString() As String
                Dim str As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    str = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' Same path as HPStruct.FromString. A shorter input is padded to the QDBI record
            ''' length before it is read, so missing trailing fields come back as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim mSt As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim pmSt As QDBIStruct = CType(o, QDBIStruct)
                    mSt = pmSt
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return mSt
            End Function

            ''' <summary>
            ''' A Nothing array yields spaces as long as the shared sQDBIInt record; any other array
            ''' gives one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim str As String
                Try
                    Dim sSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        str = New String(Space(1), sSize)
                        Exit Try
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    str = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim unicode As New System.Text.UnicodeEncoding()
                    Return unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Serializes this value in the layout named by DataFormatString. Each text field is padded
        ''' to at least its width before conversion, and a Nothing field is replaced by spaces of
        ''' that width. All eight fields of the shared buffer are assigned on every call, so nothing
        ''' from an earlier call carries over.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim str As String
            Dim qdbiFormatName As String = Trim(UCase(DataFormatString))
            ' Any other name, including an empty one, selects the HP layout below. Readers and
            ' writers must pass the same name, because the two layouts differ in width and in the
            ' encoding of the audit fields.
            If qdbiFormatName = "QDBI" Then
                Try
                    With sQDBIInt
                        ' 1 *3REC-DIV-NO
                        If Not Me.PrsDiNo Is Nothing Then
                            ' In QDBI the division number is widened to 3 characters by
                            ' InflateString with "0" as the fill character. FromString narrows it
                            ' back to 2 with DeflateString, so callers see the same 2-character
                            ' width in both layouts.
                            .PrsDiNo = QSSHPNET.InflateString(Me.PrsDiNo.PadRight(3), 3, "0", False)
                        Else
                            .PrsDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' 2 *2REC-CODE
                        If Not Me.PrsCode Is Nothing Then
                            ' PadRight only lengthens, so a value longer than 2 characters reaches
                            ' VBStrToHPStr at its full length.
                            .PrsCode = QSSHPNET.VBStrToHPStr(Me.PrsCode.PadRight(2), 2)
                        Else
                            .PrsCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' 3 *30NAME
                        If Not Me.PrsName Is Nothing Then
                            .PrsName = QSSHPNET.VBStrToHPStr(Me.PrsName.PadRight(30), 30)
                        Else
                            .PrsName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' 4 *8ECHO-COMMENT
                        If Not Me.PrsAbbr Is Nothing Then
                            .PrsAbbr = QSSHPNET.VBStrToHPStr(Me.PrsAbbr.PadRight(8), 8)
                        Else
                            .PrsAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' 5 *50RFU
                        If Not Me.PrsRfu Is Nothing Then
                            .PrsRfu = QSSHPNET.VBStrToHPStr(Me.PrsRfu.PadRight(50), 50)
                        Else
                            .PrsRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' 6 *8AUDIT-ID
                        If Not Me.PrsAuditId Is Nothing Then
                            ' The audit ID slot is 8 characters in QDBI but only 4 in the HP
                            ' layout below, so the two formats give it different padding widths.
                            .PrsAuditId = QSSHPNET.VBStrToHPStr(Me.PrsAuditId.PadRight(8), 8)
                        Else
                            .PrsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' 7 *4AUDIT-DATE
                        .PrsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.PrsAuditDate)
                        ' 8 9(8)REC-TIME
                        .PrsAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.PrsAuditTime, 8, 0)
                        'end qdbi
                    End With
                    ' The string is taken from the shared buffer right after it is filled, so it
                    ' reflects only this instance's values.
                    str = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' 1 X2REC-DIV-NO
                        If Not Me.PrsDiNo Is Nothing Then
                            ' The HP layout keeps the division number as plain 2-character text,
                            ' with no InflateString step.
                            .PrsDiNo = QSSHPNET.VBStrToHPStr(Me.PrsDiNo.PadRight(2), 2)
                        Else
                            .PrsDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' 2 X2REC-CODE
                        If Not Me.PrsCode Is Nothing Then
                            .PrsCode = QSSHPNET.VBStrToHPStr(Me.PrsCode.PadRight(2), 2)
                        Else
                            .PrsCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' 3 X30NAME
                        If Not Me.PrsName Is Nothing Then
                            .PrsName = QSSHPNET.VBStrToHPStr(Me.PrsName.PadRight(30), 30)
                        Else
                            .PrsName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' 4 X8ECHO-COMMENT
                        If Not Me.PrsAbbr Is Nothing Then
                            .PrsAbbr = QSSHPNET.VBStrToHPStr(Me.PrsAbbr.PadRight(8), 8)
                        Else
                            .PrsAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' 5 X50RFU
                        If Not Me.PrsRfu Is Nothing Then
                            .PrsRfu = QSSHPNET.VBStrToHPStr(Me.PrsRfu.PadRight(50), 50)
                        Else
                            .PrsRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' 6 X4AUDIT-ID
                        If Not Me.PrsAuditId Is Nothing Then
                            .PrsAuditId = QSSHPNET.VBStrToHPStr(Me.PrsAuditId.PadRight(4), 4)
                        Else
                            .PrsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' 7 *4AUDIT-DATE
                        .PrsAuditDate = QSSHPNET.VBDateToCOMP(Me.PrsAuditDate)
                        ' 8 9(8)REC-TIME
                        .PrsAuditTime = QSSHPNET.VarToCOMP(Me.PrsAuditTime, 8, 0)
                    End With
                    ' The audit date and time above use the COMP conversions, matching the
                    ' 4-character slots in HPStruct.
                    str = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return str
        End Function

        ''' <summary>
        ''' Parses a record into a new M_PEND_RET_CODE held in dBuf, and Me itself is not changed.
        ''' The parsed record also stays in the shared buffer, replacing whatever the last AsString
        ''' or FromString put there. Each field is rebuilt from its character array with New String
        ''' and converted by the QSSHPNET helper that pairs with the one AsString used.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PEND_RET_CODE
            Dim dBuf As New M_PEND_RET_CODE
            Try
                Dim qdbiFormatName As String = Trim(UCase(DataFormatString))
                If qdbiFormatName = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' PrsDiNo is read from its 3-character QDBI slot and passed to DeflateString
                    ' with width 2, undoing the InflateString step in AsString. A round trip
                    ' through QDBI therefore returns the division number at the HP width.
                    With sQDBIInt
                        ' 1 *3REC-DIV-NO
                        dBuf.PrsDiNo = QSSHPNET.DeflateString(New String(.PrsDiNo), 2, "0", True)
                        ' 2 *2REC-CODE
                        dBuf.PrsCode = QSSHPNET.HPStrToVBStr(New String(.PrsCode))
                        ' 3 *30NAME
                        dBuf.PrsName = QSSHPNET.HPStrToVBStr(New String(.PrsName))
                        ' 4 *8ECHO-COMMENT
                        dBuf.PrsAbbr = QSSHPNET.HPStrToVBStr(New String(.PrsAbbr))
                        ' 5 *50RFU
                        dBuf.PrsRfu = QSSHPNET.HPStrToVBStr(New String(.PrsRfu))
                        ' 6 *8AUDIT-ID
                        dBuf.PrsAuditId = QSSHPNET.HPStrToVBStr(New String(.PrsAuditId))
                        ' 7 *4AUDIT-DATE
                        dBuf.PrsAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.PrsAuditDate))
                        ' 8 9(8)REC-TIME
                        dBuf.PrsAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.PrsAuditTime), 0)
                        'end QDBI
                    End With
                Else
                    ' HP path: the record is parsed into the shared HP buffer. The audit date and
                    ' time are then decoded with the COMP helpers, and every other field with
                    ' HPStrToVBStr.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        ' 1 X2REC-DIV-NO
                        dBuf.PrsDiNo = QSSHPNET.HPStrToVBStr(New String(.PrsDiNo))
                        ' 2 X2REC-CODE
                        dBuf.PrsCode = QSSHPNET.HPStrToVBStr(New String(.PrsCode))
                        ' 3 X30NAME
                        dBuf.PrsName = QSSHPNET.HPStrToVBStr(New String(.PrsName))
                        ' 4 X8ECHO-COMMENT
                        dBuf.PrsAbbr = QSSHPNET.HPStrToVBStr(New String(.PrsAbbr))
                        ' 5 X50RFU
                        dBuf.PrsRfu = QSSHPNET.HPStrToVBStr(New String(.PrsRfu))
                        ' 6 X4AUDIT-ID
                        dBuf.PrsAuditId = QSSHPNET.HPStrToVBStr(New String(.PrsAuditId))
                        ' 7 *4AUDIT-DATE
                        dBuf.PrsAuditDate = QSSHPNET.COMPToVBDate(New String(.PrsAuditDate))
                        ' 8 9(8)REC-TIME
                        dBuf.PrsAuditTime = QSSHPNET.COMPToVar(New String(.PrsAuditTime), 0)
                        'end MPE
                    End With
                End If
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            ' This is reached only when no conversion threw, because every failure is rethrown
            ' from the Catch above.
            Return dBuf
        End Function
        ''' <summary>
        ''' The record is built from this instance, and the obj argument is not read. Callers
        ''' therefore get the text of the value the method is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new value parsed from str, boxed as the interface, and leaves the instance it
        ''' is called on unchanged. Callers must use the returned object.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure


    Partial Public Structure M_PI_RULES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MprDiNo As String
        ''' <summary>
        ''' A mask which is considered as format for periodic dates. If this mask is set to 00112 then parent routine will look for the 00112 GEN' order.
        ''' </summary>
        Public MprTbaMask As String
        ''' <summary>
        ''' Determines what date the system uses in order to retroactive pay the employees.
        ''' </summary>
        Public MprCutoffDay As String
        Public MprLabModel As String
        ''' <summary>
        ''' This field is not used. Payment sources (banks) are assigned to each employee.
        ''' </summary>
        Public MprPayType As String
        Public MprPaySched As String
        ''' <summary>
        ''' A table number which is considered as format for periodic dates. If this table is set to 2400 then parent routine will look for the 2400 TAB order.
        ''' </summary>
        Public MprStaDedProfile As String
        Public MprRetAc As String
        ''' <summary>
        ''' This field is not used.
        ''' </summary>
        Public MprRetPc As String
        Public MprRetCc As String
        Public MprLoadOption As String
        ''' <summary>
        ''' A table which displays the terminations reasons.
        ''' </summary>
        <ArraySize(3), VBFixedArray(3)> Public MprTermSeq() As String
        Public Rfu As String
        Public MprAuditId As String
        Public MprAuditDate As Date
        Public MprAuditTime As Integer
        ''' <summary>
        ''' Shared staging buffers for the record layouts, shared across all M_PI_RULES values. In
        ''' the code here, GetSize uses them only to measure the marshaled record length.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The dummy argument is not read. It only gives callers a constructor to invoke, because a
        ''' default-constructed value leaves Tag, ExtraData and MprTermSeq as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' New String(3) {} creates four elements, indexes 0 to 3, each Nothing. This matches
            ' the upper bound of 3 given by VBFixedArray(3).
            Me.MprTermSeq = New String(3) {}
        End Sub
        ''' <summary>
        ''' Returns the number of bytes one record occupies in the chosen layout, so callers can
        ''' size or split fixed-length buffers. Names other than QDBI, including an empty name, give
        ''' the HP layout's size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim iSize As Integer
            ' As in AsString and FromString, the name is trimmed and upper-cased before it is
            ' compared, so "qdbi" or " QDBI" also selects the QDBI size.
            Dim qdbiFormatName As String = Trim(UCase(DataFormatString))
            If qdbiFormatName = "QDBI" Then
                Try
                    ' Marshal.SizeOf takes the size from the layout and MarshalAs attributes of
                    ' the buffer's type, not from any field values. The result is the same on
                    ' every call for a given format.
                    iSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    iSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return iSize
        End Function
    End Structure
End Class
