Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure D_IC_RULE_GRP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Free slot for caller data; it takes no part in either string layout, and FromString
        ''' returns it as a fresh, empty Object.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Per-record bag for caller data; it is never written to or read from a record string, and
        ''' FromString starts it empty.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Neither AsString nor FromString reads or sets this flag, so a record rebuilt by
        ''' FromString always starts with it False.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' The public fields hold the record as ordinary .NET values, and the trailing notes give
        ''' the matching record field and picture. AsString packs these fields into one of two
        ''' fixed-width layouts, and FromString unpacks a layout back into them.
        ''' </summary>
        Public IcgpDiNo As String          'IC-GRP-DI-NO       PIC 99.            'IN         
        Public IcgpYrNo As String          'IC-GRP-YR-NO      PIC XX.            'IN         
        Public IcgpRuleId As String        'IC-GRP-RULE-ID    PIC X(08).         'RUL        
        Public IcgpSeqNo As String         'IC-GRP-SEQ-NO     PIC 99.            'SEQ
        Public IcgpRuleSubtype As String   '                  PIC XX.
        Public IcgpAcctclass1 As String    'IN-ACCT-CLASS-1   PIC X(40).            'AC1
        Public IcgpAcctclass2 As String    'IN-ACCT-CLASS-2   PIC X(40).            'AC2
        ''' <summary>
        ''' Scaled value with 3 integer and 4 fraction digits, as the picture S999V9(4) states. For
        ''' example, 12.5 is carried as the digits 0125000 plus a sign.
        ''' </summary>
        Public IcgpPercent As Double         'IC-GRP-PERCENT    PIC S999V9(4) COMP-3. 'PER        
        Public IcgpRfu As String           '                  PIC X(50).
        ''' <summary>
        ''' Only the date is converted. The time of day is separate and is held as an 8-digit number
        ''' in IcgpAuditTime.
        ''' </summary>
        Public IcgpAuditDate As Date 'IC-GRP-AUDIT-DT   PIC 9(08) COMP.      
        Public IcgpAuditTime As Integer 'IC-GRP-AUDIT-TIME PIC 9(08) COMP.      
        Public IcgpAuditId As String       'IC-GRP-AUDIT-ID   PIC X(04).

        ''' <summary>
        ''' One shared scratch buffer per layout serves every instance. Each call to AsString or
        ''' FromString overwrites it, so its contents reflect only the most recent call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The string argument is never read, and FromString passes Nothing. The only job is to
        ''' create Tag and ExtraData, which a default structure value would leave as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte size of the chosen layout. Only "QDBI", in any case and with
        ''' any surrounding spaces, picks the QDBI layout, and every other value, including an empty
        ''' string, picks the HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The QDBIStruct layout decides this size, so it can differ from the HP size.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch e As System.Exception
                    ' Failures show a message box first, which needs an interactive session. The
                    ' original exception is then rethrown as an ApplicationException that carries
                    ' its message and stack trace as text.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The ByValArray SizeConst values in HPStruct add up to 162.
                    Return Marshal.SizeOf(sHPInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                                e.Message.ToString & _
                                "<stacktrace>" & _
                                e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                                e.Message.ToString & _
                                "<stacktrace>" & _
                                e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Copies each public field into the shared buffer of the chosen layout, then returns that
        ''' buffer serialized as a string. Each field is padded to its layout width before
        ''' conversion, so short values end up blank-filled. A Nothing field is sent as all spaces
        ''' of the same width, so a missing value never raises an error.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Normalised the same way as in GetSize and FromString, so "qdbi " also selects the
            ' QDBI layout.
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then
                Try
                    'NOTE THAT TO SET A STRING MEMBER IN A STRUCTURE YOU MUST COPY IT TO AN EXISTING
                    'CHARACTER ARRAY!
                    With sQDBIInt
                        If IcgpDiNo IsNot Nothing Then
                            ' The division number is padded to 3 characters, for example "7"
                            ' becomes "7  ". It is then passed to InflateString with width 3, fill
                            ' "0" and False, which differs from the plain text conversion used in
                            ' the HP branch.
                            .IcgpDiNo = QSSHPNET.InflateString(IcgpDiNo.PadRight(3), 3, "0", False)
                        Else
                            .IcgpDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        If IcgpYrNo IsNot Nothing Then
                            ' The year goes through a dedicated year conversion with a 4-character
                            ' pattern, even though the HP layout keeps the same field as 2 plain
                            ' characters.
                            .IcgpYrNo = QSSHPNET.VBStrToQDBIYear(IcgpYrNo.PadRight(4), "XXXX")
                        Else
                            .IcgpYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If

                        If IcgpRuleId IsNot Nothing Then
                            .IcgpRuleId = QSSHPNET.VBStrToHPStr(IcgpRuleId.PadRight(8), 8)
                        Else
                            .IcgpRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If IcgpSeqNo IsNot Nothing Then
                            .IcgpSeqNo = QSSHPNET.VBStrToHPStr(IcgpSeqNo.PadRight(2), 2)
                        Else
                            .IcgpSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If IcgpRuleSubtype IsNot Nothing Then
                            .IcgpRuleSubtype = QSSHPNET.VBStrToHPStr(IcgpRuleSubtype.PadRight(2), 2)
                        Else
                            .IcgpRuleSubtype = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If IcgpAcctclass1 IsNot Nothing Then
                            .IcgpAcctclass1 = QSSHPNET.VBStrToHPStr(IcgpAcctclass1.PadRight(50), 50)
                        Else
                            .IcgpAcctclass1 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If

                        If IcgpAcctclass2 IsNot Nothing Then
                            .IcgpAcctclass2 = QSSHPNET.VBStrToHPStr(IcgpAcctclass2.PadRight(50), 50)
                        Else
                            .IcgpAcctclass2 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If

                        ' The percentage is passed with the same 3 integer and 4 fraction digits
                        ' as the COMP-3 conversion in the HP branch, so both layouts keep the same
                        ' precision.
                        .IcgpPercent = QSSHPNET.VarToQDBISignedNum(IcgpPercent, 3, 4)

                        If IcgpRfu IsNot Nothing Then
                            .IcgpRfu = QSSHPNET.VBStrToHPStr(IcgpRfu.PadRight(50), 50)
                        Else
                            .IcgpRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If

                        ' Date and time use unsigned numeric encodings here, while the HP branch
                        ' uses binary COMP encodings for the same fields.
                        .IcgpAuditDate = QSSHPNET.VBDateToHPUnsignedNum(IcgpAuditDate)

                        .IcgpAuditTime = QSSHPNET.VarToHPUnsignedNum(IcgpAuditTime, 8, 0)

                        If IcgpAuditId IsNot Nothing Then
                            .IcgpAuditId = QSSHPNET.VBStrToHPStr(IcgpAuditId.PadRight(8), 8)
                        Else
                            .IcgpAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' The result comes from the shared buffer, so a later AsString call with
                        ' the same layout replaces what it holds.
                        Return sQDBIInt.AsString
                    End With
                Catch e As System.Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                End Try
            Else
                ' HP layout: each width passed here must match the SizeConst of the matching
                ' HPStruct array, or the marshalled record would have the wrong shape.
                Try
                    'NOTE THAT TO SET A STRING MEMBER IN A STRUCTURE YOU MUST COPY IT TO AN EXISTING
                    'CHARACTER ARRAY!
                    With sHPInt
                        If IcgpDiNo IsNot Nothing Then
                            ' Padding first makes short input fill the full width. For example,
                            ' "5" becomes "5 ", which is then converted to 2 characters.
                            .IcgpDiNo = QSSHPNET.VBStrToHPStr(IcgpDiNo.PadRight(2), 2)
                        Else
                            .IcgpDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If IcgpYrNo IsNot Nothing Then
                            .IcgpYrNo = QSSHPNET.VBStrToHPStr(IcgpYrNo.PadRight(2), 2)
                        Else
                            .IcgpYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If IcgpRuleId IsNot Nothing Then
                            .IcgpRuleId = QSSHPNET.VBStrToHPStr(IcgpRuleId.PadRight(8), 8)
                        Else
                            .IcgpRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If IcgpSeqNo IsNot Nothing Then
                            .IcgpSeqNo = QSSHPNET.VBStrToHPStr(IcgpSeqNo.PadRight(2), 2)
                        Else
                            .IcgpSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If IcgpRuleSubtype IsNot Nothing Then
                            .IcgpRuleSubtype = QSSHPNET.VBStrToHPStr(IcgpRuleSubtype.PadRight(2), 2)
                        Else
                            .IcgpRuleSubtype = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If IcgpAcctclass1 IsNot Nothing Then
                            .IcgpAcctclass1 = QSSHPNET.VBStrToHPStr(IcgpAcctclass1.PadRight(40), 40)
                        Else
                            .IcgpAcctclass1 = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If

                        If IcgpAcctclass2 IsNot Nothing Then
                            .IcgpAcctclass2 = QSSHPNET.VBStrToHPStr(IcgpAcctclass2.PadRight(40), 40)
                        Else
                            .IcgpAcctclass2 = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If

                        ' Packed decimal stores two digits per byte, with the sign in the last
                        ' half-byte. Seven digits plus the sign need 8 half-bytes, which fits the
                        ' 4-character IcgpPercent array.
                        .IcgpPercent = QSSHPNET.VarToCOMP3(IcgpPercent, 3, 4)

                        If IcgpRfu IsNot Nothing Then
                            .IcgpRfu = QSSHPNET.VBStrToHPStr(IcgpRfu.PadRight(50), 50)
                        Else
                            .IcgpRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If

                        ' Binary COMP storage for up to 9 digits takes a 4-byte word, which is why
                        ' the date and time arrays in HPStruct are 4 wide.
                        .IcgpAuditDate = QSSHPNET.VBDateToCOMP(IcgpAuditDate)

                        .IcgpAuditTime = QSSHPNET.VarToCOMP(IcgpAuditTime, 8, 0)

                        If IcgpAuditId IsNot Nothing Then
                            ' The audit id is cut to the 4 characters of the PIC X(04) field.
                            .IcgpAuditId = QSSHPNET.VBStrToHPStr(IcgpAuditId.PadRight(4), 4)
                        Else
                            .IcgpAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Every HPStruct array was assigned just above, so the marshaller has a
                        ' value for every fixed-size slot when it serializes.
                        Return sHPInt.AsString
                    End With
                Catch e As System.Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str in the chosen layout and returns a new record. It never changes the instance
        ''' it is called on, so callers must use the return value. Text fields come back through
        ''' HPStrToVBStr, and numbers, date and time are decoded from their layout encodings.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_IC_RULE_GRP
            Try
                ' Built through the one-string constructor so that Tag and ExtraData exist on the
                ' returned record.
                Dim retstruct As New D_IC_RULE_GRP(Nothing)

                Dim dfs As String = Trim(UCase(DataFormatString))
                If dfs = "QDBI" Then
                    ' The shared buffer is replaced by the parsed record, and every field below is
                    ' read from that copy.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The reverse of the inflate step in AsString. The 3-wide QDBI division number
                    ' is deflated to 2 characters using the same "0" fill.
                    retstruct.IcgpDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.IcgpDiNo), 2, "0", True)
                    retstruct.IcgpYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.IcgpYrNo), "XX")
                    retstruct.IcgpRuleId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpRuleId))
                    retstruct.IcgpSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpSeqNo))
                    retstruct.IcgpRuleSubtype = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpRuleSubtype))
                    retstruct.IcgpAcctclass1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpAcctclass1))
                    retstruct.IcgpAcctclass2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpAcctclass2))
                    ' Only the 4 fraction digits are passed when decoding. The value is then
                    ' converted to Double to fit the public field.
                    retstruct.IcgpPercent = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.IcgpPercent), 4))
                    retstruct.IcgpRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpRfu))
                    retstruct.IcgpAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.IcgpAuditDate))
                    ' CInt throws if the decoded time does not fit an Integer. The catch below
                    ' then reports it like any other parse failure.
                    retstruct.IcgpAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.IcgpAuditTime), 0))
                    retstruct.IcgpAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcgpAuditId))

                Else
                    ' HP layout: each char array is turned into a String and decoded. Blank
                    ' padding added by AsString is handled by HPStrToVBStr, not here.
                    sHPInt = sHPInt.FromString(str)
                    retstruct.IcgpDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpDiNo))
                    retstruct.IcgpYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpYrNo))
                    retstruct.IcgpRuleId = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpRuleId))
                    retstruct.IcgpSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpSeqNo))
                    retstruct.IcgpRuleSubtype = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpRuleSubtype))
                    retstruct.IcgpAcctclass1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpAcctclass1))
                    retstruct.IcgpAcctclass2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpAcctclass2))
                    ' The 3 and 4 digit counts must stay equal to the ones used by VarToCOMP3 in
                    ' AsString, or stored values would be rescaled when read back.
                    retstruct.IcgpPercent = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.IcgpPercent), 3, 4))
                    retstruct.IcgpRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpRfu))
                    retstruct.IcgpAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.IcgpAuditDate))
                    ' Same binary decoding as the audit date, with 0 fraction digits, then
                    ' narrowed to Integer.
                    retstruct.IcgpAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.IcgpAuditTime), 0))
                    retstruct.IcgpAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcgpAuditId))
                End If
                ' IsDirty is left at its default of False on the returned record.
                Return retstruct
            Catch e As System.Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                        e.Message.ToString & _
                        "<stacktrace>" & _
                        e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                        e.Message.ToString & _
                        "<stacktrace>" & _
                        e.StackTrace.ToString)
            End Try
        End Function

        ' It must have a constructor *** PUBLIC *** that takes one String value.

        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Delegates to AsString on this instance, with the same format selection as everywhere
            ' else in the structure.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The parsed record is boxed and returned through the interface, so callers cast it
            ' back to D_IC_RULE_GRP.
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' The order and SizeConst of these arrays define the byte layout of the HP record.
            ''' Reordering or resizing any of them shifts every later field, and changes both
            ''' GetSize and the strings written by AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend IcgpDiNo() As Char
            '05 IC-GRP-DI-NO       PIC 99.            'IN         
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend IcgpYrNo() As Char
            '05 IC-GRP-YR-NO      PIC XX.            'IN         
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend IcgpRuleId() As Char
            '05 IC-GRP-RULE-ID    PIC X(08).         'RUL
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend IcgpSeqNo() As Char
            '05 IC-GRP-SEQ-NO     PIC 99.            'SEQ        
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend IcgpRuleSubtype() As Char
            '05 FILL1             PIC XX.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend IcgpAcctclass1() As Char
            '05 IN-ACCT-CLASS-1   PIC X(40).            'AC1        
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend IcgpAcctclass2() As Char
            '05 IN-ACCT-CLASS-2   PIC X(40).            'AC2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend IcgpPercent() As Char
            '05 IC-GRP-PERCENT    PIC S999V9(4) COMP-3. 'PER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend IcgpRfu() As Char
            '05 FILL              PIC X(50).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend IcgpAuditDate() As Char
            '05 IC-GRP-AUDIT-DT   PIC 9(08) COMP.      
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend IcgpAuditTime() As Char
            '05 IC-GRP-AUDIT-TIME PIC 9(08) COMP.      
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend IcgpAuditId() As Char
            '05 IC-GRP-AUDIT-ID   PIC X(04).

            Friend Function AsString() As String
                Try
                    ' The structure size is computed once and used for the buffer, the allocation
                    ' and the copy, so all three agree.
                    Dim TotalLength As Integer = Marshal.SizeOf(Me)

                    Dim returnbytes(Marshal.SizeOf(Me) - 1) As Byte

                    ' Unmanaged memory is needed because StructureToPtr writes only to a raw
                    ' pointer. The inner Finally frees it even when marshalling throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(TotalLength)
                    Try
                        ' Flattens each fixed-size char array into its SizeConst slot, one after
                        ' another, in declaration order.
                        Marshal.StructureToPtr(Me, ptr, True)

                        Marshal.Copy(ptr, returnbytes, 0, TotalLength)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The raw bytes are handed to ByteArrayToString, so how each byte maps to a
                    ' character is decided there.
                    Return ByteArrayToString(returnbytes)

                Catch e As System.Exception
                    ' Failures here surface as an ApplicationException from the internal AsString.
                    ' The public AsString then catches that and wraps it again, so callers see a
                    ' doubly wrapped message.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_GRP.  message>" & _
                            e.Message.ToString & _
                            "<stacktrace>" & _
                            e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
