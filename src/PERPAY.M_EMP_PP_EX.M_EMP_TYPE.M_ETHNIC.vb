' Maps employment-type master records between a .NET structure with String, Date and Integer
' fields and fixed-width character records in two layouts: a 67-character one chosen by the format
' name "QDBI" and a 54-character one used for every other format name. Writing fills a private
' shared scratch structure for the chosen layout field by field, marshals it to unmanaged memory
' and turns each byte into one character. Reading runs that path backwards, padding the input to
' the record size, marshaling it into the scratch structure and converting each field into a new
' M_EMP_TYPE. The two scratch structures are Shared, so every instance and every call reuses and
' overwrites the same two values. M_ETHNIC carries only the Tag, ExtraData and IsDirty members
' with the same constructor pattern, and M_EMP_PP_EX only a UTF-16 byte helper.
Partial Public Class PERPAY

    Partial Public Structure M_EMP_PP_EX
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character, so "AB" gives four
            ''' bytes; the record conversions elsewhere in this class use one ANSI byte per
            ''' character instead. A Nothing str makes GetBytes throw, which lands in the catch
            ''' below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim useUnicode As New System.Text.UnicodeEncoding()
                    Return useUnicode.GetBytes(str)
                Catch ex As Exception
                    ' The message box blocks until the user dismisses it, and only then is the
                    ' ApplicationException thrown; it carries the text of the original message and
                    ' stack trace but not the original exception as InnerException.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'QDBIStruct

    End Structure 'M_EMP_PP_EX
    ''' <summary>
    ''' Implements the retriever interface by converting its seven public record fields to and from
    ''' a fixed-width string in either layout.
    ''' </summary>
    Public Structure M_EMP_TYPE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never written by AsString or read by FromString; a
        ''' default-valued structure leaves Tag and ExtraData as Nothing, and only the one-argument
        ''' constructor sets them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Sequential 54-byte layout used for every format name but QDBI: Dist at bytes 0-1, Code
        ''' 2-3, Name 4-33, NameAbbr 34-41, AuditId 42-45, AuditDate 46-49 and AuditTime 50-53, one
        ''' byte per marshaled character.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Each Char array in this layout must have exactly its SizeConst length when the
            ''' structure is marshaled, otherwise StructureToPtr rejects it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Dist() As Char

            ''' <UserComment>
            '''EMPLOYMENT TYPE CODE
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Code() As Char

            ''' <UserComment>
            '''EMPLOYMENT TYPE NAME
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend Name() As Char

            ''' <UserComment>
            '''ABBREVIATED NAME
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend NameAbbr() As Char

            ''' <UserComment>
            '''AUDIT - USERID OF CHANGES
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId() As Char

            ''' <UserComment>
            '''AUDIT - DATE OF CHANGES
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate() As Char

            ''' <UserComment>
            '''AUDIT - TIME OF CHANGES
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Gets its result by marshaling the structure into a freshly allocated unmanaged block
            ''' of SizeOf(Me) bytes, copying that block into a managed buffer, freeing the block and
            ''' handing the bytes to ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim MemSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf minus one, so the buffer holds exactly MemSize
                    ' bytes, 54 for this layout.
                    Dim Buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(MemSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, Buffer, 0, MemSize)
                    Finally
                        ' Runs whether or not marshaling succeeded, so the unmanaged block does
                        ' not outlive the call.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads none of Me's field values; Me only supplies the type and size, and the parsed
            ''' record comes back as a new value that the caller has to store.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim MemSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied as ANSI, one byte per character plus a terminator.
                    ' PtrToStructure then reads only the first 54 bytes, so a shorter str is first
                    ' padded with spaces to a full record, and characters past 54 are ignored.
                    Dim myIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MemSize)))
                    ' PtrToStructure fills the Char arrays in declaration order, so a character's
                    ' offset in str decides its field, e.g. offsets 4 to 33 become Name.
                    Dim tmpData As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType()), HPStruct)
                    FromString = tmpData
                    ' PtrToStructure has already copied every field into managed arrays, so the
                    ' block can be released after the assignment.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, so a 54-byte buffer yields a
            ''' 54-character string; nothing is trimmed and zero bytes stay in the result.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    Dim MemSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Nothing yields a blank record of the full size, 54 spaces here, rather than
                    ' an empty string.
                    If byteArray Is Nothing Then Return New String(Space(1), MemSize)

                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same UTF-16 helper as in M_EMP_PP_EX; the AsString and FromString of this structure
            ''' go through ANSI bytes instead.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim useUnicode As New System.Text.UnicodeEncoding()
                    Return useUnicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct

        ''' <summary>
        ''' Sequential 67-byte layout selected by "QDBI": Dist at bytes 0-2, Code 3-4, Name 5-34,
        ''' NameAbbr 35-42, AuditId 43-50, AuditDate 51-58 and AuditTime 59-66.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Dist takes three characters here against two in HPStruct, and each audit field takes
            ''' eight against four, so the same public values are padded to different widths per
            ''' layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend Dist() As Char

            ''' <UserComment>
            '''EMPLOYMENT TYPE CODE
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Code() As Char

            ''' <UserComment>
            '''EMPLOYMENT TYPE NAME
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend Name() As Char

            ''' <UserComment>
            '''ABBREVIATED NAME
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend NameAbbr() As Char

            ''' <UserComment>
            '''AUDIT - USERID OF CHANGES
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditId() As Char

            ''' <UserComment>
            '''AUDIT - DATE OF CHANGES
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditDate() As Char

            ''' <UserComment>
            '''AUDIT - TIME OF CHANGES
            ''' </UserComment>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshaling path as the HPStruct version, producing a 67-character string for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim MemSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(MemSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, Buffer, 0, MemSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in the HPStruct version, Me only supplies type and size and the parsed value is
            ''' returned for the caller to store.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim MemSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Only the first 67 bytes of the ANSI copy are read, so a shorter str is first
                    ' padded with spaces to a full record, and later characters are ignored.
                    Dim myIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MemSize)))
                    Dim tmpData As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType()), QDBIStruct)
                    FromString = tmpData
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    Dim MemSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' Nothing yields 67 spaces here.
                    If byteArray Is Nothing Then Return New String(Space(1), MemSize)

                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim useUnicode As New System.Text.UnicodeEncoding()
                    Return useUnicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'QDBIStruct

        ''' <summary>
        ''' Kept unpadded; AsString pads it to two characters for HP and three for QDBI, and
        ''' FromString fills it from whatever HPStrToVBStr or DeflateString returns.
        ''' </summary>
        Public Dist As String
        ''' <UserComment>
        '''EMPLOYMENT TYPE CODE
        ''' </UserComment>
        Public Code As String
        ''' <UserComment>
        '''EMPLOYMENT TYPE NAME
        ''' </UserComment>
        Public Name As String
        ''' <UserComment>
        '''ABBREVIATED NAME
        ''' </UserComment>
        Public NameAbbr As String
        ''' <UserComment>
        '''AUDIT - USERID OF CHANGES
        ''' </UserComment>
        Public AuditId As String
        ''' <UserComment>
        '''AUDIT - DATE OF CHANGES
        ''' </UserComment>
        Public AuditDate As Date
        ''' <UserComment>
        '''AUDIT - TIME OF CHANGES
        ''' </UserComment>
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared scratch records reused by every instance: each public AsString overwrites the one
        ''' for its layout before marshaling, each FromString leaves the last parsed record in it,
        ''' and GetSize and ByteArrayToString use them only to measure SizeOf.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' The dummy argument is ignored; a parameter is needed because a Visual Basic structure
        ''' cannot declare a parameterless constructor, and this constructor gives Tag a new object
        ''' and ExtraData an empty dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString and FromString, this test trims and upper-cases first. Lower-case or
        ''' padded "QDBI" therefore returns the QDBI size, 67, not 54.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The branches differ only in which scratch record SizeOf measures; Nothing, an empty
            ' string or any other name such as "HP" all fall to the 54-byte branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Chooses the layout the way GetSize does, pads each string field to its width with
        ''' PadRight, converts date and time through the library routines and returns the scratch
        ''' record as text; e.g. Code "F" becomes "F " and Name "CLERK" becomes CLERK plus 25 spaces
        ''' before VBStrToHPStr receives them.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim tmpStr As String = Trim(UCase(DataFormatString))
            If tmpStr = "QDBI" Then
                Try

                    With sQDBIInt
                        ' A Nothing field is replaced by blanks of the full width; a value longer
                        ' than the width is passed on unshortened, since PadRight only lengthens,
                        ' and VBStrToHPStr decides what happens to the excess.
                        If Me.Dist Is Nothing Then
                            ' In QDBI, Dist goes through InflateString with width 3 and fill "0"
                            ' rather than VBStrToHPStr; FromString reverses this with
                            ' DeflateString at width 2.
                            .Dist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            .Dist = TELTANORNetBase.QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False)
                        End If
                        If Me.Code Is Nothing Then
                            .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2)
                        End If
                        If Me.Name Is Nothing Then
                            .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        Else
                            .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                        End If
                        If Me.AuditId Is Nothing Then
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                        End If
                        ' QDBI stores date and time as eight-character unsigned numeric fields,
                        ' where the HP branch uses VBDateToCOMP and VarToCOMP into four-character
                        ' fields.
                        .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                        .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                    End With
                    ' All seven fields of the scratch record are assigned above before marshaling,
                    ' so nothing left from an earlier call reaches the output.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Dist is two characters here, so "1" is padded to "1 " before conversion.
                        If Me.Dist Is Nothing Then
                            .Dist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .Dist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2)
                        End If
                        If Me.Code Is Nothing Then
                            .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2)
                        End If
                        If Me.Name Is Nothing Then
                            .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        Else
                            .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                        End If
                        If Me.AuditId Is Nothing Then
                            ' The HP audit user id is four characters against eight in QDBI.
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                        End If
                        .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.AuditDate)
                        .AuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                    End With
                    ' Yields 54 characters, laid out as described on HPStruct.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a new M_EMP_TYPE instead of changing Me, so the caller must use the returned
        ''' value; Me's Tag, ExtraData and IsDirty are not carried over, and the result gets a fresh
        ''' Tag and an empty ExtraData.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_EMP_TYPE
            Try

                ' Passing Nothing reaches the one-argument constructor, which is what sets Tag and
                ' ExtraData on the result.
                Dim InternalStruct As New M_EMP_TYPE(Nothing)
                Dim tmpStr As String = Trim(UCase(DataFormatString))
                If tmpStr = "QDBI" Then
                    ' The parsed record is stored back into the shared scratch field before its
                    ' fields are read, replacing whatever the last AsString or FromString left
                    ' there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-character QDBI Dist is read through DeflateString with width 2 and
                    ' fill "0", mirroring InflateString on write; the HP branch reads its
                    ' two-character Dist directly.
                    InternalStruct.Dist = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                    InternalStruct.Code = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    InternalStruct.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    InternalStruct.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    InternalStruct.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' Date and time are read with the unsigned-numeric routines that match
                    ' VBDateToHPUnsignedNum and VarToHPUnsignedNum in AsString.
                    InternalStruct.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    InternalStruct.AuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                Else
                    sHPInt = sHPInt.FromString(str)
                    InternalStruct.Dist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    InternalStruct.Code = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    InternalStruct.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    InternalStruct.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    InternalStruct.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' The COMP readers here match VBDateToCOMP and VarToCOMP used when the HP
                    ' record is written.
                    InternalStruct.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    InternalStruct.AuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End If
                Return InternalStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_EMP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Formats this instance's own fields through AsString with the given format name; the obj
        ''' argument is not read.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new M_EMP_TYPE parsed from str, boxed as the interface type; the instance it
        ''' is called on stays unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure 'M_EMP_TYPE

    Partial Public Structure M_ETHNIC : Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Same Tag, ExtraData and IsDirty members as M_EMP_TYPE; a default-valued M_ETHNIC leaves
        ''' Tag and ExtraData as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' As in M_EMP_TYPE, dummy is ignored and the parameter exists only because a structure
        ''' cannot declare a parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure 'M_ETHNIC
End Class
