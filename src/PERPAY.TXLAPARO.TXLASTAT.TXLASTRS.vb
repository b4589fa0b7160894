' Converts records made of two dates, an audit id, a comment and two rates between a managed
' structure and a fixed-width character string in one of two layouts. The format name picks the
' layout: "QDBI" in any case, after trimming, picks the QDBI layout, and any other text picks the
' MPE layout. TXLASTAT's AsString runs each field through a QSSHPNET converter into a Shared
' layout structure, which marshals itself to unmanaged memory and maps each byte to one character.
' FromString does the reverse, padding the input, marshaling it into that Shared structure and
' decoding each fixed-width field into a new TXLASTAT. ObjectToString and StringToObject expose
' this pair through IMasterfileRetriever, and GetSize reports a layout's width through
' Marshal.SizeOf.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

#Region "TXLAPARO - ANNUAL VALUES"

    Partial Public Structure TXLAPARO
        Implements IMasterfileRetriever

        ' HP internal format - MANUALLY COALESCED with QDBI format.  ADD THESE
        ' LINES OF DOCUMENTATION WHENEVER QSSHPMFR IS USED : 'Implements TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Encodes with UTF-16 (UnicodeEncoding), so each character becomes two bytes and "AB"
            ''' gives four; this differs from the one-character-per-byte mapping used by the
            ''' ByteArrayToString helpers.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                '-- HP2.0

                Try

                    Return (New Text.UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    ' The error is shown in a message box first and then rethrown as an
                    ' ApplicationException with the same text, so callers still receive the
                    ' failure after the box is dismissed.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLAPARO.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLAPARO.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

        End Structure     ' QDBI FORMAT

    End Structure

#End Region

#Region "TXLASTAT - STATE TAX TABLE"

    Public Structure TXLASTAT
        Implements IMasterfileRetriever

        ' HP internal format - MANUALLY COALESCED with QDBI format.  ADD THESE
        ' LINES OF DOCUMENTATION WHENEVER QSSHPMFR IS USED : 'Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of the record: AsString never writes them, and
        ''' FromString's result gets a fresh Tag and ExtraData from the constructor, with IsDirty
        ''' left False.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These six fields are the whole record; AsString and FromString convert each of them in
        ''' this same order in both layouts.
        ''' </summary>
        Public TxlastatEffDate As Date
        Public TxlastatAuditDate As Date
        Public TxlastatAuditId As String
        Public TxlastatComment As String
        Public TxlastatEeRate As Double
        Public TxlastatErRate As Double

        ''' <summary>
        ''' One scratch instance per layout, shared by every TXLASTAT; each AsString or FromString
        ''' call overwrites it. GetSize and ByteArrayToString also read it to get the layout width.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is never read. This constructor is what creates Tag and ExtraData; a
        ''' TXLASTAT declared without it leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' As in AsString and FromString, this check trims and upper-cases the format
            ' name. So "QDBI" or "qdbi" gives the QDBI size (62); any other text gives
            ' the MPE size (46).
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf measures the unmanaged layout built from the MarshalAs sizes, one
                    ' byte per Char under the default ANSI marshaling: 8+8+8+30+4+4 = 62.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The same rule gives the MPE width: 4+4+4+30+2+2 = 46.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Builds the string by filling the Shared layout structure for the chosen format and then
        ''' calling that structure's own AsString. The result is 62 characters for QDBI and 46 for
        ''' any other format text.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' This normalization matches GetSize and FromString, so a string produced here for "
            ' qdbi " is read back by FromString with the same layout.
            Dim strFormat As String = Trim(UCase(DataFormatString))

            If strFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        .TxlastatEffDate = QSSHPNET.VBDateToHPUnsignedNum(TxlastatEffDate)
                        .TxlastatAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TxlastatAuditDate)
                        If TxlastatAuditId IsNot Nothing Then
                            ' The value is padded to the field width before conversion: an audit
                            ' id of "AB" becomes "AB" followed by six spaces here, and a Nothing
                            ' id becomes eight spaces.
                            .TxlastatAuditId = QSSHPNET.VBStrToHPStr(TxlastatAuditId.PadRight(8), 8)
                        Else
                            .TxlastatAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If TxlastatComment IsNot Nothing Then
                            .TxlastatComment = QSSHPNET.VBStrToHPStr(TxlastatComment.PadRight(30), 30)
                        Else
                            .TxlastatComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The 0 and 4 passed here line up with the 4 that FromString passes to
                        ' HPUnsignedNumToVar when decoding the same field.
                        .TxlastatEeRate = QSSHPNET.VarToHPUnsignedNum(TxlastatEeRate, 0, 4)
                        .TxlastatErRate = QSSHPNET.VarToHPUnsignedNum(TxlastatErRate, 0, 4)
                    End With
                    ' Marshals the structure just filled above, so the fields of this instance
                    ' reach the string only through the Shared sQDBIInt.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' In the MPE layout the dates, audit id and rates use the COMP converters
                        ' and narrower fields: 4, 4, 4 and 2 characters, against 8, 8, 8 and 4 for
                        ' QDBI. The comment is 30 characters in both layouts.
                        .TxlastatEffDate = QSSHPNET.VBDateToCOMP(TxlastatEffDate)
                        .TxlastatAuditDate = QSSHPNET.VBDateToCOMP(TxlastatAuditDate)
                        If TxlastatAuditId IsNot Nothing Then
                            ' The audit id is padded to 4 here rather than 8, so "AB" becomes "AB"
                            ' followed by two spaces.
                            .TxlastatAuditId = QSSHPNET.VBStrToHPStr(TxlastatAuditId.PadRight(4), 4)
                        Else
                            .TxlastatAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If TxlastatComment IsNot Nothing Then
                            .TxlastatComment = QSSHPNET.VBStrToHPStr(TxlastatComment.PadRight(30), 30)
                        Else
                            .TxlastatComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        .TxlastatEeRate = QSSHPNET.VarToCOMP(TxlastatEeRate, 0, 4)
                        .TxlastatErRate = QSSHPNET.VarToCOMP(TxlastatErRate, 0, 4)
                    End With
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Works on a new TXLASTAT rather than on this instance, so the caller's own fields are
        ''' left unchanged and only the returned copy holds the decoded values.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXLASTAT

            Try

                ' Calling the constructor gives the result its own Tag and ExtraData instead of
                ' Nothing.
                Dim x As New TXLASTAT(Nothing)
                Dim strFormat As String = Trim(UCase(DataFormatString))

                If strFormat = "QDBI" Then
                    ' The parsed layout is stored back into the Shared structure before its fields
                    ' are read. New String then turns each fixed-width Char array into text for
                    ' the QSSHPNET decoder.
                    sQDBIInt = sQDBIInt.FromString(str)
                    x.TxlastatEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxlastatEffDate))
                    x.TxlastatAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxlastatAuditDate))
                    x.TxlastatAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxlastatAuditId))
                    x.TxlastatComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxlastatComment))
                    ' CDbl converts the decoder's result to the Double field; the 4 matches the
                    ' value passed to VarToHPUnsignedNum in AsString.
                    x.TxlastatEeRate = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxlastatEeRate), 4))
                    x.TxlastatErRate = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxlastatErRate), 4))
                Else
                    sHPInt = sHPInt.FromString(str)
                    ' The MPE branch mirrors the QDBI branch, using the COMP decoders on the
                    ' 4-character dates and 2-character rates.
                    x.TxlastatEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxlastatEffDate))
                    x.TxlastatAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxlastatAuditDate))
                    x.TxlastatAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxlastatAuditId))
                    x.TxlastatComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxlastatComment))
                    x.TxlastatEeRate = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.TxlastatEeRate), 4))
                    x.TxlastatErRate = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.TxlastatErRate), 4))
                End If

                Return x

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read; the result is always built from this instance's own
        ''' fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The TXLASTAT that FromString returns is boxed to satisfy the interface's return
            ' type.
            Return FromString(str, DataFormatString)
        End Function


