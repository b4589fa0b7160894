' Converts notepad records between .NET fields and fixed-length text records in two layouts, HP
' and QDBI, whose byte widths are set by the marshaling attributes on private nested structures.
' Serializing copies each Ntgl field of D_NOTEPAD into a shared layout instance through QSSHPNET
' converters. Before that, each string field is padded to its width, or replaced by spaces when
' Nothing. The instance is then marshaled to unmanaged memory and read back as one character per
' byte. Parsing runs the other way: the text is padded to the record length and the marshaler
' reads it into a new layout value. Because the layout instances are shared, each AsString call
' overwrites them before serializing, and conversion errors are shown in a message box and
' rethrown as an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
#Region "D_MSG_LIBRARY"

    Partial Public Structure D_MSG_LIBRARY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' HP record layout. Each SizeConst fixes a field's width in characters, and under the
        ''' structure's default ANSI marshaling each character is one byte, so the record is
        ''' 2+2+8+2+2+2+10×60+4+4+4 = 630 bytes. Declaration order is byte order, so reordering or
        ''' resizing any field shifts every later offset in the record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MsgDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MsgType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MsgRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MsgTypeCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MsgDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MsgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MsgAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MsgAuditTime() As Char

            ''' <summary>
            ''' Serializes this value by marshaling it into a temporary unmanaged buffer of exactly
            ''' the record size, copying that buffer into a managed byte array and turning each byte
            ''' into one character.
            ''' </summary>
            Friend Function AsString() As String

                Dim sTmp As String
                Try
                    Dim TheSize As Integer = Marshal.SizeOf(Me)
                    Dim TheBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(TheSize)
                    ' The Finally block releases the unmanaged buffer even when StructureToPtr or
                    ' Copy throws, so a failed conversion does not leak it.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, TheBytes, 0, TheSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The text has one character per byte, so its length equals the marshaled
                    ' size, 630 for this layout.
                    sTmp = ByteArrayToString(TheBytes)
                Catch ex As Exception
                    ' The failure is shown in a dialog and then rethrown as an
                    ' ApplicationException whose message repeats the original message and stack
                    ' trace; the original exception is not attached as the inner exception, so
                    ' callers get only this text.
                    MsgBox("Error in Internal AsString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sTmp
            End Function

            ''' <summary>
            ''' Builds and returns a new value from record text; Me supplies only the size and the
            ''' type to read, and its own fields stay unchanged. Text longer than the record is read
            ''' only up to the record length, so 700 characters yield a value built from the first
            ''' 630.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Dim formttd As HPStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminator. A
                    ' shorter string is first padded with spaces to the record length, because
                    ' PtrToStructure reads a full structure's worth of bytes from this buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure fills the char arrays in declaration order from consecutive
                    ' bytes: the first two characters become MsgDist, the next two MsgType, the
                    ' next eight MsgId, and so on to the audit fields.
                    formttd = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return formttd

            End Function
            ''' <summary>
            ''' Maps a marshaled byte array to a string with Chr, one character per byte in order,
            ''' so the result has exactly as many characters as the array has bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Dim sTmp As String
                Try
                    ' The record length is only used for the Nothing case, where a string of that
                    ' many spaces stands in for the missing buffer so callers still get text of
                    ' record length.
                    Dim RecordLength As Integer = Marshal.SizeOf(GLDSYS.D_MSG_LIBRARY.sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), RecordLength)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    sTmp = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sTmp

            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, which differs from the
            ''' one-byte-per-character path that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout: 3+2+8+10×60+8+8+8 = 637 bytes. Compared with HP, MsgDist is 3 wide
        ''' instead of 2, MsgRefDist, MsgTypeCode and MsgDiNo are absent, and the three audit fields
        ''' are 8 wide instead of 4.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend MsgDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MsgType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend MsgTxt_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgAuditTime() As Char

            ''' <summary>
            ''' Same marshal-and-copy path as the HP layout, giving a string of 637 characters, one
            ''' per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String

                Dim sTmp As String
                Try
                    Dim TheSize As Integer = Marshal.SizeOf(Me)
                    Dim TheBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(TheSize)
                    ' The Finally block frees the buffer on both success and failure.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, TheBytes, 0, TheSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    sTmp = ByteArrayToString(TheBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sTmp
            End Function

            ''' <summary>
            ''' An input string shorter than 637 characters is first padded with spaces, because a
            ''' full structure is read from its ANSI buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                ' As with HP, the result is a new value and Me is left unchanged; characters past
                ' the 637th are not read.
                Dim formttd As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    formttd = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & NameOf(GLDSYS) & " and structure>" & NameOf(D_MSG_LIBRARY) & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return formttd

            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as the HP version; only the Nothing case differs,
            ''' returning spaces sized from the shared QDBI instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Dim sTmp As String
                Try
                    Dim RecordLength As Integer = Marshal.SizeOf(GLDSYS.D_MSG_LIBRARY.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), RecordLength)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    sTmp = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sTmp

            End Function

            ''' <summary>
            ''' UTF-16 encoding, two bytes per character, unlike the ANSI one-byte records.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_MSG_LIBRARY).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

