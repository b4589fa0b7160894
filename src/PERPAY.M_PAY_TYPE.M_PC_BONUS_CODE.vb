' Converts pay type records between their in-memory fields and fixed-width text in one of two
' layouts, chosen by a format name: "QDBI" (after trimming and upper-casing) selects QDBIStruct,
' and any other name selects HPStruct. Public AsString copies each field through a conversion
' helper into the record held in sQDBIInt or sHPInt. That record then marshals itself to unmanaged
' memory and reads the bytes back as one character each. FromString goes the other way, marshaling
' an ANSI copy of the text into a record and converting each field back, and it leaves the parsed
' record in sQDBIInt or sHPInt until the next call. Every error path shows a message box and then
' throws an ApplicationException carrying the message and stack trace.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY
    Partial Public Structure M_PAY_TYPE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Layout of the non-QDBI record: seven fixed-width Char arrays marshaled in declaration
        ''' order, one ANSI byte per character, so the record is 4+30+8+2+4+4+4 = 56 bytes. Public
        ''' AsString passes these same widths when it fills each field.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 4 wide here but 8 wide in QDBIStruct; these
            ''' three widths are the only differences between the two layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Produces the record's text form by marshaling Me into a temporary unmanaged buffer,
            ''' copying those bytes into a managed array and turning each byte into one character,
            ''' so the result is as long as the marshaled size, 56 here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize As Integer
                    iStructSize = Marshal.SizeOf(Me)


                    ' The array and the buffer are both sized to the marshaled size, so
                    ' Marshal.Copy moves exactly one record.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, arr, 0, iStructSize)
                    Finally
                        ' The Finally block frees the unmanaged buffer even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    AsString = HPStruct.ByteArrayToString(arr)
                Catch ex As Exception
                    ' A failure is shown to the user first and then rethrown as an
                    ' ApplicationException with the same text, so callers still see it fail.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Only the type of Me is used, and the result is a new record read from str. str is
            ''' converted to ANSI text and a full record length is read from it, so a shorter str
            ''' is first padded with spaces to GetSize characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iStructSize As Integer
                    iStructSize = Marshal.SizeOf(Me)
                    ' Worked example: "A12" becomes "A12" followed by 53 spaces, so the buffer
                    ' holds at least the 56 bytes the record reads. A longer str is not cut, but
                    ' only its first 56 bytes are read. A Nothing str is passed through unpadded.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
                    Dim o As Object = Marshal.PtrToStructure(buffer, Me.GetType)
                    ' If the marshaler returns Nothing, a default HPStruct with Nothing arrays is
                    ' returned rather than letting DirectCast fail.
                    Dim retVal As HPStruct = If(o Is Nothing, New HPStruct, DirectCast(o, HPStruct))
                    ' The buffer is released only after PtrToStructure has copied its bytes into
                    ' the new record's managed arrays.
                    Marshal.FreeHGlobal(buffer)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps bytes to text one character per byte with Chr, so the text has exactly as many
            ''' characters as the array has bytes. Values 0 to 127 keep their codes, and higher
            ''' values are read through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The record size is needed only for the Nothing case just below.
                    Dim arraySize As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' A Nothing array yields a record-length run of spaces, 56 here, instead
                        ' of an empty string.
                        ByteArrayToString = New String(Space(1), arraySize)
                        Exit Function
                    End If

                    Dim builder As New System.Text.StringBuilder()
                    Dim b As Byte
                    For Each b In byteArray
                        builder.Append(Chr(b))
                    Next b
                    ByteArrayToString = builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character with no byte-order
            ''' mark; "AB" gives 4 bytes. This is not the one-byte-per-character form used by
            ''' AsString and FromString. A Nothing str makes GetBytes throw, which lands in the
            ''' error path below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                    Exit Function
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure ' HPStruct

        ''' <summary>
        ''' Layout of the QDBI record: the same field order as HPStruct but with 8-wide audit
        ''' fields, so it marshals to 4+30+8+2+8+8+8 = 68 bytes.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' The same marshaling round trip as HPStruct.AsString, giving a 68-character string
            ''' for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize As Integer
                    iStructSize = Marshal.SizeOf(Me)

                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, arr, 0, iStructSize)
                    Finally
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    AsString = QDBIStruct.ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new QDBIStruct from str, using Me only for its type. A 10-character str,
            ''' for example, is padded with 58 spaces to the 68-byte record length before its ANSI
            ''' copy is marshaled into the record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iStructSize As Integer
                    iStructSize = Marshal.SizeOf(Me)

                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))

                    Dim o As Object = Marshal.PtrToStructure(buffer, Me.GetType)

                    ' A Nothing result from the marshaler becomes a default QDBIStruct whose
                    ' arrays are Nothing.
                    Dim retVal As QDBIStruct = If(o Is Nothing, New QDBIStruct, DirectCast(o, QDBIStruct))

                    Marshal.FreeHGlobal(buffer)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same byte-to-character mapping as HPStruct's version, except that a Nothing
            ''' array gives 68 spaces, the QDBI record size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim arraySize As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(Space(1), arraySize)
                    End If

                    Dim builder As New System.Text.StringBuilder()
                    Dim b As Byte
                    For Each b In byteArray
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct.StringToByteArray, two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure ' QDBIStruct



        ''' <summary>
        ''' As in AsString and FromString, this trims and upper-cases the format name before
        ''' comparing. So "qdbi" or " QDBI" return the QDBI length.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Returns the unmanaged byte size of the selected record, 68 for QDBI by the
            ' QDBIStruct widths.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any name other than QDBI, including Nothing, an empty string or a
                    ' misspelling, gets the non-QDBI size (56 by the HPStruct widths) rather than
                    ' an error.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the selected record field by field and returns its text. Each text field is
        ''' right-padded to its width, and Nothing becomes spaces, so every Char array has a value
        ''' before marshaling. The width passed to VBStrToHPStr matches that field's SizeConst. The
        ''' audit date and time go through different helpers in each layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim formattedString As String = Trim(UCase(DataFormatString))
            If formattedString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Example: Code "7" becomes "7   " before conversion. PadRight never
                        ' shortens text, so a value longer than its width reaches VBStrToHPStr at
                        ' full length.
                        If Code IsNot Nothing Then .Code = VBStrToHPStr(Code.PadRight(4), 4) Else .Code = VBStrToHPStr(Space(4), 4)
                        If Name IsNot Nothing Then .Name = VBStrToHPStr(Name.PadRight(30), 30) Else .Name = VBStrToHPStr(Space(30), 30)
                        If NameAbbr IsNot Nothing Then .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = VBStrToHPStr(Space(8), 8)
                        If Kind IsNot Nothing Then .Kind = VBStrToHPStr(Kind.PadRight(2), 2) Else .Kind = VBStrToHPStr(Space(2), 2)
                        ' AuditId is padded to 8 here, matching QDBIStruct, but to 4 in the other
                        ' branch.
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' The filled record stays in sQDBIInt after the call, and the next
                        ' AsString or FromString with this format replaces it.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            Else
                Try
                    With sHPInt
                        If Code IsNot Nothing Then .Code = VBStrToHPStr(Code.PadRight(4), 4) Else .Code = VBStrToHPStr(Space(4), 4)
                        If Name IsNot Nothing Then .Name = VBStrToHPStr(Name.PadRight(30), 30) Else .Name = VBStrToHPStr(Space(30), 30)
                        If NameAbbr IsNot Nothing Then .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = VBStrToHPStr(Space(8), 8)
                        If Kind IsNot Nothing Then .Kind = VBStrToHPStr(Kind.PadRight(2), 2) Else .Kind = VBStrToHPStr(Space(2), 2)
                        ' The width of 4 matches HPStruct.AuditId.
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                        ' This branch converts the audit date and time with the COMP helpers
                        ' instead of the unsigned-number helpers used in the QDBI branch.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        AsString = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End If
        End Function

        ''' <summary>
        ''' Parses str in the selected layout into a new M_PAY_TYPE and returns it. The fields of Me
        ''' are left unchanged, but sQDBIInt or sHPInt is overwritten with the parsed record. Each
        ''' field is read back with the helper that pairs with the one AsString used for it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAY_TYPE
            Try
                Dim retVal As M_PAY_TYPE = New M_PAY_TYPE(Nothing)
                Dim formattedString As String = Trim(UCase(DataFormatString))
                If formattedString = "QDBI" Then
                    ' The instance FromString reads only the type of sQDBIInt, and its result
                    ' replaces the stored record.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns the fixed-width array back into text, trailing spaces
                    ' included, so HPStrToVBStr receives the untrimmed field.
                    retVal.Code = HPStrToVBStr(New String(sQDBIInt.Code))
                    retVal.Name = HPStrToVBStr(New String(sQDBIInt.Name))
                    retVal.NameAbbr = HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    retVal.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                    retVal.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' The audit date and time come back through the unsigned-number helpers, the
                    ' counterparts of those AsString uses in the QDBI branch.
                    retVal.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    retVal.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                Else
                    sHPInt = sHPInt.FromString(str)
                    retVal.Code = HPStrToVBStr(New String(sHPInt.Code))
                    retVal.Name = HPStrToVBStr(New String(sHPInt.Name))
                    retVal.NameAbbr = HPStrToVBStr(New String(sHPInt.NameAbbr))
                    retVal.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                    retVal.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    ' The non-QDBI branch reads the audit date and time with the COMP helpers,
                    ' mirroring AsString's second branch.
                    retVal.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    retVal.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                End If
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAY_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point: serializes this instance with the given format name by delegating
        ''' to AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point: returns a new M_PAY_TYPE parsed from str through FromString,
        ''' typed as the interface; this instance is not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

    Partial Public Structure M_PC_BONUS_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created by the constructor below; a default-initialized
        ''' M_PC_BONUS_CODE leaves them Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the string argument only selects
        ''' this constructor, and its value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

            ' ReDim with an upper bound of 19 gives each of the three arrays 20 elements, indexes
            ' 0 to 19, all at their default values.
            ReDim MpbAmount(19)
            ReDim MpbLevel(19)
            ReDim MpbLevelBonusCode(19)

        End Sub

        ''' <summary>
        ''' This uses the same trimmed, upper-cased "QDBI" comparison as M_PAY_TYPE.GetSize, so
        ''' other casing also matches and any other text returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' A Nothing format name fails this comparison and gets the size from sHPInt.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString,, )
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" + _
                                                          ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
