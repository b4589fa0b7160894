' Holds one code, name and abbreviation record with audit fields, and converts it to and from a
' fixed-width ANSI string in one of two layouts. The 64-byte QDBI layout is used when the format
' name is "QDBI" after trimming and upper-casing, and the 52-byte HP layout is used for any other
' name. AsString pads each text field to its width, encodes the audit date and time, and fills a
' shared layout structure. It then marshals that structure to bytes and maps each byte to one
' character. FromString runs the same path in reverse into a new record. Both shared layout
' structures are reused by every call, and the conversion methods show any caught exception in a
' message box before rethrowing it as ApplicationException.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Class PERPAY
    Partial Public Structure M_ETHNIC
        Implements IMasterfileRetriever

        ''' <summary>
        ''' On output this is padded with spaces to 2 characters in both layouts, and a Nothing
        ''' value is written as 2 spaces.
        ''' </summary>
        Public Code As String
        ''' <summary>
        ''' On output this is padded with spaces to 30 characters in both layouts, and a Nothing
        ''' value is written as 30 spaces.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' On output this is padded with spaces to 8 characters in both layouts, and a Nothing
        ''' value is written as 8 spaces.
        ''' </summary>
        Public NameAbbr As String

        'Items that DO NOT appear in HP code (but make the .NET behave)

        '   UNAME AND USERID AND AUDIT DATE FOR TRACKING REQUIREMENTS AND PROCESSING SPEED
        Public AuditId As String
        ''' <summary>
        ''' Stored through the COMP date helpers in the 4-character HP field, or through the
        ''' unsigned-number date helpers in the 8-character QDBI field.
        ''' </summary>
        Public AuditDate As Date
        ''' <summary>
        ''' Written and read in the same way as AuditDate, but through the numeric helpers, and
        ''' converted back to Int32 on read.
        ''' </summary>
        Public AuditTime As Integer

        ''' <summary>
        ''' Scratch record for the HP layout, shared by all M_ETHNIC values. AsString and FromString
        ''' overwrite it on each call, and GetSize and ByteArrayToString read only its marshaled
        ''' size.
        ''' </summary>
        Private Shared sHPInt As PERPAY.M_ETHNIC.HPStruct
        ''' <summary>
        ''' The QDBI counterpart of sHPInt, with the same sharing: the last record converted in this
        ''' layout stays in it until the next call.
        ''' </summary>
        Private Shared sQDBIInt As PERPAY.M_ETHNIC.QDBIStruct

        'Structures that are used to convert the M_ETHNIC to a String for
        ' Serialization.  But NOT, are used to read or write to any I/O.  The I/O
        ' is handled in the qdbi_io.vb file.

        'The HP Version of the structure as both AsString and FromString for I/O conversion
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=0)> _
         Private Structure HPStruct
            ''' <summary>
            ''' With Pack 1 and Ansi chars, each character takes one byte, so the HP record is
            ''' 2+30+8+4+4+4 = 52 bytes. Changing any width or the field order moves every later
            ''' field and changes GetSize.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr As Char()
            ''' <summary>
            ''' Only 4 characters here, against 8 in the QDBI layout, so a longer AuditId is passed
            ''' to VBStrToHPStr unpadded with a width of 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()
            ''' <summary>
            ''' Copies the marshaled bytes of this structure into a managed array and turns them
            ''' into a string, one character per byte, so the result is always SizeOf long (52).
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf uses the declared layout, not the current array contents, so it is 52
                    ' even when the char arrays are Nothing.
                    Dim numBytes As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    ' This unmanaged buffer must be released by hand, which the Finally below does
                    ' even when marshaling throws.
                    Dim myIntPtr As System.IntPtr = Marshal.AllocHGlobal(numBytes)

                    Try
                        ' Writes each char array as exactly SizeConst ANSI bytes at its sequential
                        ' offset, for example Name at bytes 2 through 31.
                        Marshal.StructureToPtr(Me, myIntPtr, True)
                        Marshal.Copy(myIntPtr, byteArray, 0, numBytes)
                    Finally
                        Marshal.FreeHGlobal(myIntPtr)
                    End Try

                    ' Chr maps each byte back to one character, so the string keeps the fixed
                    ' offsets that FromString relies on.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The same pattern is used throughout: a message box shows the text and stack
                    ' trace, then an ApplicationException with that text is thrown to the caller.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A str shorter than the record size (52 here) is first padded with spaces, because
            ''' PtrToStructure reads that many bytes from the copy made by StringToHGlobalAnsi.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_ETHNIC.HPStruct
                Try
                    ' For example, "01White" is padded to 52 characters. A longer string is not
                    ' cut here, but only its first 52 bytes are read into the structure, and
                    ' Nothing is passed on unpadded.
                    Dim numBytes As Integer = Marshal.SizeOf(Me) 'just wanted to know how many bytes the object requires.
                    'Marshal the object as an unmanaged block of memory.
                    Dim myIntPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numBytes)))
                    'So I can use the PtrToStructure method to retrieve the data for right now and return to the user.
                    Dim myObject As Object = Marshal.PtrToStructure(myIntPtr, Me.GetType)
                    ' Unboxes the copy made by PtrToStructure. The shared sHPInt is replaced only
                    ' when the caller assigns this result to it.
                    FromString = CType(myObject, PERPAY.M_ETHNIC.HPStruct)
                    ' The ANSI copy is freed only after PtrToStructure has copied the bytes into
                    ' managed arrays.
                    Marshal.FreeHGlobal(myIntPtr)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns a marshaled byte array into a string with one character per byte. A Nothing
            ''' array gives a string of spaces as long as the HP record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Uses the size of the shared HP structure, 52, for the blank result below.
                    Dim numBytes As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives 52 spaces, which is the same width as a blank HP
                        ' record.
                        ByteArrayToString = New String(CChar(Space(1)), numBytes) 'return empty spaces.
                        Exit Function
                    End If

                    Dim MyStringBuilder As New System.Text.StringBuilder

                    Dim i As Byte
                    For Each i In byteArray
                        ' Chr converts a byte value to the character the code needs, so the output
                        ' length equals the input byte count.
                        MyStringBuilder.Append(Chr(i))
                    Next

                    ByteArrayToString = MyStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding yields UTF-16 bytes, two per character, so a 52-character string
            ''' gives 104 bytes, not the one-byte-per-character form that AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim myEncoder As New System.Text.UnicodeEncoding
                    Return myEncoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        'The QDBI version of the structure as both AsString and FromString for I/O conversion
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=0)> _
         Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI record uses the same packing, giving 2+30+8+8+8+8 = 64 bytes. Only the
            ''' three audit widths differ from the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr As Char()
            ''' <summary>
            ''' An 8-character field here, matching the 8-character padding in the QDBI branch of
            ''' the public AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()

            ''' <summary>
            ''' Works the same way as HPStruct.AsString, but over 64 bytes, so the result is always
            ''' 64 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim numBytes As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim myIntPtr As System.IntPtr = Marshal.AllocHGlobal(numBytes)

                    Try
                        Marshal.StructureToPtr(Me, myIntPtr, True)
                        Marshal.Copy(myIntPtr, byteArray, 0, numBytes)
                    Finally
                        Marshal.FreeHGlobal(myIntPtr)
                    End Try

                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The same rules apply as in the HP version, except that str is padded to 64
            ''' characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_ETHNIC.QDBIStruct
                Try
                    ' numBytes is 64 here, so for example "01" becomes "01" followed by 62 spaces
                    ' before it is read.
                    Dim numBytes As Integer = Marshal.SizeOf(Me) 'just wanted to know how many bytes the object requires.
                    'Marshal the object as an unmanaged block of memory.
                    Dim myIntPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numBytes)))
                    'So I can use the PtrToStructure method to retrieve the data for right now and return to the user.
                    Dim myObject As Object = Marshal.PtrToStructure(myIntPtr, Me.GetType)
                    ' Unboxes the copy. The public FromString stores it back into sQDBIInt.
                    FromString = CType(myObject, PERPAY.M_ETHNIC.QDBIStruct)
                    Marshal.FreeHGlobal(myIntPtr)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works the same way as the HP helper, but a Nothing array gives 64 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Uses the size of the shared QDBI structure, 64, for the blank result.
                    Dim numBytes As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), numBytes) 'return empty spaces.
                        Exit Function
                    End If

                    Dim MyStringBuilder As New System.Text.StringBuilder

                    Dim i As Byte
                    For Each i In byteArray
                        MyStringBuilder.Append(Chr(i))
                    Next

                    ByteArrayToString = MyStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Gives UTF-16 bytes, two per character, for example 128 bytes for a 64-character
            ''' string.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim myEncoder As New System.Text.UnicodeEncoding
                    Return myEncoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ' End of Structures that get ASCII strings.

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format name is trimmed and upper-cased here, as in AsString and FromString. So
            ' " qdbi" or "qdbi" gets the QDBI size of 64 here, not the HP size of 52.
            If Trim(UCase(DataFormatString)) = "QDBI" Then   'QDBI
                Try
                    ' Returns 64, the byte count of the QDBI structure.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else  ' Represent it as HP3000
                Try
                    ' Returns 52. Any format name other than "QDBI", including an empty one, gets
                    ' the HP size.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills one of the shared layout structures from this record's fields, then serializes
        ''' that structure. The output length is always GetSize of the same format name.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Normalizing the name lets " qdbi " select the QDBI branch, in the same way as in
            ' GetSize and FromString.
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then   'QDBI
                Try
                    With sQDBIInt
                        ' Each text field is padded to its layout width before VBStrToHPStr, and a
                        ' Nothing field becomes all spaces, so every byte offset stays fixed.
                        If Code IsNot Nothing Then
                            ' For example, Code "W" becomes "W " to fill both bytes of the field.
                            .Code = VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then
                            ' The QDBI audit id is 8 wide. The HP branch below uses 4.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The QDBI layout stores the date and time through the unsigned-number
                        ' helpers, while the HP branch uses the COMP helpers for the same fields.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' The shared structure keeps this record's values until the next conversion in
                    ' the QDBI layout.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else  ' Represent it as HP3000
                Try
                    With sHPInt
                        If Code IsNot Nothing Then
                            .Code = VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then
                            ' The HP audit id field is only 4 characters wide.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The COMP helpers produce the 4-character audit date and time fields of
                        ' the HP layout.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                    End With
                    ' Returns a 52-character string. sHPInt keeps these values afterwards.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Reads a fixed-width string into a new record and does not change this one. The format
        ''' name selects the layout in the same way as AsString, so a string must be read with the
        ''' format it was written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_ETHNIC
            Try
                ' A fresh record receives the decoded fields, so the values of Me play no part in
                ' the result.
                Dim retVal As New PERPAY.M_ETHNIC(Nothing)
                Dim dfs As String = Trim(UCase(DataFormatString))
                If dfs = "QDBI" Then   'QDBI
                    ' The parsed layout is stored into the shared structure, and its fields are
                    ' then decoded from there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' HPStrToVBStr converts each fixed-width char array back to a String.
                    retVal.Code = HPStrToVBStr(sQDBIInt.Code)
                    retVal.Name = HPStrToVBStr(sQDBIInt.Name)
                    retVal.NameAbbr = HPStrToVBStr(sQDBIInt.NameAbbr)
                    retVal.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                    retVal.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    ' The decoded number is narrowed to Int32 to fit the AuditTime field.
                    retVal.AuditTime = CType(HPUnsignedNumToVar(sQDBIInt.AuditTime, 0), Int32)
                Else  ' Represent it as HP3000
                    ' The HP path reads only the first 52 characters after padding, so a QDBI
                    ' string passed here would be split at the wrong offsets.
                    sHPInt = sHPInt.FromString(str)
                    retVal.Code = HPStrToVBStr(sHPInt.Code)
                    retVal.Name = HPStrToVBStr(sHPInt.Name)
                    retVal.NameAbbr = HPStrToVBStr(sHPInt.NameAbbr)
                    retVal.AuditId = HPStrToVBStr(sHPInt.AuditId)
                    ' The reverse of VBDateToCOMP and VarToCOMP, as used in the HP branch of
                    ' AsString.
                    retVal.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                    retVal.AuditTime = CType(COMPToVar(sHPInt.AuditTime, 0), Int32)
                End If
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ETHNIC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this record through AsString, so the format rules and the widths there apply.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record built by FromString, boxed as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