#End Region

#Region "D_NOTEPAD"
    Partial Public Structure D_NOTEPAD
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of either record: AsString reads only the Ntgl
        ''' fields.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public NtglDist As String
        Public NtglYear As String
        Public NtglType As String
        Public NtglRefNo As String
        Public NtglText As String
        Public NtglSeqNo As String
        ''' <summary>
        ''' NtglAuditDate and NtglAuditTime are value types, so they are converted directly with no
        ''' Nothing check, unlike the string fields, and a default value is converted as it stands.
        ''' </summary>
        Public NtglAuditDate As Date
        Public NtglAuditId As String
        Public NtglAuditTime As Integer
        ''' <summary>
        ''' Shared layout instances used as scratch buffers by AsString and measured by GetSize; all
        ''' D_NOTEPAD values write into the same two instances, and each AsString call sets the Ntgl
        ''' fields again before serializing.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so this one takes an argument it
        ''' never reads; only values built through it get a non-null Tag and ExtraData, while New
        ''' D_NOTEPAD leaves both Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the fixed record length for the chosen format. Any value that is not "QDBI"
        ''' after trimming and upper-casing gets the HP length.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer

            Dim recordLength As Integer
            ' As in AsString, the argument is trimmed and upper-cased before the match, so
            ' "qdbi" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf of the shared instance gives the marshaled record size in
                    ' bytes, the same length AsString returns for this format.
                    recordLength = Marshal.SizeOf(GLDSYS.D_NOTEPAD.sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    recordLength = Marshal.SizeOf(GLDSYS.D_NOTEPAD.sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return recordLength

        End Function
        ''' <summary>
        ''' Serializes this record as fixed-width text in the layout named by DataFormatString:
        ''' "QDBI" after trimming and upper-casing picks QDBI, and any other value, Nothing
        ''' included, picks HP. Implements the interface's AsString, so callers holding an
        ''' IMasterfileRetriever reach this method.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim sTmp As String
            Dim formatString As String = Trim(UCase(DataFormatString))
            If formatString = "QDBI" Then
                Try
                    With GLDSYS.D_NOTEPAD.sQDBIInt
                        ' The district is 3 wide in QDBI against 2 in HP, and here it goes through
                        ' InflateString with "0" rather than VBStrToHPStr.
                        .NtglDist = If(Me.NtglDist IsNot Nothing, QSSHPNET.InflateString(Me.NtglDist.PadRight(3), 3, "0"), QSSHPNET.InflateString(Space(3), 3, "0"))
                        ' The year is 4 characters wide in QDBI but 2 in HP, and it passes through
                        ' a year-specific converter with the "XXXX" argument.
                        .NtglYear = If(Me.NtglYear IsNot Nothing, QSSHPNET.VBStrToQDBIYear(Me.NtglYear.PadRight(4), "XXXX"), QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"))
                        .NtglType = If(Me.NtglType IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglType.PadRight(4), 4), QSSHPNET.VBStrToHPStr(Space(4), 4))
                        ' For example, NtglRefNo "42" becomes "42    " (six characters) before
                        ' conversion; PadRight only lengthens, so a value longer than six reaches
                        ' the converter at full length.
                        .NtglRefNo = If(Me.NtglRefNo IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglRefNo.PadRight(6), 6), QSSHPNET.VBStrToHPStr(Space(6), 6))
                        .NtglText = If(Me.NtglText IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglText.PadRight(60), 60), QSSHPNET.VBStrToHPStr(Space(60), 60))
                        .NtglSeqNo = If(Me.NtglSeqNo IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglSeqNo.PadRight(4), 4), QSSHPNET.VBStrToHPStr(Space(4), 4))
                        ' In QDBI the audit date and time use unsigned-number converters, while HP
                        ' uses COMP converters; the time is passed with a width of 8 in both
                        ' branches.
                        .NtglAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.NtglAuditDate)
                        ' The audit ID is padded to 8 here but to 4 in the HP branch.
                        .NtglAuditId = If(Me.NtglAuditId IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglAuditId.PadRight(8), 8), QSSHPNET.VBStrToHPStr(Space(8), 8))
                        .NtglAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.NtglAuditTime, 8)
                        ' The With block has just written each Ntgl field of the shared instance,
                        ' so the marshaled text carries this call's values rather than those of an
                        ' earlier call.
                        sTmp = sQDBIInt.AsString()
                    End With

                Catch ex As Exception
                    ' Any exception from the QSSHPNET converters or the marshaling above ends up
                    ' here and is rethrown with its message and stack trace in the text.
                    MsgBox("Error in public AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With GLDSYS.D_NOTEPAD.sHPInt
                        ' The HP branch mirrors the QDBI one but uses VBStrToHPStr for every
                        ' string field, including district and year, at the HP widths.
                        .NtglDist = If(Me.NtglDist IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglDist.PadRight(2), 2), QSSHPNET.VBStrToHPStr(Space(2), 2))
                        .NtglYear = If(Me.NtglYear IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglYear.PadRight(2), 2), QSSHPNET.VBStrToHPStr(Space(2), 2))
                        .NtglType = If(Me.NtglType IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglType.PadRight(4), 4), QSSHPNET.VBStrToHPStr(Space(4), 4))
                        .NtglRefNo = If(Me.NtglRefNo IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglRefNo.PadRight(6), 6), QSSHPNET.VBStrToHPStr(Space(6), 6))
                        .NtglText = If(Me.NtglText IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglText.PadRight(60), 60), QSSHPNET.VBStrToHPStr(Space(60), 60))
                        .NtglSeqNo = If(Me.NtglSeqNo IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglSeqNo.PadRight(4), 4), QSSHPNET.VBStrToHPStr(Space(4), 4))
                        ' COMP converters take the place of the unsigned-number converters used in
                        ' the QDBI branch.
                        .NtglAuditDate = QSSHPNET.VBDateToCOMP(Me.NtglAuditDate)
                        .NtglAuditId = If(Me.NtglAuditId IsNot Nothing, QSSHPNET.VBStrToHPStr(Me.NtglAuditId.PadRight(4), 4), QSSHPNET.VBStrToHPStr(Space(4), 4))
                        .NtglAuditTime = QSSHPNET.VarToCOMP(Me.NtglAuditTime, 8)
                        ' Serializes the shared HP instance just filled in by the lines above.
                        sTmp = sHPInt.AsString()
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(D_NOTEPAD).Name & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' sTmp is set by whichever branch ran, because any failure throws before control
            ' reaches this return.
            Return sTmp
        End Function

    End Structure
#End Region
End Class