#Region "HP STRUCTURE - MPE 30"

        ''' <summary>
        ''' The MPE record layout. Field order is byte order: EffDate at bytes 0-3, AuditDate at
        ''' 4-7, AuditId at 8-11, Comment at 12-41, EeRate at 42-43 and ErRate at 44-45, 46 bytes in
        ''' all.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlastatEffDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlastatAuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlastatAuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TxlastatComment As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxlastatEeRate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxlastatErRate As Char()


            ''' <summary>
            ''' Marshals Me into an unmanaged buffer, copies that buffer into a byte array of the
            ''' same size and maps each byte to one character. The returned string therefore has
            ''' exactly as many characters as the layout has bytes.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim intSize As Int32 = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuff As IntPtr = Marshal.AllocHGlobal(intSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrBuff, True)
                        Marshal.Copy(ptrBuff, b, 0, intSize)
                    Finally
                        ' The Finally frees the buffer even when StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptrBuff)
                    End Try

                    Return ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim intSize As Int32 = Marshal.SizeOf(Me)
                    ' Padding with spaces makes the ANSI buffer at least intSize bytes long before
                    ' PtrToStructure reads intSize bytes. For example, a 10-character input
                    ' becomes 46, while a longer input is not cut and its extra bytes are ignored.
                    ' A Nothing input is passed through unpadded, and the If below substitutes an
                    ' empty HPStruct when PtrToStructure gives Nothing.
                    Dim ptrStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim x As Object = Marshal.PtrToStructure(ptrStr, Me.GetType())
                    Dim y As HPStruct = If(x Is Nothing, New HPStruct, DirectCast(x, HPStruct))
                    ' PtrToStructure has already copied the bytes into managed Char arrays, so
                    ' freeing the unmanaged buffer here does not affect y.
                    Marshal.FreeHGlobal(ptrStr)
                    Return y

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim intSize As Int32 = Marshal.SizeOf(sHPInt)
                    ' For a Nothing array, returns a string of spaces as wide as the layout (46)
                    ' instead of an empty string.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), intSize)
                    Dim sb As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte value to a single character, which keeps the output
                        ' length equal to the byte count.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Like the TXLAPARO helper, this produces two UTF-16 bytes per character, so its
            ''' output is twice the string's length.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                '-- HP2.0

                Try

                    Return (New Text.UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


        End Structure

#End Region


#Region "QDBI STRUCTURE"


        ''' <summary>
        ''' The QDBI record layout: EffDate at bytes 0-7, AuditDate at 8-15, AuditId at 16-23,
        ''' Comment at 24-53, EeRate at 54-57 and ErRate at 58-61, 62 bytes in all.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TxlastatEffDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TxlastatAuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TxlastatAuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TxlastatComment As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlastatEeRate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlastatErRate As Char()


            ''' <summary>
            ''' Works the same way as HPStruct.AsString, giving a 62-character string with one
            ''' character per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim intSize As Int32 = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuff As IntPtr = Marshal.AllocHGlobal(intSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrBuff, True)
                        Marshal.Copy(ptrBuff, b, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(ptrBuff)
                    End Try

                    Return ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim intSize As Int32 = Marshal.SizeOf(Me)
                    ' Pads a shorter input to 62 characters so PtrToStructure never reads past the
                    ' ANSI buffer; a Nothing input yields an empty QDBIStruct, as in HPStruct.
                    Dim ptrStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim x As Object = Marshal.PtrToStructure(ptrStr, Me.GetType())
                    Dim y As QDBIStruct = If(x Is Nothing, New QDBIStruct, DirectCast(x, QDBIStruct))
                    Marshal.FreeHGlobal(ptrStr)
                    Return y

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim intSize As Int32 = Marshal.SizeOf(sQDBIInt)
                    ' For a Nothing array, returns 62 spaces, the width of this layout.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), intSize)
                    Dim sb As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                '-- HP2.0

                Try

                    Return (New Text.UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTAT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

#End Region

    End Structure


#End Region

#Region "TXLASTRS - TAX RESULTS TABLE"

    Partial Public Structure TXLASTRS
        Implements IMasterfileRetriever

        ' HP internal format - MANUALLY COALESCED with QDBI format.  ADD THESE
        ' LINES OF DOCUMENTATION WHENEVER QSSHPMFR IS USED : 'Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' As in TXLASTAT, these three members carry no record data and are set up only by the
        ''' constructor.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Same six record fields, types and order as TXLASTAT, under TXLASTRS names.
        ''' </summary>
        Public TxlastrsEffDate As Date
        Public TxlastrsAuditDate As Date
        Public TxlastrsAuditId As String
        Public TxlastrsComment As String
        Public TxlastrsEeRate As Double
        Public TxlastrsErRate As Double

        ''' <summary>
        ''' Shared instances whose marshaled sizes GetSize reports, one per layout.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is never read; calling this constructor is what gives Tag and ExtraData
        ''' non-Nothing values.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' As in TXLASTAT, the text is trimmed and upper-cased, so "qdbi" also selects
            ' the QDBI size. Everything else returns the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns the marshaled width of TXLASTRS's QDBI layout, computed from its
                    ' MarshalAs sizes.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Returns the marshaled width of TXLASTRS's MPE layout, which is the width
                    ' used for every format text other than QDBI.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure


#End Region

End Class
