' Converts requirement records between .NET fields and fixed-width character strings.
' D_REQ_RULE_DET's nested QDBIStruct turns itself into a flat string of one character per
' marshalled byte, and parses such a string back. D_REQ_USER_GROUP copies its public fields,
' space-padded to fixed widths, into one of two shared layout structures, then returns that
' structure's string form. The format text picks the layout: trimmed and upper-cased "QDBI" picks
' QDBI, and anything else picks HP. GetSize reports the marshalled size of the same chosen layout.
' Every failure is shown in a message box and rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_REQ_RULE_DET

        ''' <summary>
        ''' Fixed-width record layout: each field is a Char array marshalled in place, with its
        ''' SizeConst width, in declaration order. The widths 3+12+2+6+2+30+30+8+8+8 give a 109-char
        ''' record, and resizing or reordering a field shifts every later offset in the string form.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RqrdDiRule() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend RqrdRule() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqrdSeq() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend RqrdVariable() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqrdOperator() As Char

            ''' <summary>
            ''' Zero-based char offsets: RqrdLoValue spans 25 to 54 and RqrdHiValue spans 55 to 84,
            ''' after 25 chars of leading fields. The three audit fields then take 85 to 108.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend RqrdLoValue() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend RqrdHiValue() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrdAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrdAuditTime() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrdAuditId() As Char

            ''' <summary>
            ''' Serializes by marshalling Me into a temporary unmanaged block exactly SizeOf(Me)
            ''' bytes long. It copies those bytes into a managed array of the same size, then maps
            ''' each byte to one char. The Finally block frees the block even when StructureToPtr or
            ''' Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim arrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(arrSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, arrSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' byteArray is never Nothing here, so the result has exactly one char per byte
                    ' of the marshalled record.
                    Return ByteArrayToString(byteArray)
                Catch E As Exception
                    ' Every handler in this file follows this pattern. The message names the
                    ' method and structure and is shown in a modal MsgBox, then rethrown as
                    ' ApplicationException. Callers therefore catch ApplicationException rather
                    ' than the original exception type, whose text survives only inside the
                    ' message.
                    Dim errstr As String = "Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record string into a new QDBIStruct; Me supplies only the size and runtime
            ''' type and is left unchanged. Only the first SizeOf(Me) bytes are read, so longer
            ''' input is cut off. For example, "ABC" yields RqrdDiRule = A,B,C and every other field
            ''' all spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim arrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads SizeOf(Me) bytes whatever the string length, so str
                    ' is padded with spaces to at least one full record. StringToHGlobalAnsi adds
                    ' only a terminator, not padding.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(arrSize))
                    ' PtrToStructure copies the unmanaged bytes into fresh managed Char arrays, so
                    ' the returned value no longer depends on ptr, and ptr can be freed right
                    ' after.
                    Dim retstruct As QDBIStruct = CType(
                        System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retstruct
                Catch E As Exception
                    Dim errstr As String = "Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try
            End Function

            ''' <summary>
            ''' Appends Chr of each byte in order, so bytes 65,66,32 become "AB ". A Nothing array
            ''' does not throw; it gives a string of spaces whose length is SizeOf(sQDBIInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    Dim returnValue As New System.Text.StringBuilder
                    For Each oneByte As Byte In byteArray
                        returnValue.Append(Chr(oneByte))
                    Next

                    Return returnValue.ToString()
                Catch E As Exception
                    Dim errstr As String = "Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is UTF-16 little-endian at two bytes per char,
            ''' so "AB" gives 65,0,66,0. This is not the one-byte-per-char form that AsString and
            ''' FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch E As Exception
                    Dim errstr As String = "Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try
            End Function
        End Structure

    End Structure

    '// the masterfile spec for this requirements by user+group masterfile is found at:
    '// <placeholder for your dc>\Docs\SPECS\TELTANOR_MF_SPEC_DESIGNS.xlsx  workbook>D-REQ  worksheet>D-REQ-USER+GROUP
    Partial Public Structure D_REQ_USER_GROUP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The default structure constructor leaves Tag and ExtraData as Nothing; only New(dummy)
        ''' creates them. Code reading ExtraData from a default-constructed record must therefore
        ''' expect Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Marks an object as having pending updates.  Also used for 
        ''' marking an object as a candidate for deletion, or to mark
        ''' historical data no longer being used but kept on file.
        ''' </summary>
        Public IsDirty As Boolean

        '// Masterfile specific fields
        Public RqugDiUser As String
        Public RqugUser As String
        ''' <summary>
        ''' RqugDiGroup and RqugGrpQDiNo are written only by the HP branch of AsString; the QDBI
        ''' branch does not assign them.
        ''' </summary>
        Public RqugDiGroup As String
        Public RqugGroup As String
        Public RqugSeq As String
        Public RqugPrimary As String
        Public RqugPrimaryRfu As String
        Public RqugGrpQDiNo As String
        Public RqugGrpQueue As String
        Public RqugImpliedQueue As String
        Public RqugImpliedQRfu As String
        Public RqugChangeReq As String
        Public RqugDeleteReq As String
        Public RqugFlagsRfu As String
        Public RqugRfu As String


        '// Common to all views auditing informations
        Public RqugAuditDate As Date
        ''' <summary>
        ''' Audit time is held as a number, not a string, and AsString passes it with width 8 to the
        ''' numeric converters.
        ''' </summary>
        Public RqugAuditTime As Int32
        Public RqugAuditId As String

        ''' <summary>
        ''' Shared layout instances used by GetSize and AsString. AsString fills their fields in
        ''' place before serializing, so every call on every D_REQ_USER_GROUP value writes to these
        ''' same two structures. A field that a branch does not assign keeps whatever an earlier
        ''' call stored in it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        '// DO NOT DELETE the parameter thing.  It is there to resolve overloading rules for the
        '// two string constructor [default and QDBI style] and this one MUST BE A STRING!
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        '// this returns the maximum data size for this structure with no views
        Public Shared Function GetSize(DataFormatString As String) As Int32

            ' Like AsString, this trims and upper-cases before comparing, so " qdbi " gets the
            ' QDBI size, while Nothing gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    ' The size comes from marshalling the shared instance, so it depends only on
                    ' the layout's declared widths, not on any field values.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch E As Exception
                    Dim errstr As String = "Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try

            Else

                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch E As Exception
                    Dim errstr As String = "Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try

            End If

        End Function


#Region " Conversion Stuff  UTILITY FUNCTIONS ONLY "

        ''' <summary>
        ''' Builds the fixed-width record for the chosen layout. Each string field is right-padded
        ''' with spaces to its width, and Nothing becomes that many spaces. The padded value goes
        ''' through a QSSHPNET converter into the shared structure, and that structure's string form
        ''' is returned. PadRight never shortens, so a value longer than its width reaches the
        ''' converter at full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            Dim retstr As String
            ' Any value other than QDBI after normalizing, including a misspelled format name,
            ' takes the HP branch rather than failing.
            Dim mydatafmt As String = Trim(UCase(DataFormatString))

            If mydatafmt = "QDBI" Then
                '// This code is generally not implemented - it is not as
                '// useful as the M/9 fixed length data returned in ascii string

                Try
                    With sQDBIInt
                        ' DiUser differs between layouts. Here it is 3 wide and goes through
                        ' InflateString with "0", while the HP branch uses a width of 2 and
                        ' VBStrToHPStr. A Nothing DiUser is sent here as three spaces.
                        If Me.RqugDiUser IsNot Nothing Then .RqugDiUser = QSSHPNET.InflateString(Me.RqugDiUser.PadRight(3), 3, "0") Else .RqugDiUser = QSSHPNET.InflateString(Space(3), 3, "0")
                        ' The padded string widths in this branch total
                        ' 3+16+12+2+1+1+12+1+1+1+1+8+50+8 = 117 chars, excluding the audit date
                        ' and time.
                        If Me.RqugUser IsNot Nothing Then .RqugUser = QSSHPNET.VBStrToHPStr(Me.RqugUser.PadRight(16), 16) Else .RqugUser = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        If Me.RqugGroup IsNot Nothing Then .RqugGroup = QSSHPNET.VBStrToHPStr(Me.RqugGroup.PadRight(12), 12) Else .RqugGroup = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If Me.RqugSeq IsNot Nothing Then .RqugSeq = QSSHPNET.VBStrToHPStr(Me.RqugSeq.PadRight(2), 2) Else .RqugSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.RqugPrimary IsNot Nothing Then .RqugPrimary = QSSHPNET.VBStrToHPStr(Me.RqugPrimary.PadRight(1), 1) Else .RqugPrimary = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugPrimaryRfu IsNot Nothing Then .RqugPrimaryRfu = QSSHPNET.VBStrToHPStr(Me.RqugPrimaryRfu.PadRight(1), 1) Else .RqugPrimaryRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugGrpQueue IsNot Nothing Then .RqugGrpQueue = QSSHPNET.VBStrToHPStr(Me.RqugGrpQueue.PadRight(12), 12) Else .RqugGrpQueue = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If Me.RqugImpliedQueue IsNot Nothing Then .RqugImpliedQueue = QSSHPNET.VBStrToHPStr(Me.RqugImpliedQueue.PadRight(1), 1) Else .RqugImpliedQueue = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugImpliedQRfu IsNot Nothing Then .RqugImpliedQRfu = QSSHPNET.VBStrToHPStr(Me.RqugImpliedQRfu.PadRight(1), 1) Else .RqugImpliedQRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugChangeReq IsNot Nothing Then .RqugChangeReq = QSSHPNET.VBStrToHPStr(Me.RqugChangeReq.PadRight(1), 1) Else .RqugChangeReq = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugDeleteReq IsNot Nothing Then .RqugDeleteReq = QSSHPNET.VBStrToHPStr(Me.RqugDeleteReq.PadRight(1), 1) Else .RqugDeleteReq = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugFlagsRfu IsNot Nothing Then .RqugFlagsRfu = QSSHPNET.VBStrToHPStr(Me.RqugFlagsRfu.PadRight(8), 8) Else .RqugFlagsRfu = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Me.RqugRfu IsNot Nothing Then .RqugRfu = QSSHPNET.VBStrToHPStr(Me.RqugRfu.PadRight(50), 50) Else .RqugRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        ' Date and time go through the HPUnsignedNum converters here but through
                        ' the COMP converters in the HP branch, so the two layouts encode these
                        ' fields differently.
                        .RqugAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.RqugAuditDate)
                        .RqugAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.RqugAuditTime, 8)
                        ' AuditId is 8 wide in this layout but only 4 in the HP layout, so "AB" is
                        ' sent here as "AB" followed by six spaces.
                        If Me.RqugAuditId IsNot Nothing Then .RqugAuditId = QSSHPNET.VBStrToHPStr(Me.RqugAuditId.PadRight(8), 8) Else .RqugAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)

                    End With

                    ' retstr is set only on success. Any failure above leaves through Throw, so
                    ' the final Return never sees it unassigned.
                    retstr = sQDBIInt.AsString()
                Catch E As Exception
                    Dim errstr As String = "Error in public AsString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try

            Else

                Try
                    With sHPInt
                        ' HP layout: its padded string widths total
                        ' 2+16+2+12+2+1+1+2+12+1+1+1+1+8+50+4 = 116 chars, excluding the audit
                        ' date and time.
                        If Me.RqugDiUser IsNot Nothing Then .RqugDiUser = QSSHPNET.VBStrToHPStr(Me.RqugDiUser.PadRight(2), 2) Else .RqugDiUser = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.RqugUser IsNot Nothing Then .RqugUser = QSSHPNET.VBStrToHPStr(Me.RqugUser.PadRight(16), 16) Else .RqugUser = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        If Me.RqugDiGroup IsNot Nothing Then .RqugDiGroup = QSSHPNET.VBStrToHPStr(Me.RqugDiGroup.PadRight(2), 2) Else .RqugDiGroup = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.RqugGroup IsNot Nothing Then .RqugGroup = QSSHPNET.VBStrToHPStr(Me.RqugGroup.PadRight(12), 12) Else .RqugGroup = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        ' Example: a RqugSeq of "7" is sent as "7 " (two chars), and Nothing is
                        ' sent as two spaces.
                        If Me.RqugSeq IsNot Nothing Then .RqugSeq = QSSHPNET.VBStrToHPStr(Me.RqugSeq.PadRight(2), 2) Else .RqugSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.RqugPrimary IsNot Nothing Then .RqugPrimary = QSSHPNET.VBStrToHPStr(Me.RqugPrimary.PadRight(1), 1) Else .RqugPrimary = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugPrimaryRfu IsNot Nothing Then .RqugPrimaryRfu = QSSHPNET.VBStrToHPStr(Me.RqugPrimaryRfu.PadRight(1), 1) Else .RqugPrimaryRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugGrpQDiNo IsNot Nothing Then .RqugGrpQDiNo = QSSHPNET.VBStrToHPStr(Me.RqugGrpQDiNo.PadRight(2), 2) Else .RqugGrpQDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.RqugGrpQueue IsNot Nothing Then .RqugGrpQueue = QSSHPNET.VBStrToHPStr(Me.RqugGrpQueue.PadRight(12), 12) Else .RqugGrpQueue = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If Me.RqugImpliedQueue IsNot Nothing Then .RqugImpliedQueue = QSSHPNET.VBStrToHPStr(Me.RqugImpliedQueue.PadRight(1), 1) Else .RqugImpliedQueue = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugImpliedQRfu IsNot Nothing Then .RqugImpliedQRfu = QSSHPNET.VBStrToHPStr(Me.RqugImpliedQRfu.PadRight(1), 1) Else .RqugImpliedQRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugChangeReq IsNot Nothing Then .RqugChangeReq = QSSHPNET.VBStrToHPStr(Me.RqugChangeReq.PadRight(1), 1) Else .RqugChangeReq = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugDeleteReq IsNot Nothing Then .RqugDeleteReq = QSSHPNET.VBStrToHPStr(Me.RqugDeleteReq.PadRight(1), 1) Else .RqugDeleteReq = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.RqugFlagsRfu IsNot Nothing Then .RqugFlagsRfu = QSSHPNET.VBStrToHPStr(Me.RqugFlagsRfu.PadRight(8), 8) Else .RqugFlagsRfu = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Me.RqugRfu IsNot Nothing Then .RqugRfu = QSSHPNET.VBStrToHPStr(Me.RqugRfu.PadRight(50), 50) Else .RqugRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        .RqugAuditDate = QSSHPNET.VBDateToCOMP(Me.RqugAuditDate)
                        .RqugAuditTime = QSSHPNET.VarToCOMP(Me.RqugAuditTime, 8)
                        ' Only 4 chars of padding here, so an 8-char AuditId reaches the converter
                        ' longer than this layout's width.
                        If Me.RqugAuditId IsNot Nothing Then .RqugAuditId = QSSHPNET.VBStrToHPStr(Me.RqugAuditId.PadRight(4), 4) Else .RqugAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)

                    End With

                    ' The result is the string form of the shared HP structure just filled.
                    ' Another call made before this line runs would change what it serializes.
                    retstr = sHPInt.AsString
                Catch E As Exception
                    Dim errstr As String = "Error in public AsString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" + _
                        E.Message.ToString() + "<stacktrace>" + E.StackTrace.ToString()
                    MsgBox(errstr)
                    Throw New ApplicationException(errstr)
                End Try

            End If

            Return retstr

        End Function

#End Region

    End Structure

End Class
