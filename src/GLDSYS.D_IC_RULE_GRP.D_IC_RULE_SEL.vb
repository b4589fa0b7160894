' Turns a rule record's values into fixed-width record text in one of two layouts, picked by a
' format name: "QDBI" or, for any other name, the default layout. D_IC_RULE_SEL holds the values
' as public fields. Its AsString pads each field, converts it with helper functions into one of
' two shared marshaling structures, and then calls that structure's AsString to get the record
' text. The nested structures of D_IC_RULE_GRP go the other way: FromString pads a string to the
' record size and marshals it into a structure. Every step shows a message box on error and then
' rethrows.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class GLDSYS
#Region "GLDSYS"
#Region "PublicNonStructures"
#End Region

#Region "Private Structures"
#Region "GLDSYS.D_IC_RULE_GRP"
    Partial Public Structure D_IC_RULE_GRP
        Implements TELTANORNetBase.IMasterfileRetriever
        'Note that for QDBI the COMP and PackedDec types are ignored and characters are used.
        '   For Dates the string "DDMMYYYY" is used and input from bytes.
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Builds a new HPStruct from record text and leaves Me unchanged. Me serves only as
            ''' the source of the size and the type that PtrToStructure reads.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_IC_RULE_GRP.HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Uses the same padding as QDBIStruct.FromString. When str is Nothing,
                    ' StringToHGlobalAnsi returns IntPtr.Zero, and PtrToStructure then returns
                    ' Nothing rather than reading memory.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim returnStruct As Object = Marshal.PtrToStructure(ptr, Me.[GetType]())
                    ' The Nothing result from a Nothing str ends up as a default HPStruct, so the
                    ' caller never gets Nothing back.
                    Dim st As HPStruct = If(returnStruct Is Nothing, New HPStruct(), DirectCast(returnStruct, HPStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return st
                Catch ex As Exception
                    ' The message box blocks until the user dismisses it, and only then is the
                    ' exception rethrown. The new ApplicationException carries the original
                    ' message and stack trace as text only, not as an inner exception.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                        + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the string is exactly as long as the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' Space(1) is converted to the single character " ", so a Nothing array gives
                    ' a run of spaces as long as the marshaled size of sHPInt, which is a blank
                    ' record.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr returns the same ASCII character for bytes 0 to 127. For bytes above
                        ' 127 the result depends on the current code page.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                        + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                        + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes for each character, so "AB" gives 65, 0, 66, 0. The
            ''' result is twice as long as the one-byte-per-character form that ByteArrayToString
            ''' reads back.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                        + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                        + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed-width character layout for QDBI records. Each ByValArray size gives the number of
        ''' characters that field takes, and fields sit in the record in declaration order. By the
        ''' byte(n) notes, the widths add up to 201.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend IcgpDiNo() As Char ' byte(3)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend IcgpYrNo() As Char ' byte(4)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend IcgpRuleId() As Char ' byte(8)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend IcgpSeqNo() As Char ' byte(2)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend IcgpRuleSubtype() As Char ' byte(2)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend IcgpAcctclass1() As Char ' byte(50)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend IcgpAcctclass2() As Char ' byte(50)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend IcgpPercent() As Char ' byte(8)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend IcgpRfu() As Char ' byte(50)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend IcgpAuditDate() As Char ' byte(8)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend IcgpAuditTime() As Char ' byte(8)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend IcgpAuditId() As Char ' byte(8)

            ''' <summary>
            ''' Marshals this structure into a temporary unmanaged buffer, copies those bytes into a
            ''' managed array, and turns them into text with one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim array As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' This writes each Char array into its fixed slot using the structure's
                        ' marshaling rules. The array in the next step then holds the record bytes
                        ' in field order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, array, 0, size)
                    Finally
                        ' Sits in a Finally block, so the unmanaged buffer is freed even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(array)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                         + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                         + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'AsString

            Friend Function FromString(ByVal str As String) As D_IC_RULE_GRP.QDBIStruct
                'this function internalizes(converts) a qdbi structure into this structure... 
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes str as one ANSI byte per character plus a
                    ' terminating null. PtrToStructure then reads the full record length from that
                    ' buffer, so a shorter str is first padded with spaces to the record length.
                    ' Fields are filled from the front of the string in declaration order.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Reads the structure's whole marshaled size from the buffer. That is why the
                    ' padding above is needed, so the read stays inside the string's bytes.
                    Dim returnStruct As Object = Marshal.PtrToStructure(ptr, Me.[GetType]())
                    ' As in HPStruct.FromString, a Nothing str gives IntPtr.Zero and then a
                    ' Nothing result, which is replaced by a default QDBIStruct.
                    Dim st As QDBIStruct = If(returnStruct Is Nothing, New QDBIStruct(), DirectCast(returnStruct, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return st
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' A Nothing array gives a string of spaces as long as sQDBIInt's marshaled
                    ' size. Any other array is converted one character per byte, whatever its
                    ' length.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                      + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function ' ByteArrayToString
            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, the same as
            ''' HPStruct.StringToByteArray.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                       + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" _
                      + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try
            End Function ' StringToByteArray
        End Structure
    End Structure
#End Region

#Region "D_IC_RULE_SEL"
    Partial Public Structure D_IC_RULE_SEL
        Implements TELTANORNetBase.IMasterfileRetriever
        'Note that for QDBI the COMP and PackedDec types are ignored and characters are used.
        '   For Dates the string "DDMMYYYY" is used and input from bytes.

        Public Tag As Object
        ''' <summary>
        ''' Left as Nothing unless the New(dummy) constructor runs. A value made with a plain Dim
        ''' has a Nothing ExtraData and Tag.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public IcslDiNo As String
        Public IcslYrNo As String
        Public IcslRuleId As String
        Public IcslSeqNo As String
        Public IcslRuleSubtype As String
        Public IcslCompName As String
        Public IcslCompVal1 As String
        Public IcslCompVal2 As String
        Public IcslRfu As String
        ''' <summary>
        ''' A Date that is never set keeps the structure default, 1 January of year 1, and that
        ''' default is what gets converted into the record.
        ''' </summary>
        Public IcslAuditDate As Date
        ''' <summary>
        ''' Passed with the same 8 and 0 arguments in both layouts. Only the converter differs.
        ''' </summary>
        Public IcslAuditTime As Integer
        Public IcslAuditId As String

        ''' <summary>
        ''' These structures are shared by every D_IC_RULE_SEL value. Each AsString call writes the
        ''' current values into one of them before converting it, so the returned text reflects only
        ''' that call's values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. The constructor exists only so that Tag and ExtraData get
        ''' created, because a structure's default value leaves them Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString, this ignores case and surrounding blanks in the format name, so "qdbi"
        ''' or "QDBI " gets the QDBI size, matching the record AsString builds for it.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other value, including an empty or Nothing name, gets the default layout's size.
            ' For example, "HP", "" and "MPE" all return Marshal.SizeOf(sHPInt).
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds one fixed-width record from the public fields. Any format name other than QDBI,
        ''' after trimming and uppercasing, takes the default branch. GetSize gives the length of
        ''' the matching layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim formatName As String = Trim(UCase(DataFormatString))
            If formatName = "QDBI" Then
                Try
                    ' With works on the shared field itself, not a copy, so the assignments below
                    ' change sQDBIInt in place before sQDBIInt.AsString reads it.
                    With sQDBIInt
                        ' Each string field takes the same pattern. A Nothing value becomes blanks
                        ' of the field's width, because calling PadRight on Nothing would throw
                        ' NullReferenceException.
                        If IcslDiNo IsNot Nothing Then
                            ' In this layout the division number is padded to 3 characters and
                            ' passed through InflateString with "0". The default layout uses 2
                            ' characters and VBStrToHPStr instead.
                            .IcslDiNo = InflateString(IcslDiNo.PadRight(3), 3, "0", False)
                        Else
                            .IcslDiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If IcslYrNo IsNot Nothing Then
                            ' In this layout the year takes 4 characters through VBStrToQDBIYear.
                            ' The default layout takes 2 characters as plain text.
                            .IcslYrNo = VBStrToQDBIYear(IcslYrNo.PadRight(4), "XXXX")
                        Else
                            .IcslYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If IcslRuleId IsNot Nothing Then
                            ' PadRight only lengthens the value. "AB" becomes "AB" followed by six
                            ' spaces, but a value longer than 8 characters reaches VBStrToHPStr at
                            ' full length.
                            .IcslRuleId = VBStrToHPStr(IcslRuleId.PadRight(8), 8)
                        Else
                            .IcslRuleId = VBStrToHPStr(Space(8), 8)
                        End If
                        If IcslSeqNo IsNot Nothing Then
                            .IcslSeqNo = VBStrToHPStr(IcslSeqNo.PadRight(2), 2)
                        Else
                            .IcslSeqNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If IcslRuleSubtype IsNot Nothing Then
                            .IcslRuleSubtype = VBStrToHPStr(IcslRuleSubtype.PadRight(2), 2)
                        Else
                            .IcslRuleSubtype = VBStrToHPStr(Space(2), 2)
                        End If
                        If IcslCompName IsNot Nothing Then
                            .IcslCompName = VBStrToHPStr(IcslCompName.PadRight(4), 4)
                        Else
                            .IcslCompName = VBStrToHPStr(Space(4), 4)
                        End If
                        If IcslCompVal1 IsNot Nothing Then
                            .IcslCompVal1 = VBStrToHPStr(IcslCompVal1.PadRight(8), 8)
                        Else
                            .IcslCompVal1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If IcslCompVal2 IsNot Nothing Then
                            .IcslCompVal2 = VBStrToHPStr(IcslCompVal2.PadRight(8), 8)
                        Else
                            .IcslCompVal2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If IcslRfu IsNot Nothing Then
                            .IcslRfu = VBStrToHPStr(IcslRfu.PadRight(50), 50)
                        Else
                            .IcslRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        ' The date and time are converted as numbers, unlike the default branch,
                        ' which uses VBDateToCOMP and VarToCOMP.
                        .IcslAuditDate = VBDateToHPUnsignedNum(IcslAuditDate)
                        .IcslAuditTime = VarToHPUnsignedNum(IcslAuditTime, 8, 0)
                        If IcslAuditId IsNot Nothing Then
                            ' In this layout the audit id is 8 characters wide. The default branch
                            ' pads it to 4.
                            .IcslAuditId = VBStrToHPStr(IcslAuditId.PadRight(8), 8)
                        Else
                            .IcslAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                    End With
                    ' Turns the filled shared structure into record text with that structure's own
                    ' AsString.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The default layout follows the same rule for Nothing and for padding as the
                    ' QDBI branch. It differs in the widths for division number, year and audit
                    ' id, and in the converters for date and time.
                    With sHPInt
                        If IcslDiNo IsNot Nothing Then
                            .IcslDiNo = VBStrToHPStr(IcslDiNo.PadRight(2), 2)
                        Else
                            .IcslDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If IcslYrNo IsNot Nothing Then
                            .IcslYrNo = VBStrToHPStr(IcslYrNo.PadRight(2), 2)
                        Else
                            .IcslYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If IcslRuleId IsNot Nothing Then
                            .IcslRuleId = VBStrToHPStr(IcslRuleId.PadRight(8), 8)
                        Else
                            .IcslRuleId = VBStrToHPStr(Space(8), 8)
                        End If
                        If IcslSeqNo IsNot Nothing Then
                            .IcslSeqNo = VBStrToHPStr(IcslSeqNo.PadRight(2), 2)
                        Else
                            .IcslSeqNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If IcslRuleSubtype IsNot Nothing Then
                            .IcslRuleSubtype = VBStrToHPStr(IcslRuleSubtype.PadRight(2), 2)
                        Else
                            .IcslRuleSubtype = VBStrToHPStr(Space(2), 2)
                        End If
                        If IcslCompName IsNot Nothing Then
                            .IcslCompName = VBStrToHPStr(IcslCompName.PadRight(4), 4)
                        Else
                            .IcslCompName = VBStrToHPStr(Space(4), 4)
                        End If
                        If IcslCompVal1 IsNot Nothing Then
                            .IcslCompVal1 = VBStrToHPStr(IcslCompVal1.PadRight(8), 8)
                        Else
                            .IcslCompVal1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If IcslCompVal2 IsNot Nothing Then
                            .IcslCompVal2 = VBStrToHPStr(IcslCompVal2.PadRight(8), 8)
                        Else
                            .IcslCompVal2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If IcslRfu IsNot Nothing Then
                            .IcslRfu = VBStrToHPStr(IcslRfu.PadRight(50), 50)
                        Else
                            .IcslRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        ' Dates and times go through the COMP converters here, while the QDBI
                        ' branch uses the unsigned-number converters.
                        .IcslAuditDate = VBDateToCOMP(IcslAuditDate)
                        .IcslAuditTime = VarToCOMP(IcslAuditTime, 8, 0)
                        If IcslAuditId IsNot Nothing Then
                            .IcslAuditId = VBStrToHPStr(IcslAuditId.PadRight(4), 4)
                        Else
                            .IcslAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                    End With
                    ' Turns the filled shared structure into record text with that structure's own
                    ' AsString.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region

#End Region

#End Region

End Class
