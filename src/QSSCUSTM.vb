Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

''' <summary>
''' Holds the customer record structures. Each one converts between public string fields and a
''' fixed-width text record through a private marshaled layout. The data format string picks the
''' layout: "QDBI" selects the QDBI layout where one is supported, and any other value selects HP.
''' </summary>
Public Class QSSCUSTM
    ''' <summary>
    ''' District record. The HP layout is 2 + 30 + 3 + 45 = 80 bytes and the QDBI layout is 3 + 30 +
    ''' 3 + 45 = 81 bytes. Only DistNo differs in width between the two.
    ''' </summary>
    Public Structure DISTRICT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag is given a fresh Object only by the one-argument constructor, which FromString also
        ''' uses. Nothing else in this structure reads or replaces it, and it plays no part in the
        ''' record string.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData starts as an empty dictionary from the one-argument constructor. AsString and
        ''' FromString neither read nor copy it, so anything stored here is lost when a record goes
        ''' out to a string and comes back.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this file reads or sets IsDirty. A DISTRICT built by FromString gets the
        ''' Boolean default, False, because the constructor leaves it alone.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Nothing in this file marshals these outer fields. The record widths come from the
        ''' PadRight counts and the SizeConst values of the private layouts.
        ''' </summary>
        <VBFixedStringAttribute(2)> Public DistNo As String
        ''' <summary>
        ''' Description has the same 30-character width in both layouts, but its offset moves with
        ''' the wider QDBI DistNo: bytes 2 to 31 in HP and bytes 3 to 32 in QDBI.
        ''' </summary>
        <VBFixedStringAttribute(30)> Public Description As String
        ''' <summary>
        ''' Flags is 3 characters in both layouts, at bytes 32 to 34 in HP and 33 to 35 in QDBI.
        ''' </summary>
        <VBFixedStringAttribute(3)> Public Flags As String
        ''' <summary>
        ''' Filler is the last field in both layouts and closes the record: bytes 35 to 79 in HP and
        ''' 36 to 80 in QDBI. Whatever text FromString reads into it, AsString writes back at the
        ''' same offset.
        ''' </summary>
        <VBFixedStringAttribute(45)> Public Filler As String

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this overload exists
        ''' to create Tag and ExtraData. The argument is ignored, and callers here pass Nothing. A
        ''' DISTRICT made with a plain Dim has both left as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Tag gets a plain Object, so code that tests it against Nothing can tell a record
            ' made by this constructor from one made with a bare Dim.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Every DISTRICT instance shares one buffer per layout. AsString writes all four fields
        ''' before serializing and FromString replaces the buffer whole, so no value carries over
        ''' from one call to the next. Calls running on several threads at once still write the same
        ''' buffer.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' The QDBI buffer is separate from sHPInt, so work in one format never disturbs the other.
        ''' Each keeps whatever record was last written or parsed in its layout until the next call
        ''' in that format replaces it.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Returns the record length in bytes for a layout: 81 for "QDBI" and 80 for anything else.
        ''' This matches the length of the string AsString returns for that layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Each branch either assigns l_GetSize or throws from its Catch, so the Return below
            ' never hands back the Integer default of zero.
            Dim l_GetSize As Integer
            ' The name is trimmed and upper-cased first, as in AsString and FromString, so a value
            ' such as "qdbi" or " QDBI" also gets the QDBI size here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf works from the structure's type and its MarshalAs widths, so it gives
                    ' 81 even before any call has filled the buffer's arrays.
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    ' MsgBox is modal, so the throw on the next line runs only after the user
                    ' closes the box.
                    MsgBox("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    ' The original exception is not attached as InnerException. Only its message
                    ' and stack trace survive, as text inside the new message.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch measures the HP layout, 80 bytes, which is also the length of
                    ' the HP string AsString returns.
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    ' The HP branch labels its error text GetSizeMPE, so that is the tag to search
                    ' for when an HP size lookup fails.
                    MsgBox("Error in GetSizeMPE.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            Return l_GetSize
        End Function

        ''' <summary>
        ''' Builds the record text from this instance. Each field is padded to its width, handed to
        ''' VBStrToHPStr and stored in the shared buffer for the chosen layout. That buffer is then
        ''' marshaled to bytes, and each byte becomes one character, so the string has
        ''' GetSize(DataFormatString) characters for the same format.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim l_DataFormatString As String
            Dim l_AsString As String
            ' The format is trimmed and upper-cased, so " qdbi " selects the QDBI layout. Any
            ' other value, including an empty string or Nothing, selects HP.
            l_DataFormatString = Trim(UCase(DataFormatString))
            If l_DataFormatString = "QDBI" Then
                ' A failure anywhere in the QDBI branch, including one already wrapped by the
                ' private AsString, is caught again below, shown in a box and rethrown as an
                ' ApplicationException.
                Try
                    ' sQDBIInt is a field, so the assignments inside this With change the shared
                    ' buffer itself rather than a copy. The buffer is serialized right after the
                    ' With block.
                    With sQDBIInt
                        ' A DISTRICT from a bare Dim, or one with DistNo cleared, holds Nothing
                        ' here. Calling PadRight on Nothing would throw, so that case writes three
                        ' spaces instead.
                        If Me.DistNo IsNot Nothing Then
                            ' The second argument to VBStrToHPStr repeats the layout width, 3
                            ' here. For example, "12" is padded to "12 " before the call.
                            .DistNo = VBStrToHPStr(Me.DistNo.PadRight(3), 3)
                        Else
                            ' A missing DistNo becomes three spaces, so the record still gets its
                            ' full 3 bytes and every later field keeps its offset.
                            .DistNo = VBStrToHPStr(Space(3), 3)
                        End If
                        If Me.Description IsNot Nothing Then
                            ' PadRight only lengthens. A null Description becomes 30 spaces, a
                            ' 5-character one gets 25 spaces added, and one longer than 30 is
                            ' passed on at full length.
                            .Description = VBStrToHPStr(Me.Description.PadRight(30), 30)
                        Else
                            ' Thirty spaces keep Description's slot full, so Flags still starts at
                            ' byte 33 of the QDBI record.
                            .Description = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.Flags IsNot Nothing Then
                            ' Flags "A" becomes "A" followed by two spaces before conversion, and
                            ' the HP branch applies the same rule.
                            .Flags = VBStrToHPStr(Me.Flags.PadRight(3), 3)
                        Else
                            .Flags = VBStrToHPStr(Space(3), 3)
                        End If
                        If Me.Filler IsNot Nothing Then
                            ' Filler is padded to 45, which brings the QDBI record to 3 + 30 + 3 +
                            ' 45 = 81 characters.
                            .Filler = VBStrToHPStr(Me.Filler.PadRight(45), 45)
                        Else
                            .Filler = VBStrToHPStr(Space(45), 45)
                        End If
                    End With
                    ' The private AsString marshals its receiver, and the receiver here is the
                    ' shared field itself, so the string reflects the four arrays just stored in
                    ' the With block.
                    l_AsString = sQDBIInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                ' The HP branch handles every format that is not "QDBI" after normalization, for
                ' example "HP", "MPE" or an empty string.
                Try
                    With sHPInt
                        If Me.DistNo IsNot Nothing Then
                            ' The HP DistNo is padded to 2 characters, e.g. "7" becomes "7 ".
                            .DistNo = VBStrToHPStr(Me.DistNo.PadRight(2), 2)
                        Else
                            ' Nothing becomes two spaces, so Description still begins at byte 2 of
                            ' the HP record.
                            .DistNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.Description IsNot Nothing Then
                            ' Description, Flags and Filler use the same widths as in the QDBI
                            ' branch. Only the DistNo width differs between the two.
                            .Description = VBStrToHPStr(Me.Description.PadRight(30), 30)
                        Else
                            .Description = VBStrToHPStr(Space(30), 30)
                        End If
                        If Me.Flags IsNot Nothing Then
                            .Flags = VBStrToHPStr(Me.Flags.PadRight(3), 3)
                        Else
                            .Flags = VBStrToHPStr(Space(3), 3)
                        End If
                        If Me.Filler IsNot Nothing Then
                            ' The 45-wide Filler completes the HP record at 2 + 30 + 3 + 45 = 80
                            ' characters.
                            .Filler = VBStrToHPStr(Me.Filler.PadRight(45), 45)
                        Else
                            .Filler = VBStrToHPStr(Space(45), 45)
                        End If
                    End With
                    ' sHPInt.AsString returns 80 characters, one for each marshaled byte.
                    l_AsString = sHPInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            ' Both Catch blocks rethrow, so this Return runs only after the branch that ran has
            ' assigned l_AsString.
            Return l_AsString
        End Function

        ''' <summary>
        ''' Builds a new DISTRICT from a record string. Me is only the receiver, and its fields are
        ''' not read. The result is filled from whichever layout the format selects, and that parsed
        ''' layout also stays in the shared buffer.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As DISTRICT
            ' Any failure below, whether in the private parse or in a field conversion, ends in
            ' the Catch at the bottom. That Catch shows a box and throws an ApplicationException.
            Try
                ' The one-argument constructor is used so that the returned record has Tag and
                ' ExtraData created.
                Dim l_Struct As DISTRICT = New DISTRICT(Nothing)
                Dim l_DataFormatString As String
                ' The format is normalized exactly as in AsString, so a record written with " qdbi
                ' " is read back with the same layout.
                l_DataFormatString = Trim(UCase(DataFormatString))
                If l_DataFormatString = "QDBI" Then
                    ' The private FromString uses its receiver only for its size and type, so the
                    ' old buffer contents play no part in the parse. The assignment then replaces
                    ' the whole shared QDBI buffer with the parsed record.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Each field is read from its own slice of the record. For a QDBI string
                    ' beginning "007North", DistNo gets "007" and Description starts with "North".
                    l_Struct.DistNo = HPStrToVBStr(sQDBIInt.DistNo)
                    l_Struct.Description = HPStrToVBStr(sQDBIInt.Description)
                    l_Struct.Flags = HPStrToVBStr(sQDBIInt.Flags)
                    l_Struct.Filler = HPStrToVBStr(sQDBIInt.Filler)
                Else
                    ' The HP read takes 80 bytes from str.
                    sHPInt = sHPInt.FromString(str)
                    ' Read as HP, that same "007North" string gives DistNo "00" and a Description
                    ' starting "7North". Picking the wrong format shifts every field by one byte
                    ' without raising any error.
                    l_Struct.DistNo = HPStrToVBStr(sHPInt.DistNo)
                    l_Struct.Description = HPStrToVBStr(sHPInt.Description)
                    l_Struct.Flags = HPStrToVBStr(sHPInt.Flags)
                    l_Struct.Filler = HPStrToVBStr(sHPInt.Filler)
                End If
                ' The returned DISTRICT holds the four converted fields, a new Tag and ExtraData,
                ' and IsDirty False.
                Return l_Struct
            Catch exp As Exception
                MsgBox("Error in Public FromString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The result always comes from this instance's fields.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' This instance is left unchanged. The parsed DISTRICT comes back boxed as the interface
        ''' type, so later changes to it do not reach any other copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential with Pack 1 puts the fields back to back in declaration order with no padding
        ''' bytes. Reordering or resizing a field shifts every field after it in the record. The
        ''' Char arrays marshal under the default ANSI character set, one byte per character.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct 'variables of fixed length strings in HP format.
            ''' <summary>
            ''' DistNo is the first field and fills bytes 0 and 1 of the HP record.
            ''' </summary>
            <VBFixedArrayAttribute(2)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DistNo() As Char
            ''' <summary>
            ''' The marshaled width is SizeConst. The VBFixedArray bound is a separate Visual Basic
            ''' file I/O setting and does not change what Marshal writes.
            ''' </summary>
            <VBFixedArrayAttribute(29)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Description() As Char
            ''' <summary>
            ''' Flags sits at bytes 32 to 34, right after the 30-byte Description that starts at
            ''' byte 2.
            ''' </summary>
            <VBFixedArrayAttribute(2)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Flags() As Char
            ''' <summary>
            ''' Filler takes bytes 35 to 79, the last 45 bytes of the 80-byte record.
            ''' </summary>
            <VBFixedArrayAttribute(44)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=45)> Friend Filler() As Char

            ''' <summary>
            ''' Marshals this layout into a temporary unmanaged block, copies the block into a byte
            ''' array and turns the bytes into a string, so the string has exactly SizeOf
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_HPSize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    ' For this layout SizeOf is 80, so the byte array, the unmanaged block and the
                    ' returned string are all 80 long.
                    l_HPSize = Marshal.SizeOf(Me)
                    ' An upper bound of SizeOf - 1 gives SizeOf elements, 80 here, so the copy
                    ' below fills the array with no slack at either end.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    ' The block is sized to the layout, just large enough for StructureToPtr to
                    ' write all four fields.
                    l_StructPtr = Marshal.AllocHGlobal(l_HPSize)
                    Try
                        ' StructureToPtr writes each Char array at its field offset, one ANSI byte
                        ' per character.
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        ' All l_HPSize bytes are copied, so every field, trailing padding
                        ' included, reaches the byte array.
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_HPSize)
                        ' The bytes are already in l_ByteArray, so the unmanaged block can be released
                        ' before the string is built.
                    Finally
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    ' A failure here shows a message box and throws. The public AsString that
                    ' called this catches that exception and shows a second box, so the final
                    ' message nests one error text inside another. A failure inside
                    ' ByteArrayToString adds a third box and a third layer of text.
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record string into a new HPStruct. The text is copied into unmanaged memory
            ''' as ANSI bytes, and the marshaler reads this layout back out of that block.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Struct As HPStruct
                Dim l_Size As Integer
                Dim l_StructPtr As IntPtr
                Dim temp As Object
                Try
                    ' l_Size is 80 for this layout. It sets both the padding width and the number
                    ' of bytes PtrToStructure reads.
                    l_Size = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as ANSI bytes plus a terminating zero.
                    ' PtrToStructure then reads SizeOf(Me) bytes from that copy, 80 for this
                    ' layout, so a shorter str is first padded with spaces to a full record for
                    ' the read to stay inside the block.
                    l_StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    ' Me.GetType is HPStruct, so PtrToStructure returns a boxed HPStruct whose
                    ' Char arrays are new and filled from the block.
                    temp = Marshal.PtrToStructure(l_StructPtr, Me.GetType)
                    ' Each Char array in the result has exactly its SizeConst length. For example,
                    ' Description holds 30 characters including any trailing padding.
                    l_Struct = CType(temp, HPStruct)
                    ' The structure has been copied out of the block, so releasing it does not
                    ' affect the returned arrays.
                    Marshal.FreeHGlobal(l_StructPtr)
                    ' The returned value is the copy unboxed from temp. The public FromString
                    ' stores it into the shared sHPInt.
                    Return l_Struct
                Catch exp As Exception
                    ' As with AsString, the public FromString catches this exception, shows its
                    ' own box and wraps it again, so one bad record string produces two boxes.
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts marshaled record bytes to a string of the same length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intLen As Integer = Marshal.SizeOf(sHPInt)
                    ' Only a Nothing array uses intLen. The result is then a blank record of the
                    ' layout's full width, 80 spaces here. AsString always passes an allocated
                    ' array.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            ' Chr turns each byte into exactly one character through the current
                            ' ANSI code page. The string therefore has one character per record
                            ' byte, which is the same kind of conversion StringToHGlobalAnsi
                            ' applies when FromString reads a record back.
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout of the district, 81 bytes. DistNo takes 3 bytes here against 2 in the HP
        ''' layout, so every later field sits one byte further along. Description starts at offset 3
        ''' rather than 2.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' DistNo takes bytes 0 to 2 in this layout, one byte more than in HP.
            ''' </summary>
            <VBFixedArrayAttribute(2)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DistNo() As Char
            ''' <summary>
            ''' Description is 30 bytes, at 3 to 32.
            ''' </summary>
            <VBFixedArrayAttribute(29)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Description() As Char
            ''' <summary>
            ''' Flags is 3 bytes, at 33 to 35.
            ''' </summary>
            <VBFixedArrayAttribute(2)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Flags() As Char
            ''' <summary>
            ''' Filler takes bytes 36 to 80, so this record ends one byte later than the HP record.
            ''' </summary>
            <VBFixedArrayAttribute(44)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=45)> Friend Filler() As Char

            ''' <summary>
            ''' Same steps as the HP AsString, with SizeOf giving 81 for this layout, so the string
            ''' has 81 characters.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_QDBISize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_QDBISize = Marshal.SizeOf(Me)
                    ' The array gets 81 elements, indices 0 to 80.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_QDBISize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_QDBISize)
                    Finally
                        ' The block is released in Finally, so it is freed whether StructureToPtr
                        ' and Copy succeed or throw.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    ' This calls QDBIStruct's own ByteArrayToString, so a Nothing array would
                    ' become 81 spaces rather than 80.
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in the HP layout, a shorter str is padded with spaces to the full record, 81
            ''' ANSI characters here, because PtrToStructure reads that many bytes from its copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim l_Struct As QDBIStruct
                Dim l_Size As Integer
                Dim l_QDBIPtr As IntPtr
                Dim temp As Object
                Try
                    ' l_Size is 81 here, the padding width and the read length for this layout.
                    l_Size = Marshal.SizeOf(Me)
                    l_QDBIPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    ' Reads 81 bytes from the ANSI copy into a boxed QDBIStruct with new arrays.
                    temp = Marshal.PtrToStructure(l_QDBIPtr, Me.GetType)
                    l_Struct = CType(temp, QDBIStruct)
                    ' The fields have already been copied out of the block, so it can be freed
                    ' before the return.
                    Marshal.FreeHGlobal(l_QDBIPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' SizeOf(sQDBIInt) is 81, the blank width used when byteArray is Nothing.
                    Dim intLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        ' Appends one character per byte, which gives 81 characters for a full
                        ' QDBI record.
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>DISTRICT.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    ''' <summary>
    ''' Single-field user security record. Data is 80 characters in the HP layout, and QDBI is
    ''' rejected in both directions with an ApplicationException.
    ''' </summary>
    Public Structure USERSEC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag gets a new Object from the one-argument constructor, which FromString uses. It is
        ''' not part of the record.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is created empty by the one-argument constructor. AsString and FromString
        ''' ignore it, so its entries do not travel in the record string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this file reads or sets IsDirty, and a USERSEC returned by FromString has it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' This MarshalAs takes effect only if USERSEC itself is marshaled. The conversions here go
        ''' through the private HPStruct instead.
        ''' </summary>
        <VBFixedStringAttribute(80)> <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public Data As String

        ''' <summary>
        ''' As in DISTRICT, the string argument is not used. The constructor exists to create Tag
        ''' and ExtraData, which a bare Dim leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' All USERSEC instances share this buffer. AsString overwrites Data before every
        ''' serialization.
        ''' </summary>
        Private Shared sInt As HPStruct

        ''' <summary>
        ''' Takes no format argument and always returns the HP size, 80 bytes.
        ''' </summary>
        Public Shared Function GetSize() As Integer
            Return System.Runtime.InteropServices.Marshal.SizeOf(sInt)
        End Function

        ''' <summary>
        ''' Writes Data into the shared HP buffer and marshals it to an 80-character string. A
        ''' "QDBI" format is refused before anything else happens.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim l_DataFormatString As String
            Dim l_AsString As String
            ' The format is trimmed and upper-cased, so " qdbi" is refused just like "QDBI".
            l_DataFormatString = Trim(UCase(DataFormatString))
            ' The check comes before the shared buffer is touched. The exception reaches the
            ' caller directly with this exact message.
            If l_DataFormatString = "QDBI" Then
                ' The message carries DataFormatString as the caller passed it, not the normalized
                ' copy, so " qdbi" appears with its space and lower case.
                Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If
            ' Nothing in this structure uses Try. Failures from VBStrToHPStr or the marshaler
            ' reach the caller as thrown, with no message box and no ApplicationException
            ' wrapping, unlike the other records in this class.
            With sInt
                If Me.Data IsNot Nothing Then
                    ' "ADMIN" becomes "ADMIN" followed by 75 spaces before conversion.
                    .Data = VBStrToHPStr(Me.Data.PadRight(80), 80)
                Else
                    ' Eighty spaces keep the record full width when Data is Nothing.
                    .Data = VBStrToHPStr(Space(80), 80)
                End If
            End With
            ' The string is built from the shared buffer that was just filled.
            l_AsString = sInt.AsString
            Return l_AsString
        End Function

        ''' <summary>
        ''' Parses an 80-character HP record into a new USERSEC, whose Data receives the whole
        ''' record. "QDBI" is refused.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As USERSEC
            Dim l_Struct As USERSEC = New USERSEC(Nothing)
            Dim l_DataFormatString As String
            l_DataFormatString = Trim(UCase(DataFormatString))
            If l_DataFormatString = "QDBI" Then
                ' This is thrown before the shared buffer is touched, so a refused call leaves
                ' sInt as it was.
                Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If
            ' The record string should carry at least 80 ANSI characters. A failure in this read
            ' reaches the caller unwrapped.
            sInt = sInt.FromString(str)
            ' The whole 80-character record becomes Data after conversion through HPStrToVBStr.
            l_Struct.Data = HPStrToVBStr(sInt.Data)
            Return l_Struct
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' There is only one field, so this layout is 80 bytes with no offsets to track.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct 'variables of fixed length strings in HP format.
            ''' <summary>
            ''' One 80-byte field, so the record is the Data text alone.
            ''' </summary>
            <VBFixedArrayAttribute(79)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend Data() As Char

            ''' <summary>
            ''' Marshals Data to an 80-character string. If the marshaling fails, the Finally below
            ''' still frees the unmanaged block before the exception leaves.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_HPSize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                l_HPSize = Marshal.SizeOf(Me)
                ' SizeOf - 1 as the upper bound gives 80 elements.
                ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                l_StructPtr = Marshal.AllocHGlobal(l_HPSize)
                Try
                    Marshal.StructureToPtr(Me, l_StructPtr, True)
                    Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_HPSize)
                Finally
                    Marshal.FreeHGlobal(l_StructPtr)
                End Try
                Return ByteArrayToString(l_ByteArray)
            End Function

            ''' <summary>
            ''' Copies str into unmanaged memory as ANSI text, padded to 80 characters, and reads an
            ''' HPStruct back from that block.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Struct As HPStruct
                Dim l_Size As Integer
                Dim l_StructPtr As IntPtr
                Dim temp As Object
                ' The size is 80, which sets both the padding and the read length.
                l_Size = Marshal.SizeOf(Me)
                l_StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                ' Returns a boxed HPStruct whose Data array holds the 80 characters from the
                ' block.
                temp = Marshal.PtrToStructure(l_StructPtr, Me.GetType)
                l_Struct = CType(temp, HPStruct)
                Marshal.FreeHGlobal(l_StructPtr)
                Return l_Struct
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 80, the width of the blank string returned when byteArray is Nothing.
                    Dim intLen As Integer = Marshal.SizeOf(sInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    ' Any failure here returns Nothing, with no message box and no exception.
                    ' AsString in this structure then returns Nothing instead of an 80-character
                    ' string.
                    Return Nothing
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Return encoding.GetBytes(str)
            End Function
        End Structure
    End Structure

    ''' <summary>
    ''' Program and parameter record. The HP layout is 8 + 1016 = 1024 bytes, and AsString and
    ''' FromString both reject QDBI.
    ''' </summary>
    Public Structure USERSEC1024
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag gets a new Object from the one-argument constructor and is not written to the
        ''' record.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is an empty dictionary from the one-argument constructor and is not carried in
        ''' the record string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this file reads or sets IsDirty.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Program maps to bytes 0 to 7 of the HP record.
        ''' </summary>
        Public Program As String
        ''' <summary>
        ''' Parms maps to bytes 8 to 1023, the remaining 1016 bytes.
        ''' </summary>
        Public Parms As String

        ''' <summary>
        ''' Same role as the DISTRICT constructor: the argument is ignored, and Tag and ExtraData
        ''' are created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' All USERSEC1024 instances share this buffer. AsString refills both fields before
        ''' serializing, and FromString replaces the buffer whole.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Returns 1024 for the HP layout. The format is trimmed and upper-cased first, as in
        ''' DISTRICT.GetSize.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim l_GetSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    ' 1024 for the HP layout: 8 for Program plus 1016 for Parms.
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            Return l_GetSize
        End Function

        ''' <summary>
        ''' Fills the shared HP buffer from Program and Parms and marshals it to a 1024-character
        ''' string. A "QDBI" format is refused.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim l_DataFormatString As String
            Dim l_AsString As String
            ' Trim and UCase make the QDBI test ignore case and surrounding spaces.
            l_DataFormatString = Trim(UCase(DataFormatString))
            ' This throw is outside the Try below. The caller sees this message unwrapped, and no
            ' box is shown.
            If l_DataFormatString = "QDBI" Then
                Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            Else
                Try
                    With sHPInt
                        If Me.Program IsNot Nothing Then
                            ' "PAYROLL", 7 characters, gains one trailing space to fill 8.
                            .Program = VBStrToHPStr(Me.Program.PadRight(8), 8)
                        Else
                            ' Eight spaces keep Parms at offset 8 when Program is Nothing.
                            .Program = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Parms IsNot Nothing Then
                            ' Program is padded to 8 and Parms to 1016, which together make the
                            ' 1024 bytes of the HP layout.
                            .Parms = VBStrToHPStr(Me.Parms.PadRight(1016), 1016)
                        Else
                            ' 1016 spaces fill Parms when it is Nothing, so the record stays 1024
                            ' long.
                            .Parms = VBStrToHPStr(Space(1016), 1016)
                        End If
                    End With
                    ' The private AsString returns 1024 characters, one per marshaled byte.
                    l_AsString = sHPInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            ' This line is reached only with l_AsString set, because the QDBI branch throws and
            ' the HP Catch rethrows.
            Return l_AsString
        End Function

        ''' <summary>
        ''' Parses a 1024-character HP record into a new USERSEC1024. Any failure, including a
        ''' "QDBI" format, shows a box and ends in an ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As USERSEC1024
            Try
                ' The one-argument constructor is used so that the result has Tag and ExtraData.
                Dim l_Struct As USERSEC1024 = New USERSEC1024(Nothing)
                Dim l_DataFormatString As String
                l_DataFormatString = Trim(UCase(DataFormatString))
                ' This throw is inside the Try, so the Catch below handles it. The user sees a
                ' box, and the caller gets an "Error in Public FromString" exception whose text
                ' contains this message.
                If l_DataFormatString = "QDBI" Then
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Else
                    ' The private FromString pads a shorter str to 1024 characters, and the parsed
                    ' layout then replaces the shared buffer.
                    sHPInt = sHPInt.FromString(str)
                    ' Program comes from characters 0 to 7. For "PGM00001-x", Program gets
                    ' "PGM00001".
                    l_Struct.Program = HPStrToVBStr(sHPInt.Program)
                    ' Parms comes from characters 8 to 1023. For "PGM00001-x" it gets "-x"
                    ' followed by 1014 padding spaces.
                    l_Struct.Parms = HPStrToVBStr(sHPInt.Parms)
                End If
                ' The new record has IsDirty False, with Tag and ExtraData created.
                Return l_Struct
            Catch exp As Exception
                MsgBox("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Program fills bytes 0 to 7 and Parms starts at offset 8. Pack 1 leaves no gap between
        ''' them.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct 'variables of fixed length strings in HP format.
            ''' <summary>
            ''' Program fills bytes 0 to 7.
            ''' </summary>
            <VBFixedArrayAttribute(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Program() As Char
            ''' <summary>
            ''' Parms fills 1016 bytes from offset 8, ending at byte 1023.
            ''' </summary>
            <VBFixedArrayAttribute(1015)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1016)> Friend Parms() As Char

            ''' <summary>
            ''' Same marshal, copy and convert steps as the DISTRICT layouts, with SizeOf giving
            ''' 1024.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_HPSize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_HPSize = Marshal.SizeOf(Me)
                    ' 1024 elements, indices 0 to 1023.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_HPSize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_HPSize)
                    Finally
                        ' The block is freed in Finally, whether or not the copy succeeds.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    ' Converts the bytes to 1024 characters, one per byte.
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns a record string into an HPStruct by copying it to unmanaged ANSI memory and
            ''' reading the layout back.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Struct As HPStruct
                Dim l_Size As Integer
                Dim l_StructPtr As IntPtr
                Dim temp As Object
                Try
                    ' 1024, used as both the read length and the padding width.
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 1024 ANSI characters for this read.
                    l_StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    ' Returns a boxed HPStruct that holds new Program and Parms arrays.
                    temp = Marshal.PtrToStructure(l_StructPtr, Me.GetType)
                    l_Struct = CType(temp, HPStruct)
                    ' The structure has already been copied out, so freeing the block leaves the
                    ' arrays intact.
                    Marshal.FreeHGlobal(l_StructPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 1024, the width of the blank string used when byteArray is Nothing.
                    Dim intLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct
            Private Dummy As String

            Friend Function AsString() As String
                Dim l_QDBISize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_QDBISize = Marshal.SizeOf(Me)
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_QDBISize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_QDBISize)
                    Finally
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim l_Struct As QDBIStruct
                Dim l_Size As Integer
                Dim l_QDBIPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    l_QDBIPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    temp = Marshal.PtrToStructure(l_QDBIPtr, Me.GetType)
                    l_Struct = CType(temp, QDBIStruct)
                    Marshal.FreeHGlobal(l_QDBIPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC1024.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    ''' <summary>
    ''' 2048-byte record. Both layouts are Program 8 + Parms 2040 with the same order and widths, so
    ''' the same values produce the same bytes in either format.
    ''' </summary>
    Public Structure USERSEC2048
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag gets a new Object from the one-argument constructor and is not part of the record.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is an empty dictionary from the one-argument constructor and is ignored by the
        ''' conversions.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this file reads or sets IsDirty.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Program occupies bytes 0 to 7 in both layouts.
        ''' </summary>
        Public Program As String
        ''' <summary>
        ''' Parms occupies bytes 8 to 2047 in both layouts.
        ''' </summary>
        Public Parms As String

        ''' <summary>
        ''' The argument is ignored. This overload only creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared HP buffer for every USERSEC2048, refilled by each HP AsString and replaced by
        ''' each HP FromString.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Shared QDBI buffer, kept apart from the HP one even though both layouts have the same
        ''' shape.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Returns 2048 for either layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim l_GetSize As Integer
            ' The branch decides only which buffer is measured, and both give 2048.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            Return l_GetSize
        End Function

        ''' <summary>
        ''' Writes Program and Parms into the buffer for the chosen format and marshals it. Both
        ''' formats give the same 2048 characters for the same values.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim l_DataFormatString As String
            Dim l_AsString As String
            l_DataFormatString = Trim(UCase(DataFormatString))
            ' "QDBI" after trimming and upper-casing picks the QDBI buffer, and every other value
            ' picks HP.
            If l_DataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        If Me.Program IsNot Nothing Then
                            ' "RPT" becomes "RPT" followed by five spaces.
                            .Program = VBStrToHPStr(Me.Program.PadRight(8), 8)
                        Else
                            ' Eight spaces keep Parms at offset 8 when Program is Nothing.
                            .Program = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Parms IsNot Nothing Then
                            ' 8 + 2040 = 2048, the full record.
                            .Parms = VBStrToHPStr(Me.Parms.PadRight(2040), 2040)
                        Else
                            ' 2040 spaces fill Parms when it is Nothing.
                            .Parms = VBStrToHPStr(Space(2040), 2040)
                        End If
                    End With
                    ' The result is 2048 characters.
                    l_AsString = sQDBIInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Me.Program IsNot Nothing Then
                            ' Same padding as the QDBI branch: 8 for Program and 2040 for Parms.
                            .Program = VBStrToHPStr(Me.Program.PadRight(8), 8)
                        Else
                            .Program = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Parms IsNot Nothing Then
                            .Parms = VBStrToHPStr(Me.Parms.PadRight(2040), 2040)
                        Else
                            .Parms = VBStrToHPStr(Space(2040), 2040)
                        End If
                    End With
                    ' 2048 characters, identical to the QDBI result for the same field values.
                    l_AsString = sHPInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            ' Both Catch blocks rethrow, so l_AsString is set whenever this line runs.
            Return l_AsString
        End Function

        ''' <summary>
        ''' Parses a 2048-character record into a new USERSEC2048 through the buffer of the chosen
        ''' layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As USERSEC2048
            Try
                Dim l_Struct As USERSEC2048 = New USERSEC2048(Nothing)
                Dim l_DataFormatString As String
                l_DataFormatString = Trim(UCase(DataFormatString))
                If l_DataFormatString = "QDBI" Then
                    ' The parsed QDBI layout replaces the shared QDBI buffer and leaves the HP
                    ' buffer untouched.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Program comes from characters 0 to 7 and Parms from 8 to 2047, exactly as on
                    ' the HP path.
                    l_Struct.Program = HPStrToVBStr(sQDBIInt.Program)
                    l_Struct.Parms = HPStrToVBStr(sQDBIInt.Parms)
                Else
                    ' The private FromString pads a shorter str to 2048 characters.
                    sHPInt = sHPInt.FromString(str)
                    l_Struct.Program = HPStrToVBStr(sHPInt.Program)
                    l_Struct.Parms = HPStrToVBStr(sHPInt.Parms)
                End If
                ' The new record has Tag and ExtraData created and IsDirty False.
                Return l_Struct
            Catch exp As Exception
                MsgBox("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP layout, 8 + 2040 = 2048 bytes, with Parms starting at offset 8.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct 'variables of fixed length strings in HP format.
            ''' <summary>
            ''' Program fills bytes 0 to 7.
            ''' </summary>
            <VBFixedArrayAttribute(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Program() As Char
            ''' <summary>
            ''' Parms fills 2040 bytes from offset 8.
            ''' </summary>
            <VBFixedArrayAttribute(2039)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2040)> Friend Parms() As Char

            ''' <summary>
            ''' Marshals this layout to a 2048-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_HPSize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_HPSize = Marshal.SizeOf(Me)
                    ' 2048 elements, indices 0 to 2047.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_HPSize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_HPSize)
                    Finally
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    ' Converts each byte to one character.
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads an HPStruct from str after copying it to unmanaged ANSI memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Struct As HPStruct
                Dim l_Size As Integer
                Dim l_StructPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 2048 ANSI characters for this read.
                    l_StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    ' PtrToStructure returns a boxed HPStruct with new arrays filled from the
                    ' block.
                    temp = Marshal.PtrToStructure(l_StructPtr, Me.GetType)
                    l_Struct = CType(temp, HPStruct)
                    Marshal.FreeHGlobal(l_StructPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 2048, the blank width used when byteArray is Nothing.
                    Dim intLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout, identical in order and width to the HP layout above.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Program fills bytes 0 to 7, as in HP.
            ''' </summary>
            <VBFixedArrayAttribute(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Program() As Char
            ''' <summary>
            ''' Parms fills bytes 8 to 2047, as in HP.
            ''' </summary>
            <VBFixedArrayAttribute(2039)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2040)> Friend Parms() As Char

            ''' <summary>
            ''' Same steps as the HP AsString, and the result has 2048 characters.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_QDBISize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_QDBISize = Marshal.SizeOf(Me)
                    ' 2048 elements.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_QDBISize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_QDBISize)
                    Finally
                        ' The block is freed in Finally, whether or not the copy succeeds.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    ' This calls QDBIStruct's own ByteArrayToString, whose blank width comes from
                    ' sQDBIInt.
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a QDBIStruct through unmanaged ANSI memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim l_Struct As QDBIStruct
                Dim l_Size As Integer
                Dim l_QDBIPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 2048 ANSI characters before the copy.
                    l_QDBIPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    temp = Marshal.PtrToStructure(l_QDBIPtr, Me.GetType)
                    l_Struct = CType(temp, QDBIStruct)
                    ' The fields were copied out by PtrToStructure, so the block can be freed
                    ' here.
                    Marshal.FreeHGlobal(l_QDBIPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 2048, the blank width for a Nothing array.
                    Dim intLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC2048.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    ''' <summary>
    ''' 256-byte record. Both layouts are Program 8 + Parms 248, identical in order and width.
    ''' </summary>
    Public Structure USERSEC256
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag gets a new Object from the one-argument constructor and is not part of the record.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is an empty dictionary from the one-argument constructor and is not carried in
        ''' the record string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this file reads or sets IsDirty.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Program occupies bytes 0 to 7 in both layouts.
        ''' </summary>
        Public Program As String
        ''' <summary>
        ''' Parms occupies bytes 8 to 255 in both layouts.
        ''' </summary>
        Public Parms As String

        ''' <summary>
        ''' The argument is ignored. This overload exists to create Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared HP buffer for all USERSEC256 instances.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Shared QDBI buffer, separate from the HP one.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Returns 256 for either layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim l_GetSize As Integer
            ' Both branches give 256, because the two layouts have the same widths.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            Return l_GetSize
        End Function

        ''' <summary>
        ''' Writes Program and Parms into the chosen buffer and marshals it to 256 characters. The
        ''' same values give the same text in either format.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim l_DataFormatString As String
            Dim l_AsString As String
            l_DataFormatString = Trim(UCase(DataFormatString))
            If l_DataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        If Me.Program IsNot Nothing Then
                            ' "INV" becomes "INV" followed by five spaces.
                            .Program = VBStrToHPStr(Me.Program.PadRight(8), 8)
                        Else
                            .Program = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Parms IsNot Nothing Then
                            ' 8 + 248 = 256, the full record.
                            .Parms = VBStrToHPStr(Me.Parms.PadRight(248), 248)
                        Else
                            ' 248 spaces fill Parms when it is Nothing.
                            .Parms = VBStrToHPStr(Space(248), 248)
                        End If
                    End With
                    ' The result is 256 characters.
                    l_AsString = sQDBIInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Me.Program IsNot Nothing Then
                            ' Same widths as the QDBI branch, 8 and 248.
                            .Program = VBStrToHPStr(Me.Program.PadRight(8), 8)
                        Else
                            .Program = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Parms IsNot Nothing Then
                            .Parms = VBStrToHPStr(Me.Parms.PadRight(248), 248)
                        Else
                            .Parms = VBStrToHPStr(Space(248), 248)
                        End If
                    End With
                    ' The result is 256 characters, the same as the QDBI output for the same
                    ' fields.
                    l_AsString = sHPInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            ' Both Catch blocks rethrow, so l_AsString is always assigned here.
            Return l_AsString
        End Function

        ''' <summary>
        ''' Parses a 256-character record into a new USERSEC256 through the buffer of the chosen
        ''' layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As USERSEC256
            Try
                Dim l_Struct As USERSEC256 = New USERSEC256(Nothing)
                Dim l_DataFormatString As String
                l_DataFormatString = Trim(UCase(DataFormatString))
                If l_DataFormatString = "QDBI" Then
                    ' The parsed layout replaces the shared QDBI buffer.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' For "MENU0001ALL", Program gets "MENU0001", and Parms gets "ALL" followed by
                    ' 245 padding spaces.
                    l_Struct.Program = HPStrToVBStr(sQDBIInt.Program)
                    l_Struct.Parms = HPStrToVBStr(sQDBIInt.Parms)
                Else
                    ' The HP path splits the record at the same offset 8.
                    sHPInt = sHPInt.FromString(str)
                    l_Struct.Program = HPStrToVBStr(sHPInt.Program)
                    l_Struct.Parms = HPStrToVBStr(sHPInt.Parms)
                End If
                ' The new record has Tag and ExtraData created and IsDirty False.
                Return l_Struct
            Catch exp As Exception
                MsgBox("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP layout, 8 + 248 = 256 bytes, with Parms starting at offset 8.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct
            ''' <summary>
            ''' Program fills bytes 0 to 7.
            ''' </summary>
            <VBFixedArrayAttribute(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Program() As Char
            ''' <summary>
            ''' Parms fills 248 bytes from offset 8, ending at byte 255.
            ''' </summary>
            <VBFixedArrayAttribute(247)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=248)> Friend Parms() As Char

            ''' <summary>
            ''' Marshals this layout to a 256-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_HPSize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_HPSize = Marshal.SizeOf(Me)
                    ' 256 elements.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_HPSize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_HPSize)
                    Finally
                        ' The block is freed in Finally, whether or not the copy succeeds.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads an HPStruct from str after copying it to unmanaged ANSI memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Struct As HPStruct
                Dim l_Size As Integer
                Dim l_StructPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 256 ANSI characters for this read.
                    l_StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    ' Returns a boxed HPStruct with new arrays filled from the block.
                    temp = Marshal.PtrToStructure(l_StructPtr, Me.GetType)
                    l_Struct = CType(temp, HPStruct)
                    Marshal.FreeHGlobal(l_StructPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 256, the blank width for a Nothing array.
                    Dim intLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout with the same order and widths as HP: Program 8, then Parms 248.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Program fills bytes 0 to 7.
            ''' </summary>
            <VBFixedArrayAttribute(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Program() As Char
            ''' <summary>
            ''' Parms fills bytes 8 to 255.
            ''' </summary>
            <VBFixedArrayAttribute(247)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=248)> Friend Parms() As Char

            ''' <summary>
            ''' Same steps as the HP AsString, and the result has 256 characters.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_QDBISize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_QDBISize = Marshal.SizeOf(Me)
                    ' 256 elements.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_QDBISize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_QDBISize)
                    Finally
                        ' The block is freed in Finally.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a QDBIStruct through unmanaged ANSI memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim l_Struct As QDBIStruct
                Dim l_Size As Integer
                Dim l_QDBIPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 256 ANSI characters first.
                    l_QDBIPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    temp = Marshal.PtrToStructure(l_QDBIPtr, Me.GetType)
                    l_Struct = CType(temp, QDBIStruct)
                    ' The fields are already copied out, so the block can be released.
                    Marshal.FreeHGlobal(l_QDBIPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 256, the blank width for a Nothing array.
                    Dim intLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC256.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    ''' <summary>
    ''' Both layouts are 80 bytes but hold different fields. HP carries Data as one 80-character
    ''' field, and QDBI splits the same width into Program 8 and Parms 72.
    ''' </summary>
    Public Structure USERSEC80
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag gets a new Object from the one-argument constructor and is not part of the record.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is an empty dictionary from the one-argument constructor and is ignored by the
        ''' conversions.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this file reads or sets IsDirty.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Data is used only by the HP layout, and Program and Parms only by the QDBI layout. A
        ''' record read in one format leaves the other format's fields as Nothing, and writing it in
        ''' the other format then sends blanks.
        ''' </summary>
        <VBFixedStringAttribute(80)> Public Data As String
        ''' <summary>
        ''' Program maps to bytes 0 to 7 of a QDBI record.
        ''' </summary>
        Public Program As String
        ''' <summary>
        ''' Parms maps to bytes 8 to 79 of a QDBI record.
        ''' </summary>
        Public Parms As String

        ''' <summary>
        ''' The argument is ignored. This overload only creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The HP buffer holds Data only.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' The QDBI buffer holds Program and Parms.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Returns 80 for both layouts (8 + 72 in QDBI).
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim l_GetSize As Integer
            ' Both branches give 80, though the buffers they measure have different fields.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    l_GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            Return l_GetSize
        End Function

        ''' <summary>
        ''' Writes the fields that belong to the chosen format into its buffer and marshals them to
        ''' 80 characters. Which of the three fields counts depends on the format.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim l_DataFormatString As String
            Dim l_AsString As String
            l_DataFormatString = Trim(UCase(DataFormatString))
            If l_DataFormatString = "QDBI" Then
                Try
                    ' Only Program and Parms are written in this format. Data is ignored.
                    With sQDBIInt
                        If Me.Program IsNot Nothing Then
                            ' "LOGIN" becomes "LOGIN" followed by three spaces.
                            .Program = VBStrToHPStr(Me.Program.PadRight(8), 8)
                        Else
                            .Program = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.Parms IsNot Nothing Then
                            ' Parms is padded to 72, so 8 + 72 = 80.
                            .Parms = VBStrToHPStr(Me.Parms.PadRight(72), 72)
                        Else
                            ' 72 spaces fill Parms when it is Nothing.
                            .Parms = VBStrToHPStr(Space(72), 72)
                        End If
                    End With
                    ' The QDBI result is 80 characters.
                    l_AsString = sQDBIInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Only Data is written in this format. Program and Parms are ignored.
                    With sHPInt
                        If Me.Data IsNot Nothing Then
                            ' Data is padded to the full 80.
                            .Data = VBStrToHPStr(Me.Data.PadRight(80), 80)
                        Else
                            .Data = VBStrToHPStr(Space(80), 80)
                        End If
                    End With
                    ' The HP result is 80 characters.
                    l_AsString = sHPInt.AsString
                Catch exp As Exception
                    MsgBox("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            ' Both Catch blocks rethrow, so l_AsString is set when this line runs.
            Return l_AsString
        End Function

        ''' <summary>
        ''' Parses an 80-character record into a new USERSEC80, filling only the fields of the
        ''' chosen format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As USERSEC80
            Try
                Dim l_Struct As USERSEC80 = New USERSEC80(Nothing)
                Dim l_DataFormatString As String
                l_DataFormatString = Trim(UCase(DataFormatString))
                If l_DataFormatString = "QDBI" Then
                    ' The parsed layout replaces the shared QDBI buffer.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Data in the result stays Nothing on this path.
                    l_Struct.Program = HPStrToVBStr(sQDBIInt.Program)
                    ' Parms comes from characters 8 to 79. For "LOGIN   opt1", Program gets "LOGIN
                    ' " and Parms gets "opt1" followed by 68 padding spaces.
                    l_Struct.Parms = HPStrToVBStr(sQDBIInt.Parms)
                Else
                    ' Read as HP, the same 80 characters go whole into Data, so the chosen format
                    ' alone decides how the record is split.
                    sHPInt = sHPInt.FromString(str)
                    ' Program and Parms in the result stay Nothing on this path.
                    l_Struct.Data = HPStrToVBStr(sHPInt.Data)
                End If
                ' The new record has Tag and ExtraData created and IsDirty False.
                Return l_Struct
            Catch exp As Exception
                MsgBox("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP layout with one 80-byte field.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct 'variables of fixed length strings in HP format.
            ''' <summary>
            ''' Data fills bytes 0 to 79.
            ''' </summary>
            <VBFixedArrayAttribute(79)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend Data() As Char

            ''' <summary>
            ''' Marshals Data to an 80-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_HPSize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_HPSize = Marshal.SizeOf(Me)
                    ' 80 elements.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_HPSize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_HPSize)
                    Finally
                        ' The block is freed in Finally.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads an HPStruct from str after copying it to unmanaged ANSI memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Struct As HPStruct
                Dim l_Size As Integer
                Dim l_StructPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 80 ANSI characters first.
                    l_StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    ' Returns a boxed HPStruct whose Data array holds the 80 characters.
                    temp = Marshal.PtrToStructure(l_StructPtr, Me.GetType)
                    l_Struct = CType(temp, HPStruct)
                    Marshal.FreeHGlobal(l_StructPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 80, the blank width for a Nothing array.
                    Dim intLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout: Program in bytes 0 to 7, then Parms in bytes 8 to 79.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Program fills bytes 0 to 7.
            ''' </summary>
            <VBFixedArrayAttribute(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Program() As Char
            ''' <summary>
            ''' Parms fills 72 bytes from offset 8.
            ''' </summary>
            <VBFixedArrayAttribute(71)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=72)> Friend Parms() As Char

            ''' <summary>
            ''' Marshals Program and Parms to an 80-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_QDBISize As Integer
                Dim l_ByteArray() As Byte
                Dim l_StructPtr As IntPtr
                Try
                    l_QDBISize = Marshal.SizeOf(Me)
                    ' 80 elements.
                    ReDim l_ByteArray(Marshal.SizeOf(Me) - 1)
                    l_StructPtr = Marshal.AllocHGlobal(l_QDBISize)
                    Try
                        Marshal.StructureToPtr(Me, l_StructPtr, True)
                        Marshal.Copy(l_StructPtr, l_ByteArray, 0, l_QDBISize)
                    Finally
                        ' The block is freed in Finally.
                        Marshal.FreeHGlobal(l_StructPtr)
                    End Try
                    Return ByteArrayToString(l_ByteArray)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a QDBIStruct through unmanaged ANSI memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim l_Struct As QDBIStruct
                Dim l_Size As Integer
                Dim l_QDBIPtr As IntPtr
                Dim temp As Object
                Try
                    l_Size = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 80 ANSI characters before the copy.
                    l_QDBIPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Size)))
                    temp = Marshal.PtrToStructure(l_QDBIPtr, Me.GetType)
                    l_Struct = CType(temp, QDBIStruct)
                    ' The fields are already copied out, so the block can be released.
                    Marshal.FreeHGlobal(l_QDBIPtr)
                    Return l_Struct
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' 80, the blank width for a Nothing array.
                    Dim intLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intLen)
                    Else
                        Dim sResult As New System.Text.StringBuilder
                        Dim bytValue As Byte
                        For Each bytValue In byteArray
                            sResult.Append(Chr(bytValue))
                        Next
                        Return sResult.ToString
                    End If
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>QSSCUSTM and structure>USERSEC80.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class
