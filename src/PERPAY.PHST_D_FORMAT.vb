' Converts one D-FORMAT masterfile record between its fields and a fixed-width text record, in a
' layout chosen by a format string. QDBI carries thirteen slots, including the audit id, date and
' time; every other value is treated as COBOL and carries only the first ten. AsString fills a
' private marshalled holder (sQDBIInt or sHPInt) slot by slot through the QSSHPNET converters and
' then flattens it to text. FromString parses text into that holder and converts each slot back
' onto a new record. Every failure shows a message box and is rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure PHST_D_FORMAT
        Implements TELTANORNetBase.IMasterfileRetriever

        '* Masterfile record for D-FORMAT file

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Upper-casing and trimming make the match tolerant, so " qdbi " selects the QDBI
            ' layout. Every other value, including an empty string, falls to the COBOL branch.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Each slot of the sQDBIInt holder is overwritten in turn, so no value
                        ' from an earlier call survives; the holder is then flattened by its own
                        ' AsString.
                        With sQDBIInt
                            If Not (DiNo Is Nothing) Then
                                ' DiNo is the only text slot routed through InflateString, and it
                                ' gets a 3-character slot in this layout against 2 in the COBOL
                                ' one.
                                .DiNo = CStr(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False))
                            Else
                                ' A Nothing string is treated as blanks of the slot width, so a
                                ' null field still fills its whole slot and later offsets do not
                                ' shift. The same pattern repeats for each text field below.
                                .DiNo = CStr(QSSHPNET.InflateString(Space(3), 3, "0", False))
                            End If
                            If Not (FormatId Is Nothing) Then
                                ' PadRight widens short values to the slot width but leaves longer
                                ' ones alone. For example, a FormatId of "AB" becomes "AB    " (6
                                ' characters), while a 9-character value is passed on at its own
                                ' length.
                                .FormatId = CStr(QSSHPNET.VBStrToHPStr(FormatId.PadRight(6), 6))
                            Else
                                .FormatId = CStr(QSSHPNET.VBStrToHPStr(Space(6), 6))
                            End If
                            If Not (FieldName Is Nothing) Then
                                .FieldName = CStr(QSSHPNET.VBStrToHPStr(FieldName.PadRight(16), 16))
                            Else
                                .FieldName = CStr(QSSHPNET.VBStrToHPStr(Space(16), 16))
                            End If
                            If Not (FieldTitle Is Nothing) Then
                                .FieldTitle = CStr(QSSHPNET.VBStrToHPStr(FieldTitle.PadRight(16), 16))
                            Else
                                .FieldTitle = CStr(QSSHPNET.VBStrToHPStr(Space(16), 16))
                            End If
                            ' FieldSize is numeric and gets no null check; the unsigned-number
                            ' converter encodes it into the 2-character FieldSize slot.
                            .FieldSize = CStr(QSSHPNET.VarToHPUnsignedNum(FieldSize, 2, 0))
                            If Not (FieldDivider Is Nothing) Then
                                .FieldDivider = CStr(QSSHPNET.VBStrToHPStr(FieldDivider.PadRight(1), 1))
                            Else
                                .FieldDivider = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (FieldJustify Is Nothing) Then
                                .FieldJustify = CStr(QSSHPNET.VBStrToHPStr(FieldJustify.PadRight(1), 1))
                            Else
                                .FieldJustify = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (LineIdArea Is Nothing) Then
                                .LineIdArea = CStr(QSSHPNET.VBStrToHPStr(LineIdArea.PadRight(1), 1))
                            Else
                                .LineIdArea = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (LineIdNo Is Nothing) Then
                                .LineIdNo = CStr(QSSHPNET.VBStrToHPStr(LineIdNo.PadRight(1), 1))
                            Else
                                .LineIdNo = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (LineSeq Is Nothing) Then
                                .LineSeq = CStr(QSSHPNET.VBStrToHPStr(LineSeq.PadRight(2), 2))
                            Else
                                .LineSeq = CStr(QSSHPNET.VBStrToHPStr(Space(2), 2))
                            End If
                            If Not (AuditId Is Nothing) Then
                                .AuditId = CStr(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8))
                            Else
                                .AuditId = CStr(QSSHPNET.VBStrToHPStr(Space(8), 8))
                            End If
                            ' The audit id, date and time exist only in the QDBI layout. The COBOL
                            ' branch below never writes them, so they do not survive a COBOL round
                            ' trip.
                            .AuditDate = CStr(QSSHPNET.VBDateToHPUnsignedNum(AuditDate))
                            .AuditTime = CStr(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0))
                            ' The result is the flattened holder, one character per marshalled
                            ' byte; the SizeConst values of QDBIStruct sum to 73.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch excpError As System.Exception
                        ' The message box and the rethrow carry the same text. The original
                        ' exception is kept only as its message and stack trace inside that text,
                        ' not as an inner exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    End Try
                Case Else  'COBOL
                    Try
                        ' The COBOL branch fills the sHPInt holder, whose ten slots follow the
                        ' same order as the first ten QDBI slots. Here DiNo is 2 characters wide
                        ' and is written through VBStrToHPStr like the other text fields.
                        With sHPInt
                            If Not (DiNo Is Nothing) Then
                                ' For example, a DiNo of "7" is padded to "7 " before conversion,
                                ' and Nothing becomes two spaces.
                                .DiNo = CStr(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2))
                            Else
                                .DiNo = CStr(QSSHPNET.VBStrToHPStr(Space(2), 2))
                            End If
                            If Not (FormatId Is Nothing) Then
                                .FormatId = CStr(QSSHPNET.VBStrToHPStr(FormatId.PadRight(6), 6))
                            Else
                                .FormatId = CStr(QSSHPNET.VBStrToHPStr(Space(6), 6))
                            End If
                            If Not (FieldName Is Nothing) Then
                                .FieldName = CStr(QSSHPNET.VBStrToHPStr(FieldName.PadRight(16), 16))
                            Else
                                .FieldName = CStr(QSSHPNET.VBStrToHPStr(Space(16), 16))
                            End If
                            If Not (FieldTitle Is Nothing) Then
                                .FieldTitle = CStr(QSSHPNET.VBStrToHPStr(FieldTitle.PadRight(16), 16))
                            Else
                                .FieldTitle = CStr(QSSHPNET.VBStrToHPStr(Space(16), 16))
                            End If
                            ' Here FieldSize goes through the COMP converter instead of the
                            ' unsigned-number one used by QDBI, still into a 2-character slot.
                            .FieldSize = CStr(QSSHPNET.VarToCOMP(FieldSize, 2, 0))
                            If Not (FieldDivider Is Nothing) Then
                                .FieldDivider = CStr(QSSHPNET.VBStrToHPStr(FieldDivider.PadRight(1), 1))
                            Else
                                .FieldDivider = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (FieldJustify Is Nothing) Then
                                .FieldJustify = CStr(QSSHPNET.VBStrToHPStr(FieldJustify.PadRight(1), 1))
                            Else
                                .FieldJustify = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (LineIdArea Is Nothing) Then
                                .LineIdArea = CStr(QSSHPNET.VBStrToHPStr(LineIdArea.PadRight(1), 1))
                            Else
                                .LineIdArea = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (LineIdNo Is Nothing) Then
                                .LineIdNo = CStr(QSSHPNET.VBStrToHPStr(LineIdNo.PadRight(1), 1))
                            Else
                                .LineIdNo = CStr(QSSHPNET.VBStrToHPStr(Space(1), 1))
                            End If
                            If Not (LineSeq Is Nothing) Then
                                .LineSeq = CStr(QSSHPNET.VBStrToHPStr(LineSeq.PadRight(2), 2))
                            Else
                                .LineSeq = CStr(QSSHPNET.VBStrToHPStr(Space(2), 2))
                            End If
                            ' Only the ten shared slots reach the output; the SizeConst values of
                            ' HPStruct sum to 48.
                            AsString = sHPInt.AsString
                        End With
                    Catch excpError As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses a record string in the chosen layout and returns a new PHST_D_FORMAT built from
        ''' it. This instance's own record fields are left as they were, but its sQDBIInt or sHPInt
        ''' holder is replaced by the parsed structure.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.PHST_D_FORMAT
            Try
                ' Results are assembled on a fresh record so each call starts from that record's
                ' initial state. In the COBOL branch the audit fields are never assigned and keep
                ' whatever the constructor gave them.
                Dim objEmpty As New PERPAY.PHST_D_FORMAT(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed holder is stored back on this instance before With reads its
                        ' slots.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' DiNo is read back through DeflateString, while every other text slot
                            ' in both branches uses HPStrToVBStr.
                            objEmpty.DiNo = CStr(QSSHPNET.DeflateString(CStr(.DiNo), 2, "0", True))
                            objEmpty.FormatId = CStr(QSSHPNET.HPStrToVBStr(CStr(.FormatId)))
                            objEmpty.FieldName = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldName)))
                            objEmpty.FieldTitle = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldTitle)))
                            ' CInt needs the decoded FieldSize to fit in an Integer; a conversion
                            ' failure lands in the Catch below and is rethrown as
                            ' ApplicationException.
                            objEmpty.FieldSize = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(.FieldSize), 0))
                            objEmpty.FieldDivider = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldDivider)))
                            objEmpty.FieldJustify = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldJustify)))
                            objEmpty.LineIdArea = CStr(QSSHPNET.HPStrToVBStr(CStr(.LineIdArea)))
                            objEmpty.LineIdNo = CStr(QSSHPNET.HPStrToVBStr(CStr(.LineIdNo)))
                            objEmpty.LineSeq = CStr(QSSHPNET.HPStrToVBStr(CStr(.LineSeq)))
                            objEmpty.AuditId = CStr(QSSHPNET.HPStrToVBStr(CStr(.AuditId)))
                            ' The audit date and time are decoded only in this QDBI branch. CDate
                            ' and CInt throw if a decoded value cannot convert, and the Catch
                            ' below wraps that failure.
                            objEmpty.AuditDate = CDate(QSSHPNET.HPUnsignedNumToVBDate(CStr(.AuditDate)))
                            objEmpty.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(.AuditTime), 0))
                        End With
                    Case Else  'COBOL
                        ' The COBOL branch parses the 48-character layout, and DiNo here is
                        ' decoded by HPStrToVBStr like the other text slots.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            objEmpty.DiNo = CStr(QSSHPNET.HPStrToVBStr(CStr(.DiNo)))
                            objEmpty.FormatId = CStr(QSSHPNET.HPStrToVBStr(CStr(.FormatId)))
                            objEmpty.FieldName = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldName)))
                            objEmpty.FieldTitle = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldTitle)))
                            ' FieldSize is decoded by COMPToVar here, where the COBOL branch of
                            ' AsString encoded it with VarToCOMP; a change to one side means
                            ' checking the other.
                            objEmpty.FieldSize = CInt(QSSHPNET.COMPToVar(CStr(.FieldSize), 0))
                            objEmpty.FieldDivider = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldDivider)))
                            objEmpty.FieldJustify = CStr(QSSHPNET.HPStrToVBStr(CStr(.FieldJustify)))
                            objEmpty.LineIdArea = CStr(QSSHPNET.HPStrToVBStr(CStr(.LineIdArea)))
                            objEmpty.LineIdNo = CStr(QSSHPNET.HPStrToVBStr(CStr(.LineIdNo)))
                            objEmpty.LineSeq = CStr(QSSHPNET.HPStrToVBStr(CStr(.LineSeq)))
                        End With
                End Select
                ' The function result is set only after the whole branch has run without error, so
                ' a failure never returns a partly filled record.
                FromString = objEmpty
            Catch excpError As System.Exception
                ' A failure inside the holder's own FromString arrives here already shown and
                ' wrapped once, so it is shown a second time and wrapped again.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString, MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance through AsString in the requested layout, which is how the
        ''' IMasterfileRetriever contract gets a text form of the record.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString and boxes the resulting structure as IMasterfileRetriever, so
        ''' the caller holds a boxed copy apart from this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBIStruct is the QDBI record image. Each ByValArray field is a fixed character
            ''' array whose SizeConst is its slot width, and the fields marshal in declaration
            ''' order, so reordering or resizing any of them moves every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FormatId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend FieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend FieldTitle() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FieldSize() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FieldDivider() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FieldJustify() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LineIdArea() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LineIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LineSeq() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are the three slots this layout has beyond
            ''' HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' Flattens the structure by marshalling it into unmanaged memory of Marshal.SizeOf
            ''' bytes, copying those bytes out, and turning each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'Convert to byte array
                    Dim byteArray() As Byte 'To hold the array that will be returned
                    Dim size As Integer 'To hold the size of the array
                    size = Marshal.SizeOf(Me)  'Get the array size
                    byteArray = New Byte(Marshal.SizeOf(Me) - 1) {}  'Resize the array
                    ' The unmanaged buffer is owned here and released in Finally, so it is freed
                    ' whether or not the copies succeed.
                    Dim ptr As System.IntPtr = Marshal.AllocHGlobal(size) 'Allocate the memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)   'Copy from structure to pointer
                        Marshal.Copy(ptr, byteArray, 0, size)   'Copy from pointer to byte array
                    Finally
                        Marshal.FreeHGlobal(ptr)    'Release the memory
                    End Try
                    ' ByteArrayToString maps byte n to character n, so the string length equals
                    ' the marshalled size.
                    Return ByteArrayToString(byteArray)
                Catch excpError As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new structure from record text instead of changing Me, so the
            ''' caller must assign the result, as PHST_D_FORMAT.FromString does.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.PHST_D_FORMAT.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me) 'Get the array size
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating null.
                    ' PtrToStructure then reads Marshal.SizeOf bytes from that copy, so a shorter
                    ' str is first padded with spaces to the full layout length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size))) 'Allocate the memory and copy the string data
                    ' PtrToStructure rebuilds each character array from consecutive bytes of the
                    ' copied text, taking slot widths from the SizeConst attributes. For example,
                    ' DiNo comes from characters 1 to 3 of the QDBI text and FormatId from
                    ' characters 4 to 9.
                    FromString = CType(Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.PHST_D_FORMAT.QDBIStruct) 'Cast the unmanaged object into the structure
                    Marshal.FreeHGlobal(ptr) 'Release the memory
                Catch excpError As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' HPStruct is the COBOL record image, with the same ten slots in the same order as the
        ''' start of QDBIStruct but a 2-character DiNo, so its FormatId starts at the third
        ''' character.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FormatId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend FieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend FieldTitle() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FieldSize() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FieldDivider() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FieldJustify() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LineIdArea() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LineIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LineSeq() As Char
            ''' <summary>
            ''' Uses the same marshalling steps as QDBIStruct.AsString, over the 48-character
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'Convert to byte array
                    Dim byteArray() As Byte 'To hold the array that will be returned
                    Dim size As Integer 'To hold the size of the array
                    size = Marshal.SizeOf(Me)  'Get the array size
                    byteArray = New Byte(Marshal.SizeOf(Me) - 1) {}  'Resize the array
                    Dim ptr As System.IntPtr = Marshal.AllocHGlobal(size) 'Allocate the memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)   'Copy from structure to pointer
                        Marshal.Copy(ptr, byteArray, 0, size)   'Copy from pointer to byte array
                    Finally
                        Marshal.FreeHGlobal(ptr)    'Release the memory
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch excpError As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As PERPAY.PHST_D_FORMAT.HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me) 'Get the array size
                    ' With the 48-character layout, a 40-character input gains 8 trailing spaces
                    ' before it is copied, while longer input is copied at its own length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size))) 'Allocate the memory and copy the string data
                    FromString = CType(Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.PHST_D_FORMAT.HPStruct) 'Cast the unmanaged object into the structure
                    Marshal.FreeHGlobal(ptr) 'Release the memory
                Catch excpError As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns marshalled bytes into text, one character per byte. A Nothing array instead
            ''' yields as many spaces as Marshal.SizeOf(sHPInt) reports.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt) 'Get the array size
                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), size)
                    End If
                    Dim tempStr As String = ""
                    For Each dataByte As Byte In byteArray
                        ' Chr maps each byte value to a single character, so a byte of 65 becomes
                        ' "A", and the text grows by one character per byte.
                        tempStr += Chr(dataByte).ToString()
                    Next
                    Return tempStr
                Catch excpError As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives two bytes per character, so a 48-character string
                    ' yields 96 bytes, unlike the one-byte-per-character mapping used by
                    ' ByteArrayToString and StringToHGlobalAnsi.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch excpError As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & excpError.Message.ToString & "<stacktrace>" & excpError.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class
