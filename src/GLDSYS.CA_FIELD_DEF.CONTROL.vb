' Converts records between fixed-width text and CA_FIELD_DEF values, using one of two byte layouts
' chosen by a format name: "QDBI" picks the 101-character QDBIStruct layout and any other name
' picks the 86-character HPStruct layout. Text goes into a nested layout through its FromString,
' which copies it into unmanaged memory and reads it back slot by slot. CA_FIELD_DEF.FromString
' then turns each fixed-width char array into a typed member through QSSHPNET helpers. The nested
' AsString methods do the reverse byte copy. Parsed layouts are kept in shared fields, so each
' parse replaces the record left by the one before. CONTROL holds another record's fields and
' reports the byte width of its own layouts.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETSharedDefinitions.ErrorHandler
Partial Public Class GLDSYS

#Region "DB Data Structures"

    Partial Public Structure CA_FIELD_DEF
        Implements IMasterfileRetriever


#Region "Declarations"

#End Region


        ''' <summary>
        ''' Builds a new CA_FIELD_DEF from one fixed-width record. The instance it is called on
        ''' keeps its fields, but the shared layout field for the chosen format is overwritten. Any
        ''' error is shown in a message box and then rethrown as an ApplicationException carrying
        ''' the original message and stack trace; the original exception is not attached as the
        ''' inner exception.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As CA_FIELD_DEF
            Try
                Dim origdata As New CA_FIELD_DEF
                ' UCase of Nothing gives an empty string, so a missing format name, an empty one
                ' or any unknown text takes the HP branch, while " qdbi" still counts as QDBI.
                Dim tempstr As String = Trim(UCase(DataFormatString))

                If tempstr = "QDBI" Then
                    ' The parse result is stored in the shared sQDBIInt rather than a local, so it
                    ' stays there after this call until the next QDBI parse.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' DiNo is three characters in QDBIStruct against two in HPStruct, so this
                    ' branch converts it through DeflateString with the arguments 2, "0" and True
                    ' rather than through HPStrToVBStr.
                    origdata.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                    ' YrNo is four characters in QDBIStruct and two in HPStruct; this branch uses
                    ' QDBIYearToVBStr with "XX", where the HP branch uses a plain string copy.
                    origdata.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                    origdata.FieldNo = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldNo)
                    origdata.FieldLink = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldLink)
                    origdata.FieldValue = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue)
                    origdata.Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                    origdata.NameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                    origdata.Reference = QSSHPNET.HPStrToVBStr(sQDBIInt.Reference)
                    origdata.Kind = QSSHPNET.HPStrToVBStr(sQDBIInt.Kind)
                    origdata.GlType = QSSHPNET.HPStrToVBStr(sQDBIInt.GlType)
                    origdata.Usage = QSSHPNET.HPStrToVBStr(sQDBIInt.Usage)
                    ' The QDBI audit date fills eight characters and is read as an unsigned number
                    ' by HPUnsignedNumToVBDate. The HP layout stores it in four characters and
                    ' converts it with COMPToVBDate, so the two encodings are not interchangeable.
                    origdata.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    ' The time is read with no decimals and converted to fit the Integer
                    ' AuditTime field.
                    origdata.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    origdata.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                Else
                    ' Every format name other than QDBI lands here, including unknown ones, and
                    ' the text is parsed as the 86-character layout into the shared sHPInt.
                    sHPInt = sHPInt.FromString(str)

                    origdata.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                    origdata.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                    origdata.FieldNo = QSSHPNET.HPStrToVBStr(sHPInt.FieldNo)
                    origdata.FieldLink = QSSHPNET.HPStrToVBStr(sHPInt.FieldLink)
                    origdata.FieldValue = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue)
                    origdata.Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                    origdata.NameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                    origdata.Reference = QSSHPNET.HPStrToVBStr(sHPInt.Reference)
                    origdata.Kind = QSSHPNET.HPStrToVBStr(sHPInt.Kind)
                    origdata.GlType = QSSHPNET.HPStrToVBStr(sHPInt.GlType)
                    origdata.Usage = QSSHPNET.HPStrToVBStr(sHPInt.Usage)
                    ' The four-character audit date and time go through the COMP converters, which
                    ' match the narrower slots of HPStruct. The time gets the same 0 argument as
                    ' in the QDBI branch.
                    origdata.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                    origdata.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                    origdata.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                End If

                ' The structure is returned by value, so the caller gets its own copy of origdata.
                Return origdata
            Catch ex As Exception
                ' MsgBox blocks the calling thread until the user dismisses it, so a failed parse
                ' waits on the user before the exception is raised.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The text is built from this instance through AsString with the same format name. The obj
        ''' argument is not read, so to serialize a different record, call this on that record.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new CA_FIELD_DEF boxed as IMasterfileRetriever. The receiving instance keeps
        ''' its own fields, so the caller must use the return value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


