' Converts PERPAY master-file records between .NET structure values and fixed-width strings in two
' layouts, chosen by a format name: "QDBI" picks the QDBI layout and any other name picks the HP
' layout. Each record structure keeps its public fields as ordinary .NET types and copies them
' into a private sequential-layout structure of fixed-size ANSI char arrays. That structure is
' marshalled through unmanaged memory and the bytes are turned into a string, one character per
' byte. Reading runs the other way: the text is padded to the layout size, marshalled into the
' private structure, and each field is converted back. M_COMMENT_TYPE keeps one shared scratch
' instance per layout, so its conversions overwrite common state, and each Catch block shows a
' message box before rethrowing as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_CERTIF_TYPE
        Implements IMasterfileRetriever
        '
        'Structure Layout for HP3000 Data Structures.
        '
        <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=0, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' Fields are marshalled in declaration order with no gaps (Pack 1) and one byte per
            ''' Char (CharSet.Ansi), so the record is 2+30+8+4+4+4 = 52 bytes. Changing a SizeConst
            ''' or the field order moves every offset after it and changes the record length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ''' <summary>
            ''' The three audit fields take 4 characters each in this layout against 8 in
            ''' QDBIStruct, which accounts for the 12-byte gap between the two record lengths.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            '
            'Function to convert HP structure to a string.
            '
            Friend Function AsString() As String
                ' Produces the raw record by marshalling the structure into a fresh unmanaged
                ' block of exactly Marshal.SizeOf bytes and copying that block into a managed byte
                ' array. Each byte then becomes one character, so the string is 52 characters long
                ' for this layout.
                Try
                    '
                    'Declare Local Variables.
                    '
                    Dim Size As Integer
                    Dim Dest As IntPtr
                    Dim MyStr() As Byte
                    '
                    'Initialize Local Variables.
                    '
                    Size = Marshal.SizeOf(Me)
                    ' MyStr gets indexes 0 to Size - 1, which is exactly the count that
                    ' Marshal.Copy fills below.
                    ReDim MyStr(Marshal.SizeOf(Me) - 1)
                    '
                    'Allocate Memory on the unmanaged heap.
                    '
                    Dest = Marshal.AllocHGlobal(Size)
                    '
                    'Copy structure from managed to unmanaged memory.
                    '
                    Try
                        ' StructureToPtr writes each ByValArray field into its fixed slot of Dest.
                        ' The Finally frees Dest whether this call or the copy throws, so the
                        ' block does not outlive the method.
                        Marshal.StructureToPtr(Me, Dest, True)
                        '
                        'Copy from unmanaged memory to the byte array MyStr().
                        '
                        Marshal.Copy(Dest, MyStr, 0, Size)
                        '
                        'Free the allocated memory on the unmanaged heap.
                        '
                    Finally
                        Marshal.FreeHGlobal(Dest)
                    End Try
                    '
                    'Return the HP structure as a string.
                    '
                    AsString = ByteArrayToString(MyStr)
                Catch ex As Exception
                    ' The error is shown to the user first and then rethrown as
                    ' ApplicationException, whose text carries the original message and stack
                    ' trace. Callers therefore catch ApplicationException rather than the original
                    ' exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
                ' Returns the value assigned through the function name above; when the Catch
                ' rethrows, control does not reach this line.
                Return AsString
            End Function
            '
            'Function to convert a string into an HP structure.
            '
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Builds a new HPStruct from text and leaves Me unchanged; Me supplies only the
                ' layout size and runtime type.
                Try
                    Dim Size As Integer
                    Size = Marshal.SizeOf(Me)
                    ' A Nothing str is passed on as it is, because PadRight cannot be called on
                    ' Nothing. Text longer than 52 characters is not cut here, and its surplus is
                    ' simply not read.
                    Dim x As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes from the ANSI copy, so a
                    ' shorter str is first padded with spaces to the whole record, 52 characters
                    ' for this layout. The result holds its own copy of the bytes, which is why
                    ' the buffer can be freed on the next line.
                    Dim y As HPStruct = CType(Marshal.PtrToStructure(x, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(x)
                    FromString = y
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End Function
            '
            'Function to convert Byte Array to a String.
            '
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Maps each byte to one character with Chr, so the string has as many characters
                ' as the array has bytes; for example, 52 bytes from AsString give 52 characters.
                ' Bytes below 128 map to the same ASCII character, and higher values go through
                ' the current ANSI code page.
                Try
                    Dim ObjSize As Integer
                    ' ObjSize matters only when the array is Nothing; in that case the result is a
                    ' run of ObjSize spaces.
                    ObjSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) supplies the single space used as the fill character for New
                        ' String.
                        ByteArrayToString = New String(Space(1), ObjSize)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each Str As Byte In byteArray
                        sb.Append(Chr(Str))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End Function
            '
            'Function to convert string to a byte array.
            '
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' UnicodeEncoding gives UTF-16 little-endian bytes, two per character and without
                ' a byte-order mark, so "AB" becomes 4 bytes. That is not the reverse of
                ' ByteArrayToString, which reads one byte per character. A Nothing str makes
                ' GetBytes throw, and the error lands in the Catch below.
                Try
                    Dim regEnc As New System.Text.UnicodeEncoding
                    StringToByteArray = regEnc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        '
        'Structure Layout for QDBI Data Structures.
        '
        <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=0, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Uses the same field order as HPStruct but with 8-character audit fields, so the
            ''' record is 2+30+8+8+8+8 = 64 bytes. The padding in FromString and the length of the
            ''' string from AsString both follow this total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            '
            'Function to convert QDBI structure to a string.
            '
            Friend Function AsString() As String
                ' Follows the same marshalling path as the HP layout: the structure is copied into
                ' an unmanaged block, the block is copied into bytes, and the bytes become a
                ' 64-character string.
                Try
                    '
                    'Declare Local Variables.
                    '
                    Dim Size As Integer
                    Dim Dest As IntPtr
                    Dim MyStr() As Byte
                    '
                    'Initialize Local Variables.
                    '
                    Size = Marshal.SizeOf(Me)
                    ReDim MyStr(Marshal.SizeOf(Me) - 1)
                    '
                    'Allocate Memory on the unmanaged heap.
                    '
                    Dest = Marshal.AllocHGlobal(Size)
                    '
                    'Copy structure from managed to unmanaged memory.
                    '
                    Try
                        ' As in the HP layout, Dest is freed in the Finally below even when
                        ' StructureToPtr or Marshal.Copy throws.
                        Marshal.StructureToPtr(Me, Dest, True)
                        '
                        'Copy from unmanaged memory to the byte array MyStr().
                        '
                        Marshal.Copy(Dest, MyStr, 0, Size)
                        '
                        'Free the allocated memory on the unmanaged heap.
                        '
                    Finally
                        Marshal.FreeHGlobal(Dest)
                    End Try
                    '
                    'Return the QDBI structure as a string.
                    '
                    AsString = ByteArrayToString(MyStr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
                Return AsString
            End Function
            '
            'Function to convert a string into a QDBI structure.
            '
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Me's own field values are never read here; only its layout size and runtime type
                ' are used to build the returned value.
                Try
                    Dim Size As Integer
                    Size = Marshal.SizeOf(Me)
                    Dim x As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' Same rule as the HP layout: a shorter str is padded with spaces to the 64
                    ' characters of the QDBI record.
                    Dim y As QDBIStruct = CType(Marshal.PtrToStructure(x, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(x)
                    FromString = y
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End Function
            '
            'Function to convert Byte Array to a String.
            '
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim ObjSize As Integer
                    ' The fallback for a Nothing array uses the size of sQDBIInt, so it yields
                    ' that many spaces.
                    ObjSize = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), ObjSize)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each Str As Byte In byteArray
                        sb.Append(Chr(Str))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End Function
            '
            'Function to convert string to a byte array.
            '
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Gives two bytes per character, as in the HP version, and so does not mirror
                    ' ByteArrayToString.
                    Dim regEnc As New System.Text.UnicodeEncoding
                    StringToByteArray = regEnc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY" _
                            & " and structure>M_CERTIF_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure M_COMMENT_TYPE
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag, ExtraData and IsDirty take no part in AsString or FromString. Only the seven fields
        ''' from Dist to AuditTime are written to or read from a record.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Dist is written as 2 characters in the HP layout. For QDBI it is padded to 3 and passed
        ''' through InflateString. FromString reads the QDBI value back through DeflateString at
        ''' width 2.
        ''' </summary>
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are stored as encoded numbers, not padded text. The HP layout
        ''' uses VBDateToCOMP and VarToCOMP, and QDBI uses VBDateToHPUnsignedNum and
        ''' VarToHPUnsignedNum; the matching readers in FromString decode them.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        ''' <summary>
        ''' These are shared scratch buffers: every M_COMMENT_TYPE value, on every thread, fills and
        ''' reads the same two instances. A record built by AsString or parsed by FromString stays
        ''' in them only until the next call of either method.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this overload is the way to
        ''' create Tag and ExtraData; the argument is never read. Every other field starts at its
        ''' default.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of the chosen layout, which is also the length of the
        ''' string from AsString and the width FromString pads to. The HP fields declared in this
        ''' file total 54.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "QDBI" in any case and with
            ' surrounding spaces gives the QDBI size; anything else, including Nothing, gives
            ' the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The QDBI and HP branches differ only in which scratch structure is measured
                    ' and in the GetSizeQDBI or GetSizeMPE label shown in the message.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY" _
                            & " and structure>M_COMMENT_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY" _
                            & " and structure>M_COMMENT_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY" _
                            & " and structure>M_COMMENT_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY" _
                            & " and structure>M_COMMENT_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this value by loading each field into the shared scratch structure for the
        ''' format and then calling that structure's own AsString. Any name that is not "QDBI" after
        ''' trimming and upper-casing, Nothing included, takes the HP branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim$(UCase$(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each text field is padded to its slot width before conversion, and a
                            ' Nothing field becomes that many spaces, so the converter always gets
                            ' a full-width string; for example, Code "A" becomes "A " for the
                            ' 2-character slot.
                            If Not Dist Is Nothing Then
                                ' Dist is widened to 3 here, unlike the 2-character Dist of the HP
                                ' branch, and then goes through InflateString with width 3 and
                                ' fill argument "0".
                                .Dist = CType(InflateString(Dist.PadRight(3), 3, "0", False), Char())
                            Else
                                .Dist = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If Not Code Is Nothing Then
                                .Code = CType(VBStrToHPStr(Code.PadRight(2), 2), Char())
                            Else
                                .Code = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Name Is Nothing Then
                                .Name = CType(VBStrToHPStr(Name.PadRight(30), 30), Char())
                            Else
                                .Name = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Not NameAbbr Is Nothing Then
                                .NameAbbr = CType(VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                            Else
                                .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If Not AuditId Is Nothing Then
                                ' AuditId takes 8 characters in QDBI and 4 in the HP branch below.
                                .AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Dates and times skip the padding step and go straight to the numeric
                            ' encoders. AuditTime is passed with the arguments 8 and 0 in both
                            ' branches.
                            .AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
                            .AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        End With
                        ' The scratch structure keeps these values after the call, and the next
                        ' AsString or FromString on any M_COMMENT_TYPE replaces them.
                        AsString = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY" _
                                & " and structure>M_COMMENT_TYPE.  message>" _
                                & ex.Message.ToString _
                                & "<stacktrace>" _
                                & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY" _
                                & " and structure>M_COMMENT_TYPE.  message>" _
                                & ex.Message.ToString _
                                & "<stacktrace>" _
                                & ex.StackTrace.ToString)
                    End Try
                ' Every other format name, including an empty one, writes the HP layout.
                Case Else
                    Try
                        With sHPInt
                            If Not Dist Is Nothing Then
                                .Dist = CType(VBStrToHPStr(Dist.PadRight(2), 2), Char())
                            Else
                                .Dist = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Code Is Nothing Then
                                .Code = CType(VBStrToHPStr(Code.PadRight(2), 2), Char())
                            Else
                                .Code = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Name Is Nothing Then
                                .Name = CType(VBStrToHPStr(Name.PadRight(30), 30), Char())
                            Else
                                .Name = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Not NameAbbr Is Nothing Then
                                .NameAbbr = CType(VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                            Else
                                .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If Not AuditId Is Nothing Then
                                .AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' VBDateToCOMP and VarToCOMP fill the 4-character AuditDate and
                            ' AuditTime slots of HPStruct.
                            .AuditDate = CType(VBDateToCOMP(AuditDate), Char())
                            .AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())
                        End With
                        AsString = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY" _
                                & " and structure>M_COMMENT_TYPE.  message>" _
                                & ex.Message.ToString _
                                & "<stacktrace>" _
                                & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY" _
                                & " and structure>M_COMMENT_TYPE.  message>" _
                                & ex.Message.ToString _
                                & "<stacktrace>" _
                                & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses str into a new M_COMMENT_TYPE and leaves Me untouched. The result comes from the
        ''' one-argument constructor, so Tag and ExtraData are fresh objects and IsDirty is False
        ''' whatever the source held.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_COMMENT_TYPE
            Try
                Dim x As New M_COMMENT_TYPE(Nothing)
                Dim MyFmt As String
                MyFmt = Trim$(UCase$(DataFormatString))
                If MyFmt = "QDBI" Then
                    ' The parsed record replaces the shared scratch value, padded to that layout's
                    ' size by the nested FromString, and each field below is read from that shared
                    ' copy.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Dist is read through DeflateString with width 2 and "0", pairing with the
                    ' 3-wide InflateString write in AsString. The other text fields go through
                    ' HPStrToVBStr.
                    x.Dist = DeflateString(CStr(sQDBIInt.Dist), 2, "0", True)
                    x.Code = HPStrToVBStr(CStr(sQDBIInt.Code))
                    x.Name = HPStrToVBStr(CStr(sQDBIInt.Name))
                    x.NameAbbr = HPStrToVBStr(CStr(sQDBIInt.NameAbbr))
                    x.AuditId = HPStrToVBStr(CStr(sQDBIInt.AuditId))
                    ' The numeric decoders pair with the encoders in AsString: HPUnsignedNum
                    ' readers for QDBI here and COMP readers for HP below.
                    x.AuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.AuditDate))
                    x.AuditTime = HPUnsignedNumToVar(CStr(sQDBIInt.AuditTime), 0)
                Else
                    ' Any format name other than QDBI is read with the HP layout, which is the
                    ' same rule AsString uses.
                    sHPInt = sHPInt.FromString(str)
                    x.Dist = HPStrToVBStr(CStr(sHPInt.Dist))
                    x.Code = HPStrToVBStr(CStr(sHPInt.Code))
                    x.Name = HPStrToVBStr(CStr(sHPInt.Name))
                    x.NameAbbr = HPStrToVBStr(CStr(sHPInt.NameAbbr))
                    x.AuditId = HPStrToVBStr(CStr(sHPInt.AuditId))
                    x.AuditDate = COMPToVBDate(CStr(sHPInt.AuditDate))
                    x.AuditTime = COMPToVar(CStr(sHPInt.AuditTime), 0)
                End If

                FromString = x
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY" _
                        & " and structure>M_COMMENT_TYPE.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY" _
                        & " and structure>M_COMMENT_TYPE.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" _
                        & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the result is always this value's own AsString for the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed structure boxed as IMasterfileRetriever. Callers must unbox it to
        ''' M_COMMENT_TYPE to reach the fields, and changes to that copy do not reach Me.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        '
        'Structure Layout for HP3000 Data Structures.
        '
        <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=0, CharSet:=CharSet.Ansi)>
        Partial Private Structure HPStruct
            ''' <summary>
            ''' This HPStruct puts a 2-character Dist before Code, so the fields declared here total
            ''' 2+2+30+8+4+4+4 = 54 bytes, packed with no gaps and one byte per Char. AsString in
            ''' M_COMMENT_TYPE pads each value to these widths before conversion.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            '
            'Function to convert HP structure to a string.
            '
            Friend Function AsString() As String
                ' Marshals this structure into unmanaged memory, copies the bytes out and turns
                ' them into a string of one character per byte, following the same path as the
                ' HPStruct of M_CERTIF_TYPE.
                Try
                    '
                    'Declare Local Variables.
                    '
                    Dim Size As Integer
                    Dim Dest As IntPtr
                    Dim MyStr() As Byte
                    '
                    'Initialize Local Variables.
                    '
                    Size = Marshal.SizeOf(Me)
                    ReDim MyStr(Marshal.SizeOf(Me) - 1)
                    '
                    'Allocate Memory on the unmanaged heap.
                    '
                    Dest = Marshal.AllocHGlobal(Size)
                    '
                    'Copy structure from managed to unmanaged memory.
                    '
                    Try
                        ' Dest is freed in the Finally even when StructureToPtr or the copy
                        ' throws, so no unmanaged block is left behind on error.
                        Marshal.StructureToPtr(Me, Dest, True)
                        '
                        'Copy from unmanaged memory to the byte array MyStr().
                        '
                        Marshal.Copy(Dest, MyStr, 0, Size)
                        '
                        'Free the allocated memory on the unmanaged heap.
                        '
                    Finally
                        Marshal.FreeHGlobal(Dest)
                    End Try
                    '
                    'Return the HP structure as a string.
                    '
                    AsString = ByteArrayToString(MyStr)
                Catch ex As Exception
                    ' Shows the error, then rethrows it as ApplicationException with the original
                    ' message and stack trace in its text, labelled with M_COMMENT_TYPE.
                    MsgBox("Error in Internal AsString.  Class>PERPAY" _
                            & " and structure>M_COMMENT_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY" _
                            & " and structure>M_COMMENT_TYPE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" _
                            & ex.StackTrace.ToString)
                End Try
                ' Returns the string assigned through the function name, and is reached only when
                ' no exception was thrown.
                Return AsString
            End Function
        End Structure
    End Structure

End Class
