' Converts personnel records between .NET field values and fixed-width text records that hold one
' character per byte. The nested QDBIStruct lays its fields out as fixed-length ANSI character
' arrays and turns the whole layout into a string and back by marshaling through unmanaged memory.
' D_PERS_SC_MAP keeps a record as ordinary fields. Its AsString pads and converts them through
' QSSHPNET helpers into one of two shared layout buffers, chosen by the format name ("QDBI" or
' anything else), then returns that buffer's string, and FromString runs the same path in reverse
' into a fresh value. Each failure shows a message box and is then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class RETSYS

#Region "Structures"
#Region "D_PERS_RATES_GRP"
    Partial Public Structure D_PERS_RATES_GRP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Each field is a Char array marshaled in place with its SizeConst. Under VB's default
        ''' sequential layout and ANSI character set, each char takes one byte, so the layout is 261
        ''' bytes wide: 3+2+4+2, six 8-byte rates, three 2-byte types, three 8-byte amounts, 36,
        ''' then 16+32+48+24. Field order fixes each offset, so inserting or resizing a field shifts
        ''' every later field in the record text.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DprgDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DprgGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DprgRateId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DprgRateIdType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgBeginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgEeDeduct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgEeMin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgEeMinFactor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgSurvBenRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DprgMaxRateType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DprgMaxRateType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DprgMaxRateType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgMaxAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgMaxAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgMaxAmount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend DprgRfuX36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRevLimitRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRevLimitRedRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuRates_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuRates_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuRates_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuRates_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuAmounts_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuAmounts_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuAmounts_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuAmounts_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuAmounts_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgRfuAmounts_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DprgAuditTime() As Char
            ''' <summary>
            ''' Produces a string exactly Marshal.SizeOf(Me) characters long, one per byte of the
            ''' marshaled image, which makes it the inverse of FromString for the same layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(nSize)
                    Try
                        ' StructureToPtr writes each array's ANSI bytes at its offset in the
                        ' freshly allocated block. The Finally releases that block even when
                        ' marshaling or copying throws.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, nSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' MsgBox blocks until the user closes it, and only then is the error rethrown.
                    ' The original exception survives only as text in the new message and is not
                    ' attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged, so callers must assign the result,
            ''' as D_PERS_SC_MAP.FromString does. Only nSize bytes are read, so characters past the
            ''' layout width are ignored, and a Nothing str is passed on without padding.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    ' The text is converted back to ANSI bytes, one per character, and
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes from it, so a shorter str is
                    ' first padded with spaces to the width of this layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    ' PtrToStructure copies each fixed-width slice into a new Char array. For
                    ' example, bytes 0–2 become DprgDiNo, bytes 3–4 become DprgGroup and bytes 5–8
                    ' become DprgRateId.
                    Dim ss As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = ss
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A Nothing array yields a string of spaces as wide as the shared sQDBIInt layout.
            ''' Otherwise each byte becomes one Chr character: values 0–127 keep their code, and
            ''' higher values map through the system ANSI code page, matching StringToHGlobalAnsi on
            ''' the way back.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim nSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Strings.Space(1)), nSize)
                    Else
                        Dim tmpStr As String = ""
                        For Each b As Byte In byteArray
                            tmpStr = tmpStr + Chr(b).ToString
                        Next
                        ByteArrayToString = tmpStr
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UnicodeEncoding (UTF-16), which gives two bytes per character, so "AB"
            ''' becomes four bytes. This differs from the one-byte-per-character path that AsString
            ''' and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding = New Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES_GRP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


#End Region
#Region "D_PERS_SC_MAP"
    Partial Public Structure D_PERS_SC_MAP
        Implements IMasterfileRetriever