#Region "Structures for C Routine Integration"

        ''' <summary>
        ''' Sequential layout with Pack 1 places the fields back to back with no padding, and the
        ''' default ANSI character set marshals each Char as one byte. The record is therefore
        ''' 2+2+2+8+8+30+8+8+2+2+2+4+4+4 = 86 bytes wide. Changing any SizeConst or the field order
        ''' changes the width and the position of every later field.
        ''' </summary>
        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct

            ''' <summary>
            ''' Each ByValArray field is a fixed slot of SizeConst characters, and the order of
            ''' declaration is the order of the fields in the record text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DiNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend YrNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend FieldNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend FieldLink() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend FieldValue() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>
            Friend Name() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend NameAbbr() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend Reference() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Kind() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend GlType() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Usage() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditDate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditTime() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditId() As Char

            ''' <summary>
            ''' Serializes this layout as one character per byte. The structure is marshaled into a
            ''' fresh unmanaged block of SizeOf bytes, copied into a managed array, and then turned
            ''' into text by ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim Ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(Ptr, Bytes, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try

                    Return ByteArrayToString(Bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads one record from text and returns a new HPStruct. Me supplies only the size and
            ''' the type, so its own fields are not changed.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record width from this buffer, so a shorter
                    ' str is first padded with spaces to 86 characters, and any extra
                    ' characters are ignored. StringToHGlobalAnsi narrows each character to one
                    ' ANSI byte before the read.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure fills each slot from consecutive bytes in declaration order,
                    ' so offsets follow the running widths; for example, Name covers bytes 22
                    ' through 51.
                    Dim parsedStruc As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return parsedStruc
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The size is used only when byteArray is Nothing. In that case the result is size
            ''' spaces, 86 for this layout, because Space(1) converts to a single space character.
            ''' Otherwise each byte becomes exactly one character through Chr, so a full record
            ''' gives an 86-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Return a one-space string if there is no data.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    ' Convert each byte into the appropriate character.
                    Dim sb As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character (UTF-16 little-endian, no byte
            ''' order mark). Its output is twice the string length and does not match the
            ''' one-byte-per-character form used by AsString and FromString. A Nothing str raises an
            ''' error that is reported and rethrown like the others.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The packing rules are the same as for HPStruct, but the wider DiNo, YrNo and audit slots
        ''' make this record 3+4+2+8+8+30+8+8+2+2+2+8+8+8 = 101 bytes. Neither format can be read
        ''' with the other's layout.
        ''' </summary>
        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend DiNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend YrNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend FieldNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend FieldLink() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend FieldValue() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>
            Friend Name() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend NameAbbr() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend Reference() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Kind() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend GlType() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Usage() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditDate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditTime() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditId() As Char

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString, giving one character for
            ''' each of the 101 bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(Ptr, Bytes, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try

                    Return ByteArrayToString(Bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size As Integer
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Same rule as the HP layout, but here a shorter str is padded to 101 characters.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Offsets differ from HPStruct from the second field onward; for example, Name
                    ' starts at byte 25 here instead of 22.
                    Dim parsedStruc As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return parsedStruc
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String ' Used in QDBI conversion only
                Try
                    ' With no bytes the result is 101 spaces, the width of a blank QDBI record.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' Return a one-space string if there is no data.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    ' Convert each byte into the appropriate character.
                    Dim sb As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Like the HP version, this yields two UTF-16 bytes per character rather than the
            ''' one-byte form of the record.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

    <CLSCompliant(False)>
    Partial Public Structure CONTROL
        Implements IMasterfileRetriever


#Region "Declarations"
        ''' <summary>
        ''' Tag and ExtraData are Nothing on a value made with the default constructor; only
        ''' New(dummy) creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RefType As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public DatePaid As DateTime
        Public Desc As String
        Public Acctclass As String
        Public Amount As Double
        Public LiabFlag As String
        Public RecType As String
        Public PostingCtl As String
        Public ActualDatePaid As DateTime
        Public AuditDate As DateTime
        Public AuditId As String
        Public AuditTime As Integer
        ''' <summary>
        ''' GetSize measures these instances, and because they are Shared, one pair serves every
        ''' CONTROL value.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

#Region "Structures for C Routine Integration"
        ''' <summary>
        ''' Returns the marshaled byte width of CONTROL's QDBI or HP layout. The width depends only
        ''' on the layout declarations, not on the contents of any record.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, like the test in
            ' CA_FIELD_DEF.FromString, so "qdbi" or " QDBI" selects the QDBI size; any other value
            ' gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Errors follow the same pattern as the conversion methods: a blocking message
                    ' box, then an ApplicationException built from the original message and stack
                    ' trace.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Structures cannot declare a parameterless instance constructor, so setting up Tag and
        ''' ExtraData needs a parameterized one like this. dummy is not read, so any string, Nothing
        ''' included, gives the same result.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ' ExtraData starts empty with the default string comparer, so key lookups are
            ' case-sensitive.
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

    End Structure
#End Region

End Class
