' Converts fixed-width text records to and from the fields of D_BEN_COL_MAP, and gives
' D_BA_HEADER's nested layouts the marshalling that backs such conversions. The public AsString
' copies each field through a QSSHPNET conversion into a shared layout structure, then asks that
' layout for its string; FromString reverses the path into a new record. A layout's own AsString
' copies the structure into unmanaged memory and turns each byte into one character, and its
' FromString reads a structure back from ANSI text. Only "QDBI" picks the QDBI layout, and any
' other format string gets the HP layout.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class BDEVOL

    Partial Public Structure D_BA_HEADER

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Builds the record text by marshalling this structure into an unmanaged buffer of
            ''' exactly Marshal.SizeOf bytes, copying that buffer into a managed array and handing
            ''' it to ByteArrayToString, so the result has one character per marshalled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' Freeing in Finally releases the unmanaged buffer even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message box is modal, so the caller is held until it is dismissed; the
                    ' exception then thrown carries the original message and stack trace only as
                    ' text, with no inner exception attached.
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure read from the text; Me supplies only its size and runtime
            ''' type and is left unchanged. A string longer than the record is not cut, but
            ''' PtrToStructure reads only the record's length from it, so extra characters are
            ''' ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' The string is copied as ANSI text, one byte per char, and PtrToStructure
                    ' then reads a full record from that buffer. A shorter string is first padded
                    ' with spaces to the record length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Me.GetType is the runtime type HPStruct, so the marshaller lays the bytes
                    ' out by HPStruct's field attributes.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the bytes into the managed result, so the
                    ' unmanaged copy can be freed before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the string length equals the array
            ''' length, and bytes above 127 map through the system ANSI code page, the same page
            ''' StringToHGlobalAnsi uses on the way back. A Nothing array gives a string of spaces
            ''' as long as the record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' CChar(Space(1)) is a single space character, repeated size times.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" gives 4 bytes; this
            ''' is not the one-byte-per-character form ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fixed-width layout of a QDBI record; each Char array marshals one byte per element in
        ''' declared order, giving 3+4+2+6+8+30+4+8+8 = 73 bytes, with Desc starting at offset
        ''' 3+4+2+6+8 = 23.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshalling path as HPStruct.AsString: structure to unmanaged buffer, buffer to
            ''' byte array, bytes to one character each.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads a QDBIStruct back from ANSI text, padding a short string with spaces to the
            ''' 73-byte record length first; Me is used only for its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' The cast is safe because Me.GetType is always QDBIStruct here.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as HPStruct.ByteArrayToString; only the record size
            ''' used for a Nothing array differs.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UTF-16 encoding, two bytes per character, unlike the one byte per character that
            ''' AsString and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BA_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_BEN_COL_MAP
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of either text layout: AsString does not write
        ''' them, and FromString sets only the constructor's defaults for them on the record it
        ''' returns.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' String fields may be Nothing; AsString writes a Nothing field as spaces of that field's
        ''' width.
        ''' </summary>
        Public DiNo As String
        Public YrNo As String
        Public DiNo2 As String
        Public YrNo2 As String
        Public Col As String
        Public Acctclass As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are value types, so AsString converts them without a Nothing
        ''' check.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

        Partial Private Structure HPStruct
            ''' <summary>
            ''' HP layout of a map record: five 2-byte fields, then Acctclass at offset 10 for 40
            ''' bytes, then three 4-byte fields, 62 bytes in total, one byte per Char element.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Col() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
        End Structure

        ''' <summary>
        ''' Both layout buffers are shared by every instance and every call; AsString fills one
        ''' before reading it and FromString overwrites one, so each call leaves behind the last
        ''' record it handled and calls must not overlap.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' The dummy argument is ignored; it exists only so New can give Tag and ExtraData fresh
        ''' objects, which a default structure value would leave as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Record length in bytes for the chosen layout, taken from the marshalled size of the
        ''' shared buffer rather than a stored constant, so it follows any change to the field
        ''' attributes.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The format is trimmed and upper-cased here as in AsString and FromString, so "qdbi"
            ' gets the QDBI layout and the QDBI size alike.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                    ex.StackTrace.ToString)
                End Try

            End If
        End Function

        ''' <summary>
        ''' Serializes this record's public fields by writing them into a shared layout buffer and
        ''' returning that buffer's text; the result depends only on the fields of Me.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Every field of the shared buffer is reassigned here, so no value left
                        ' over from an earlier call reaches the output.
                        With sQDBIInt
                            ' PadRight brings a short value up to the width before conversion, for
                            ' example "7" becomes "7  " for width 3; a longer value is not cut by
                            ' PadRight.
                            If DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            If YrNo IsNot Nothing Then
                                ' The year goes through VBStrToQDBIYear with the "XXXX" argument
                                ' rather than the plain string conversion used for the other text
                                ' fields.
                                .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX").ToCharArray
                            Else
                                .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            End If
                            If Col IsNot Nothing Then
                                .Col = QSSHPNET.VBStrToHPStr(Col.PadRight(2), 2).ToCharArray
                            Else
                                .Col = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Acctclass IsNot Nothing Then
                                .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50).ToCharArray
                            Else
                                .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                            End If

                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' The QDBI layout stores date and time with the HP unsigned-number
                            ' conversions, while the HP layout below uses the COMP conversions.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate).ToCharArray
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
                        End With
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                        ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                        ex.StackTrace.ToString)
                    End Try
                ' Any format other than "QDBI", including an empty string or Nothing, which VB
                ' string comparison treats as empty, is written in the HP layout.
                Case Else
                    Try
                        With sHPInt
                            If DiNo IsNot Nothing Then
                                ' In the HP layout every text field uses the same VBStrToHPStr
                                ' conversion at its declared width.
                                .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray
                            Else
                                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If

                            If DiNo2 IsNot Nothing Then
                                .DiNo2 = QSSHPNET.VBStrToHPStr(DiNo2.PadRight(2), 2).ToCharArray
                            Else
                                .DiNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If YrNo2 IsNot Nothing Then
                                .YrNo2 = QSSHPNET.VBStrToHPStr(YrNo2.PadRight(2), 2).ToCharArray
                            Else
                                .YrNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Col IsNot Nothing Then
                                .Col = QSSHPNET.VBStrToHPStr(Col.PadRight(2), 2).ToCharArray
                            Else
                                .Col = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Acctclass IsNot Nothing Then
                                .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40).ToCharArray
                            Else
                                .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                            End If

                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' COMP conversions fill the 4-character AuditDate and AuditTime fields
                            ' of the HP layout.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate).ToCharArray
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0).ToCharArray
                        End With
                        ' AsString on the structure turns the filled buffer into one character per
                        ' marshalled byte.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                        ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" +
                                        ex.StackTrace.ToString)
                    End Try
            End Select
        End Function


        ''' <summary>
        ''' Parses a record string into a new D_BEN_COL_MAP and returns it; Me is not changed,
        ''' though the shared layout buffer for the chosen format is overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BEN_COL_MAP
            Try
                ' New(Nothing) runs the constructor so the returned record has a non-Nothing Tag
                ' and ExtraData; IsDirty keeps its default of False.
                Dim obj As New D_BEN_COL_MAP(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The layout's FromString pads a short string with spaces to the record
                        ' length before reading, so a short record yields space-filled trailing
                        ' fields.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo comes back through DeflateString, the counterpart of the
                        ' InflateString call that AsString uses for this field.
                        obj.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
                        obj.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo))
                        obj.DiNo2 = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
                        obj.YrNo2 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo))
                        obj.Col = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Col))
                        obj.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        obj.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        obj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        obj.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime))
                    Case Else
                        ' Each HP field is read back with the inverse of the conversion AsString
                        ' applies to it: HPStrToVBStr for text and the COMP readers for date and
                        ' time.
                        sHPInt = sHPInt.FromString(str)
                        obj.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        obj.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                        obj.DiNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo2))
                        obj.YrNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo2))
                        obj.Col = QSSHPNET.HPStrToVBStr(New String(sHPInt.Col))
                        obj.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
                        obj.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        obj.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        obj.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime))
                End Select
                ' Assigning to the function name sets the return value; no code follows it inside
                ' the Try.
                FromString = obj
            Catch ex As Exception
                ' Any failure in parsing or conversion shows the dialog and then surfaces as an
                ' ApplicationException, so the caller never receives a partly filled record.
                MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the text always comes from the fields of Me.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record from FromString as an IMasterfileRetriever; the instance this is
        ''' called on keeps its own field values.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