#Region "Declarations"
        ''' <summary>
        ''' Tag and ExtraData are never written to or read from a record. Only the constructor
        ''' creates them; they are otherwise left to callers.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#End Region
#Region "Constructors"
        ''' <summary>
        ''' A VB Structure cannot declare a parameterless Sub New, so this parameter only makes an
        ''' initializing constructor possible. Its value is never read, and FromString passes
        ''' Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            ' A structure made with plain New leaves Tag and ExtraData Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region
#Region "Constants"
        ''' <summary>
        ''' IsDirty is not part of either record layout. Values built by FromString start with it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Each string field is written padded to its width in the chosen layout, and a Nothing
        ''' value is written as spaces of that width.
        ''' </summary>
        Public PscmDiNo As String
        Public PscmDmkDiNo As String
        Public PscmDmkMapType As String
        Public PscmDmvkDiNo As String
        Public PscmDmvkMapType As String
        Public PscmDmvkMapValue As String
        Public PscmRepType As String
        Public PscmAuditId As String
        ''' <summary>
        ''' The audit date and time are stored as numbers in both layouts, converted by different
        ''' QSSHPNET helpers per format.
        ''' </summary>
        Public PscmAuditDate As Date
        Public PscmAuditTime As Integer
        ''' <summary>
        ''' There is one buffer per layout, shared by every D_PERS_SC_MAP value. Each AsString or
        ''' FromString call overwrites the buffer it uses, so any buffer field a branch does not
        ''' assign keeps whatever the previous call left there.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region
#Region "Methods"
        ''' <summary>
        ''' Returns the record width for a format by the same rule AsString and FromString use:
        ''' "QDBI" selects the QDBI layout, and every other value selects the HP layout. Callers can
        ''' therefore size a read before calling FromString.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This test trims and upper-cases first, like AsString and FromString, so "qdbi" or
            ' " QDBI" returns the QDBI size here too.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Every other
            ' value, including an empty string, falls to Case Else and the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' In QDBI the DiNo field is 3 wide: the value is padded to 3 and
                            ' passed through InflateString with filler "0". The HP branch writes
                            ' it 2 wide, and FromString deflates it back to 2.
                            If PscmDiNo IsNot Nothing Then .PscmDiNo = QSSHPNET.InflateString(Me.PscmDiNo.PadRight(3), 3, "0", False).ToCharArray Else .PscmDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            ' This branch assigns only DiNo, DmkMapType, DmvkMapValue, RepType,
                            ' AuditId and the audit date and time. PscmDmkDiNo, PscmDmvkDiNo and
                            ' PscmDmvkMapType are not written here, and AuditId is 8 wide here
                            ' against 4 in the HP layout.
                            If PscmDmkMapType IsNot Nothing Then .PscmDmkMapType = QSSHPNET.VBStrToHPStr(Me.PscmDmkMapType.PadRight(4), 4).ToCharArray Else .PscmDmkMapType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PscmDmvkMapValue IsNot Nothing Then .PscmDmvkMapValue = QSSHPNET.VBStrToHPStr(Me.PscmDmvkMapValue.PadRight(8), 8).ToCharArray Else .PscmDmvkMapValue = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If PscmRepType IsNot Nothing Then .PscmRepType = QSSHPNET.VBStrToHPStr(Me.PscmRepType.PadRight(4), 4).ToCharArray Else .PscmRepType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PscmAuditId IsNot Nothing Then .PscmAuditId = QSSHPNET.VBStrToHPStr(Me.PscmAuditId.PadRight(8), 8).ToCharArray Else .PscmAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Date and time use the unsigned-number helpers in this layout and the
                            ' COMP helpers in the HP layout. The time is passed with arguments 8
                            ' and 0.
                            .PscmAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PscmAuditDate).ToCharArray
                            .PscmAuditTime = QSSHPNET.VarToHPUnsignedNum(PscmAuditTime, 8, 0).ToCharArray
                        End With
                        ' The buffer just filled is marshaled as a whole, so the returned string
                        ' is always the full QDBI width.
                        AsString = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' In the HP layout, each string is padded to its width (2, 2, 4, 2, 4, 8,
                        ' 4, 4 in field order) before VBStrToHPStr. For example, a Nothing
                        ' PscmDmvkMapValue becomes 8 spaces.
                        With sHPInt
                            If PscmDiNo IsNot Nothing Then .PscmDiNo = QSSHPNET.VBStrToHPStr(Me.PscmDiNo.PadRight(2), 2).ToCharArray Else .PscmDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If PscmDmkDiNo IsNot Nothing Then .PscmDmkDiNo = QSSHPNET.VBStrToHPStr(Me.PscmDmkDiNo.PadRight(2), 2).ToCharArray Else .PscmDmkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If PscmDmkMapType IsNot Nothing Then .PscmDmkMapType = QSSHPNET.VBStrToHPStr(Me.PscmDmkMapType.PadRight(4), 4).ToCharArray Else .PscmDmkMapType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PscmDmvkDiNo IsNot Nothing Then .PscmDmvkDiNo = QSSHPNET.VBStrToHPStr(Me.PscmDmvkDiNo.PadRight(2), 2).ToCharArray Else .PscmDmvkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If PscmDmvkMapType IsNot Nothing Then .PscmDmvkMapType = QSSHPNET.VBStrToHPStr(Me.PscmDmvkMapType.PadRight(4), 4).ToCharArray Else .PscmDmvkMapType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PscmDmvkMapValue IsNot Nothing Then .PscmDmvkMapValue = QSSHPNET.VBStrToHPStr(Me.PscmDmvkMapValue.PadRight(8), 8).ToCharArray Else .PscmDmvkMapValue = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If PscmRepType IsNot Nothing Then .PscmRepType = QSSHPNET.VBStrToHPStr(Me.PscmRepType.PadRight(4), 4).ToCharArray Else .PscmRepType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PscmAuditId IsNot Nothing Then .PscmAuditId = QSSHPNET.VBStrToHPStr(Me.PscmAuditId.PadRight(4), 4).ToCharArray Else .PscmAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            .PscmAuditDate = QSSHPNET.VBDateToCOMP(PscmAuditDate).ToCharArray
                            .PscmAuditTime = QSSHPNET.VarToCOMP(PscmAuditTime, 8, 0).ToCharArray
                        End With
                        AsString = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Decodes str with the layout picked by DataFormatString into the matching shared buffer,
        ''' then copies it into a new value. Me's fields are not read, and the value is built with
        ''' the dummy constructor so that Tag and ExtraData are fresh.
        ''' </summary>
        Public Function FromString(ByVal str As String, DataFormatString As String) As D_PERS_SC_MAP
            Try
                Dim newD_PERS_SC_MAP As New D_PERS_SC_MAP(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The nested FromString returns a new layout value rather than filling the
                        ' buffer, so the result is stored back into the shared field before its
                        ' arrays are read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character QDBI DiNo is deflated to 2 with filler "0". The same
                        ' source field also fills PscmDmkDiNo and PscmDmvkDiNo, and the DmkMapType
                        ' field also fills PscmDmvkMapType, so those three come back as copies.
                        newD_PERS_SC_MAP.PscmDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PscmDiNo), 2, "0", True)
                        newD_PERS_SC_MAP.PscmDmkDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PscmDiNo), 2, "0", True)
                        newD_PERS_SC_MAP.PscmDmkMapType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscmDmkMapType))
                        newD_PERS_SC_MAP.PscmDmvkDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PscmDiNo), 2, "0", True)
                        newD_PERS_SC_MAP.PscmDmvkMapType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscmDmkMapType))
                        newD_PERS_SC_MAP.PscmDmvkMapValue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscmDmvkMapValue))
                        newD_PERS_SC_MAP.PscmRepType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscmRepType))
                        newD_PERS_SC_MAP.PscmAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscmAuditId))
                        ' The audit date and time are read with the unsigned-number converters,
                        ' mirroring the helpers used when writing the QDBI layout.
                        newD_PERS_SC_MAP.PscmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PscmAuditDate))
                        newD_PERS_SC_MAP.PscmAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PscmAuditTime), 0)
                    Case Else
                        ' In the HP layout, each property is read from its own slice of the record
                        ' with the matching reverse helper.
                        sHPInt = sHPInt.FromString(str)
                        newD_PERS_SC_MAP.PscmDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmDiNo))
                        newD_PERS_SC_MAP.PscmDmkDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmDmkDiNo))
                        newD_PERS_SC_MAP.PscmDmkMapType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmDmkMapType))
                        newD_PERS_SC_MAP.PscmDmvkDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmDmvkDiNo))
                        newD_PERS_SC_MAP.PscmDmvkMapType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmDmvkMapType))
                        newD_PERS_SC_MAP.PscmDmvkMapValue = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmDmvkMapValue))
                        newD_PERS_SC_MAP.PscmRepType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmRepType))
                        newD_PERS_SC_MAP.PscmAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PscmAuditId))
                        newD_PERS_SC_MAP.PscmAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PscmAuditDate))
                        newD_PERS_SC_MAP.PscmAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PscmAuditTime), 0)
                End Select
                Return newD_PERS_SC_MAP
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_SC_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored and Me is serialized instead. To serialize another record,
        ''' call that record's own AsString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is a new D_PERS_SC_MAP boxed as IMasterfileRetriever, and Me is left
        ''' unchanged. Edits made through the interface affect that boxed copy only.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

    End Structure


#End Region
#End Region
End Class
