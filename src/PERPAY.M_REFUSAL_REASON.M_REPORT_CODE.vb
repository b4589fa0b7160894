' Converts PERPAY master-file records between field values and fixed-width character strings in
' two layouts: a default one (HPStruct) and a "QDBI" one (QDBIStruct). The public AsString of
' M_REFUSAL_REASON pads each field and runs it through QSSHPNET helpers into a shared layout
' buffer. That buffer's own AsString then marshals it to unmanaged memory and reads the bytes back
' as one character per byte, and FromString follows the same path in reverse. The layout buffers
' are shared fields, so each call overwrites the record left by the previous one. Every failure
' shows a message box and is rethrown as an ApplicationException that carries the message and
' stack trace as text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_REFUSAL_REASON

        Implements IMasterfileRetriever

        ''' <summary>
        ''' Default record layout, read in declaration order with one ANSI byte per character,
        ''' giving 2+2+30+8+4+4+4 = 54 bytes. Dist sits at offsets 0-1, Code at 2-3, Name at 4-33,
        ''' NameAbbr at 34-41, AuditId at 42-45, AuditDate at 46-49 and AuditTime at 50-53.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' SizeConst fixes each array's width in the marshalled record, and an array shorter
            ''' than its SizeConst makes StructureToPtr throw when the record is written out.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ''' <summary>
            ''' The three audit fields are 4 characters wide here but 8 in QDBIStruct, which is why
            ''' the public AsString pads AuditId to 4 for this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            '''''''''''''''''''''''
            ' AsString
            '''''''''''''''''''''''
            Friend Function AsString() As String
                Dim strRtn As String
                Try
                    ' SizeOf boxes the structure and measures its marshalled layout, 54 bytes
                    ' here. That one size is used for the byte array, the allocation and the copy.
                    Dim myStructSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim pStruct As IntPtr = Marshal.AllocHGlobal(myStructSize)
                    Try
                        ' StructureToPtr writes each character array as ANSI bytes at its fixed
                        ' offset, so the byte array mirrors the record layout exactly.
                        Marshal.StructureToPtr(Me, pStruct, True)
                        Marshal.Copy(pStruct, byteArray, 0, myStructSize)
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    ' Each byte becomes one character, so the result is always 54 characters, with
                    ' Name, for example, at string positions 4 to 33.
                    strRtn = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return strRtn
            End Function

            '''''''''''''''''''''''
            ' FromString
            '''''''''''''''''''''''
            Friend Function FromString(ByVal str As String) As HPStruct
                ' FromString returns a new structure and leaves Me unchanged. Me supplies only the
                ' size and type, so callers must assign the result, as the public FromString does
                ' with sHPInt = sHPInt.FromString(str).
                Dim theStruct As HPStruct
                Try
                    Dim myStructSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied out as ANSI bytes and the structure is read from that
                    ' buffer, so a shorter str is padded with spaces to a full 54-character record.
                    Dim pStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructSize)))
                    ' PtrToStructure reads only SizeOf bytes from the start of the ANSI copy, so
                    ' characters past the record length are ignored. For example, a 60-character
                    ' string loses its last 6.
                    Dim theObject As Object = Marshal.PtrToStructure(pStruct, Me.GetType)
                    theStruct = CType(theObject, HPStruct)
                    ' The arrays in the returned structure are managed copies, so the unmanaged
                    ' buffer can be freed once the structure has been read.
                    Marshal.FreeHGlobal(pStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return theStruct
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim strRtn As String
                Try
                    ' The size is needed only for the Nothing case below, where it sets the length
                    ' of the blank record.
                    Dim myStructSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing byte array yields a record-length run of spaces instead of
                        ' Nothing, so callers always receive a full-width string.
                        strRtn = New [String](Space(1), myStructSize)
                        Return strRtn
                    End If
                    Dim buffer As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, so bytes below
                        ' 128 come back as the same characters that FromString will re-encode.
                        buffer.Append(Chr(b))
                    Next
                    Return buffer.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16, so the result holds two bytes per
                    ' character, unlike the one-byte-per-character records built above.
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout, 3+2+30+8+8+8+8 = 67 bytes. Dist sits at offsets 0-2, Code at 3-4,
        ''' Name at 5-34, NameAbbr at 35-42, AuditId at 43-50, AuditDate at 51-58 and AuditTime at
        ''' 59-66.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Dist is 3 characters wide here against 2 in HPStruct. The public methods therefore
            ''' handle it with InflateString on write and DeflateString on read instead of the plain
            ''' string helpers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ''' <summary>
            ''' The audit fields are 8 wide in this layout, so AuditId is padded to 8 and AuditTime
            ''' is converted with width 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            '''''''''''''''''''''''
            ' AsString
            '''''''''''''''''''''''
            Friend Function AsString() As String
                Dim strRtn As String
                Try
                    ' The steps match HPStruct.AsString, but the measured size is 67, so the
                    ' returned string is always 67 characters long.
                    Dim myStructSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStruct As IntPtr = Marshal.AllocHGlobal(myStructSize)
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)
                        Marshal.Copy(pStruct, byteArray, 0, myStructSize)
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    strRtn = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return strRtn
            End Function

            '''''''''''''''''''''''
            ' FromString
            '''''''''''''''''''''''
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim theStruct As QDBIStruct
                Try
                    Dim myStructSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied out as ANSI bytes and the structure is read from that
                    ' buffer, so a shorter str is padded with spaces to a full 67-character record.
                    Dim pStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructSize)))
                    Dim theObject As Object = Marshal.PtrToStructure(pStruct, Me.GetType)
                    theStruct = CType(theObject, QDBIStruct)
                    Marshal.FreeHGlobal(pStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return theStruct
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim strRtn As String
                Try
                    ' This measures the shared QDBI buffer, so a Nothing byte array gives 67
                    ' spaces.
                    Dim myStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        strRtn = New [String](Space(1), myStructSize)
                        Return strRtn
                    End If
                    Dim buffer As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        buffer.Append(Chr(b))
                    Next
                    Return buffer.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        '''''''''''''''''''''''
        ' AsString
        '''''''''''''''''''''''
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strRtn As String
            ' Trimming and upper-casing lets "qdbi" or " Qdbi " select the QDBI layout. Any other
            ' value, including an empty string or an unknown name, falls through to the default
            ' layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The fields are written in place into the shared QDBI buffer, which is
                        ' then serialized. The buffer keeps this record until the next call
                        ' replaces it.
                        With LorroZo.Databases.PERPAY.M_REFUSAL_REASON.sQDBIInt
                            ' A Nothing field becomes blanks of the field width. Other values are
                            ' padded first so short ones are space-filled, e.g. Code "A" becomes
                            ' "A ". PadRight never shortens a longer value, so the width argument
                            ' is passed to the helper as well.
                            If Dist IsNot Nothing Then
                                ' Dist is padded to the 3-character QDBI width and passed to
                                ' InflateString with width 3 and the fill character "0".
                                .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Code IsNot Nothing Then
                                .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Name IsNot Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' AuditDate and AuditTime are converted without a Nothing check,
                            ' unlike the string fields. This layout uses the unsigned-number
                            ' helpers, with width 8 for the time.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' Serializing the buffer produces the 67-character QDBI record string.
                            strRtn = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The default layout takes Dist at width 2 and converts it with the plain string
                ' helper, with no "0" inflation.
                Case Else
                    Try
                        With LorroZo.Databases.PERPAY.M_REFUSAL_REASON.sHPInt
                            If Dist IsNot Nothing Then
                                .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Code IsNot Nothing Then
                                .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Name IsNot Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If AuditId IsNot Nothing Then
                                ' AuditId is padded to 4 here, against 8 in the QDBI branch, to
                                ' match HPStruct's narrower field.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The default layout converts the audit date and time with the COMP
                            ' helpers rather than the unsigned-number ones, so the two layouts
                            ' encode these numbers differently.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            ' The result is always 54 characters, the size of HPStruct.
                            strRtn = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return strRtn
        End Function

        '''''''''''''''''''''''
        ' FromString
        '''''''''''''''''''''''
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_REFUSAL_REASON
            ' The parsed values go into a new instance, and this instance's fields are left
            ' untouched. Callers must use the returned structure.
            Dim ret As M_REFUSAL_REASON
            Try
                Dim thisObj As New M_REFUSAL_REASON("")
                ' The format name is matched the same way as in AsString, so a string written in
                ' one format has to be read back with the same format name.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The record is parsed into the shared QDBI buffer, replacing whatever
                        ' AsString or an earlier FromString left there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' Dist is read back with DeflateString using width 2, fill "0" and
                            ' True. This mirrors the InflateString call that widened it to 3 on
                            ' write.
                            thisObj.Dist = QSSHPNET.DeflateString(New String(.Dist), 2, "0", True)
                            thisObj.Code = QSSHPNET.HPStrToVBStr(New String(.Code))
                            thisObj.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                            thisObj.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                            thisObj.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                            ' The audit date and time are decoded with the unsigned-number helpers
                            ' that match the QDBI branch of AsString.
                            thisObj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                            thisObj.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime))
                        End With
                    Case Else
                        ' Any format name other than QDBI parses the string with the 54-character
                        ' default layout.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            thisObj.Dist = QSSHPNET.HPStrToVBStr(New String(.Dist))
                            thisObj.Code = QSSHPNET.HPStrToVBStr(New String(.Code))
                            thisObj.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                            thisObj.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                            thisObj.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                            ' The COMP decoders pair with VBDateToCOMP and VarToCOMP in the
                            ' default branch of AsString.
                            thisObj.AuditDate = QSSHPNET.COMPToVBDate(New String(.AuditDate))
                            thisObj.AuditTime = QSSHPNET.COMPToVar(New String(.AuditTime))
                        End With
                End Select
                ret = thisObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_REFUSAL_REASON" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' The obj argument is not read. The record always comes from this instance's own fields
        ''' through AsString.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new structure returned by FromString is boxed as the interface type. This instance
        ''' stays as it was.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

    Partial Public Structure M_REPORT_CODE

        Implements IMasterfileRetriever

        ''' <summary>
        ''' The two layout buffers are shared by all instances and start as default values with no
        ''' arrays assigned. GetSize needs only their type, not their contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing

        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor, so an instance made without it,
        ''' such as a plain Dim, holds Nothing in both.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are value types, so they always hold a value and are never
        ''' Nothing, unlike the string fields.
        ''' </summary>
        Public AuditDate As DateTime
        Public AuditTime As Integer

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so the dummy argument exists
        ''' only to give this one a signature. It is never read.
        ''' </summary>
        Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of the chosen layout, which is the record length a
        ''' serialized string of that format takes.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim size As Integer
            ' As in the format check in M_REFUSAL_REASON, the name is trimmed and upper-cased here,
            ' so "qdbi" or " QDBI" returns the QDBI size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' SizeOf measures the boxed buffer's layout from its type and SizeConst
                        ' values, so the result does not depend on what the buffer currently
                        ' holds.
                        size = Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_REPORT_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_REPORT_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' Every format name other than QDBI, including an empty one, gets the
                        ' default layout's size.
                        size = Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_REPORT_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_REPORT_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' The size is returned only when the SizeOf call succeeds. On failure the method
            ' rethrows instead of returning zero.
            Return size
        End Function

    End Structure

End Class
