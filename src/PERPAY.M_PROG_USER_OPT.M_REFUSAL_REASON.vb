' Converts PERPAY masterfile records between their field form and fixed-width text records in one
' of two layouts, picked by a format name: "QDBI" selects the database layout and any other name
' selects the HP layout. For M_PROG_USER_OPT, the public AsString copies each field through
' QSSHPNET converters into a shared nested layout structure. That structure's own AsString
' marshals it to unmanaged memory and reads the bytes back as characters, and FromString runs the
' same path in reverse into a new record. The two shared layout structures are overwritten on
' every call, so filling and reading one must run as a single sequence. M_REFUSAL_REASON gets a
' constructor that creates its holder objects and a size query for each layout. Each failing step
' shows a message box with the error text and stack trace, then throws an ApplicationException
' carrying the same text.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


#Region " Structures "
    Partial Public Structure M_PROG_USER_OPT
        Implements IMasterfileRetriever


        ''' <summary>
        ''' HP layout with seven character fields back to back in declaration order, 2+6+8+50+4+4+4
        ''' = 78 bytes: Di at offsets 0-1, Prog 2-7, User 8-15, Data 16-65, AuditId 66-69, AuditDate
        ''' 70-73 and AuditTime 74-77.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Di() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Prog() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend User() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Data() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ''' <summary>
            ''' Serializes the layout by marshaling it into an unmanaged block of exactly its
            ''' marshaled size, copying that block into a byte array and turning each byte into one
            ''' character, so the result has SizeOf characters, 78 here.
            ''' </summary>
            Friend Function AsString() As String
                'Create byte array to copy structure to.
                Dim i As Integer
                Dim arr() As Byte
                Dim ptr As IntPtr

                Try
                    'initialize byte array with structure data.
                    i = Marshal.SizeOf(Me)
                    ' VB upper bounds are inclusive, so i - 1 gives exactly i elements for
                    ' Marshal.Copy to fill.
                    ReDim arr(i - 1)

                    'initialize unmanaged memory to hold the struct.
                    ptr = Marshal.AllocHGlobal(i)

                    'copy the struct to unmanaged memory.
                    Try
                        ' With LayoutKind.Sequential the fields land in declaration order, which
                        ' the fixed offsets of the text record rely on.
                        Marshal.StructureToPtr(Me, ptr, True)

                        'copy the struct from unmanaged memory to the byte array.
                        Marshal.Copy(ptr, arr, 0, i)

                        'free the unmanaged memory.
                    Finally
                        ' Freed in Finally so the block is released even when StructureToPtr or
                        ' Copy throws; the outer Catch then reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    'return string representation of byte array.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The dialog is shown before the throw, so even a caller that catches the
                    ' ApplicationException has already displayed it; the new exception keeps the
                    ' message text but not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            '
            Friend Function FromString(ByVal str As String) As M_PROG_USER_OPT.HPStruct
                'return structure that is represented by string.
                Dim i As Integer
                ' Rebuilds a layout from text by copying the string into unmanaged memory as ANSI
                ' bytes and letting PtrToStructure fill the fields in order; the instance it runs
                ' on supplies only its type and size.
                Dim ptr As IntPtr
                Dim tmp As HPStruct

                Try

                    'get the number of bytes in the struct.
                    i = Marshal.SizeOf(Me)

                    ' PadRight only lengthens, so a 100-character str is copied whole and only its
                    ' first 78 bytes are read into the fields, while a 60-character str leaves
                    ' AuditId, AuditDate, AuditTime and the tail of Data as spaces.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' PtrToStructure reads Marshal.SizeOf(HPStruct) bytes from the copied text,
                    ' one per byte in field order, so a shorter str was padded with spaces to 78
                    ' characters.
                    tmp = CType(Marshal.PtrToStructure(ptr, CType(Me, Object).GetType), HPStruct)

                    'free the unmanaged memory.
                    Marshal.FreeHGlobal(ptr)


                    'return the structure.
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            'Helper functions.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim byteString As StringBuilder

                Try

                    ' The size of the shared HP layout is used only in the Nothing case below,
                    ' where it yields a blank string of the full record width.
                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)

                    ' A Nothing array gives a blank record of full width instead of an empty
                    ' string; AsString always allocates arr before calling here.
                    If byteArray Is Nothing Then
                        'Pad the return value to the size of the structure with spaces.
                        Return New String(Chr(32), structSize)
                    End If

                    byteString = New StringBuilder
                    Dim i As Byte
                    For Each i In byteArray
                        ' Chr maps byte values 0-127 to the matching ASCII character; values from
                        ' 128 up are decoded through the current culture's ANSI code page, so
                        ' their text depends on machine settings.
                        byteString.Append(Chr(i))

                    Next

                    Return byteString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so a
            ''' 78-character string gives 156 bytes, unlike the one-byte-per-character form used by
            ''' AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.Encoding = New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure
        '
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            ''' <summary>
            ''' Database layout of 3+6+8+50+8+8+8 = 91 bytes: Di 0-2, Prog 3-8, User 9-16, Data
            ''' 17-66, AuditId 67-74, AuditDate 75-82, AuditTime 83-90; Di is one character wider
            ''' and each audit field twice as wide as in the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Di() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Prog() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend User() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Data() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshal-and-copy path as the HP AsString, producing a 91-character string.
            ''' </summary>
            Friend Function AsString() As String
                'Create byte array to copy structure to.
                Dim i As Integer
                Dim arr() As Byte
                Dim ptr As IntPtr

                Try
                    'initialize byte array with structure data.
                    i = Marshal.SizeOf(Me)
                    ReDim arr(i - 1)

                    'initialize unmanaged memory to hold the struct.
                    ptr = Marshal.AllocHGlobal(i)

                    'copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)

                        'copy the struct from unmanaged memory to the byte array.
                        Marshal.Copy(ptr, arr, 0, i)

                        'free the unmanaged memory.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    'return string representation of byte array.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            '
            Friend Function FromString(ByVal str As String) As M_PROG_USER_OPT.QDBIStruct
                'return structure that is represented by string.
                Dim i As Integer
                ' Same parsing path as the HP FromString; a shorter str is padded to 91 and only
                ' the first 91 bytes are read.
                Dim ptr As IntPtr
                Dim tmp As QDBIStruct

                Try

                    'get the number of bytes in the struct.
                    i = Marshal.SizeOf(Me)

                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' Same rule as the HP layout: str is read one character per byte in QDBI
                    ' field order, and a shorter str was padded with spaces to 91 characters.
                    tmp = CType(Marshal.PtrToStructure(ptr, CType(Me, Object).GetType), QDBIStruct)

                    'free the unmanaged memory.
                    Marshal.FreeHGlobal(ptr)


                    'return the structure.
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            'Helper functions.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim byteString As StringBuilder

                Try

                    ' Used only when byteArray is Nothing, to return 91 spaces so the record keeps
                    ' the database width.
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        'Pad the return value to the size of the structure with spaces.
                        Return New String(Chr(32), structSize)
                    End If

                    byteString = New StringBuilder
                    Dim i As Byte
                    For Each i In byteArray
                        byteString.Append(Chr(i))

                    Next

                    Return byteString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same as the HP helper: UTF-16 bytes, two per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.Encoding = New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure
        '

        '

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Fills the shared layout for the chosen format from this record's fields and returns
            ' that layout's text, 91 characters for QDBI and 78 for any other format name.
            Dim sDfs As String

            ' Trim and UCase make the match ignore case and surrounding spaces, so " qdbi "
            ' selects the database layout, while Nothing, an empty name or any other text goes to
            ' the HP layout.
            sDfs = Trim(UCase(DataFormatString))

            If sDfs = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Di is padded to 3 and passed to InflateString with width 3 and a "0"
                        ' fill; a Nothing Di is replaced by three spaces, so the converter always
                        ' gets a value.
                        If Not Di Is Nothing Then .Di = QSSHPNET.InflateString(Di.PadRight(3), 3, "0", False).ToCharArray Else .Di = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray

                        ' Each text field follows the same pattern: pad on the right, convert to
                        ' the layout width with VBStrToHPStr and take the characters; a Nothing
                        ' field becomes spaces, so a record with unset strings still serializes.
                        If Not Prog Is Nothing Then .Prog = QSSHPNET.VBStrToHPStr(Prog.PadRight(6), 6).ToCharArray Else .Prog = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not User Is Nothing Then .User = QSSHPNET.VBStrToHPStr(User.PadRight(1), 8).ToCharArray Else .User = QSSHPNET.VBStrToHPStr(Space(1), 8).ToCharArray
                        If Not Data Is Nothing Then .Data = QSSHPNET.VBStrToHPStr(Data.PadRight(50), 50).ToCharArray Else .Data = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                        If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        ' In the database layout the audit values go through the unsigned-number
                        ' converters, while the HP branch uses the COMP converters, so the same
                        ' record yields different bytes in these two fields.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate).ToCharArray
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray

                    End With
                    ' Serialization comes after all seven fields are set, because until each one
                    ' is overwritten the shared layout still holds the values of the previous
                    ' call.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    ' An error raised inside the nested AsString also reaches this Catch, so the
                    ' user sees a second message box and the exception is wrapped a second time.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' HP widths are Di 2, Prog 6, User 8, Data 50 and AuditId 4; a Nothing
                        ' field becomes spaces of that width.
                        If Not Di Is Nothing Then .Di = QSSHPNET.VBStrToHPStr(Di.PadRight(2), 2).ToCharArray Else .Di = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not Prog Is Nothing Then .Prog = QSSHPNET.VBStrToHPStr(Prog.PadRight(6), 6).ToCharArray Else .Prog = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not User Is Nothing Then .User = QSSHPNET.VBStrToHPStr(User.PadRight(8), 8).ToCharArray Else .User = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        If Not Data Is Nothing Then .Data = QSSHPNET.VBStrToHPStr(Data.PadRight(50), 50).ToCharArray Else .Data = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                        If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate).ToCharArray
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0).ToCharArray
                    End With
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If


        End Function

        ''' <summary>
        ''' Parses str in the chosen layout into the shared structure and converts each field into a
        ''' new record; the record this is called on is not changed, and members of recTmp not read
        ''' from the layout keep their default values.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PROG_USER_OPT
            Dim recTmp As New M_PROG_USER_OPT
            Dim sDfs As String

            Try
                sDfs = Trim(UCase(DataFormatString))
                If sDfs = "QDBI" Then
                    ' The layout's FromString needs an instance only for its type and size, so the
                    ' shared structure serves as both source and target.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' Di is narrowed from the 3-character database field to 2 characters with
                        ' DeflateString and "0", the reverse of the 2-to-3 change that
                        ' InflateString makes in AsString.
                        recTmp.Di = QSSHPNET.DeflateString(.Di, 2, "0", True)
                        recTmp.Prog = QSSHPNET.HPStrToVBStr(.Prog)
                        recTmp.User = QSSHPNET.HPStrToVBStr(.User)
                        recTmp.Data = QSSHPNET.HPStrToVBStr(.Data)
                        recTmp.AuditId = QSSHPNET.HPStrToVBStr(.AuditId)
                        recTmp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(.AuditDate)
                        recTmp.AuditTime = QSSHPNET.HPUnsignedNumToVar(.AuditTime, 0)
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        recTmp.Di = QSSHPNET.HPStrToVBStr(.Di)
                        recTmp.Prog = QSSHPNET.HPStrToVBStr(.Prog)
                        recTmp.User = QSSHPNET.HPStrToVBStr(.User)
                        recTmp.Data = QSSHPNET.HPStrToVBStr(.Data)
                        recTmp.AuditId = QSSHPNET.HPStrToVBStr(.AuditId)
                        ' The audit date and time are read back through the COMP converters,
                        ' matching how the HP branch of AsString wrote them.
                        recTmp.AuditDate = QSSHPNET.COMPToVBDate(.AuditDate)
                        recTmp.AuditTime = QSSHPNET.COMPToVar(.AuditTime, 0)
                    End With
                End If

                ' Assigning to the function name sets the return value; this line runs only after
                ' every field conversion succeeded.
                FromString = recTmp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Fulfils the interface by serializing this record in the named format through the public
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed record is returned boxed as IMasterfileRetriever, so callers get a copy and
        ''' must cast back to M_PROG_USER_OPT to read its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
    '
    Partial Public Structure M_REFUSAL_REASON
        Implements IMasterfileRetriever

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this constructor takes a string
        ''' argument that only selects it; it is the shown path that creates Tag and ExtraData, and
        ''' a record made with plain New M_REFUSAL_REASON leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of System.String, System.Object)
        End Sub
        ''' <summary>
        ''' Tag and ExtraData hold references, so copies of the structure share the same objects.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of System.String, System.Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The layout buffers are shared by every M_REFUSAL_REASON value and created once for the
        ''' type; GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        '
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, as in AsString, so other casing or
            ' surrounding spaces still select the database size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the marshaled byte count of the layout, which is the
                    ' length of its serialized text, not the managed size of the structure.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_REFUSAL_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_REFUSAL_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format name, including an empty one or Nothing, gets the HP layout
                    ' size.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_REFUSAL_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_REFUSAL_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        '

    End Structure
#End Region


End Class
