' Converts one commodity masterfile record between its public fields and a fixed-width string in
' one of two layouts. The layouts are HPStruct, 64 characters, and QDBIStruct, 77 characters, and
' the trimmed, uppercased format text picks between them: "QDBI" selects QDBIStruct and any other
' text selects HPStruct. AsString copies each field through a QSSHPNET conversion into a shared
' layout instance, marshals it to bytes and turns each byte into one character. FromString runs
' the same path in reverse into a new M_COMMODITY. The two shared layout instances are scratch
' buffers used by every record, so conversions in the same format must not overlap. Every failure
' shows a message box and is rethrown as an ApplicationException; the M_BUYER_MASTER part adds
' only the byte and string helpers for its QDBI layout.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


#Region "Enums"
#End Region 'Enums

#Region "Masterfiles"


#Region "M_BUYER_MASTER"
    ''' <summary>
    ''' The M_BUYER_MASTER class defines the record layout of GL_BUYER_MASTERFILE
    ''' With native VB.NET classes, each instance can have its own value.
    ''' But with structures, the variables occupy static memory space and share values across the entire class.
    ''' This way, the class methods do not need any reference to the source of the variable values.
    ''' </summary>
    Partial Public Structure M_BUYER_MASTER : Implements TELTANORNetBase.IMasterfileRetriever

#Region "Structures"

#Region "QDBI"

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Converts a byte array to string
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Const ThisMethod As String = "Private shared function ByteArrayToString"
                Dim SL As Integer
                Try
                    ' SL is the marshalled size of the shared QDBI layout instance sQDBIInt, and
                    ' it is used only to size the all-blank string returned for a Nothing array.
                    SL = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Chr(32), SL)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        ' Each byte becomes one character through Chr, which maps 0 to 127 as
                        ' ASCII and higher values through the current ANSI code page, so the
                        ' result has exactly one character per byte.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    ' The message box is modal, so the rethrow happens only after the user closes
                    ' it; the new ApplicationException carries the original message and stack
                    ' trace as text, not as an inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a string to byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Const ThisMethod As String = "private shared function StringToByteArray"
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, so
                    ' every character yields two bytes: "AB" gives 4 bytes, not 2.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region 'QDBI
#End Region 'Structures

#Region "Public Properties"
#End Region 'Public Properties

#Region "Constructors"
#End Region 'Constructors

#Region "Methods"
#End Region 'Methods

    End Structure
#End Region 'M_BUYER_MASTER
#End Region 'Masterfiles

#Region "M_COMMODITY"
    ''' <summary>
    ''' The M_COMMODITY class defines the record layout of GL_COMMODITY_MASTERFILE
    ''' With native VB.NET classes, each instance can have its own value.
    ''' But with structures, the variables occupy static memory space and share values across the entire class.
    ''' This way, the class methods do not need any reference to the source of the variable values.
    ''' </summary>
    Public Structure M_COMMODITY : Implements TELTANORNetBase.IMasterfileRetriever

#Region "Structures"

#Region "HP"

        ''' <summary>
        ''' This is the HP layout: seven char fields of 2, 12, 30, 8, 4, 4 and 4 characters in
        ''' declaration order, 64 in all. Each ByValArray is marshalled inline at one byte per
        ''' character, so the order and the SizeConst values fix every byte offset. For example,
        ''' CmtName starts at offset 14 (2 + 12) and CmtAuditTime starts at offset 60. Changing any
        ''' width shifts every later field and changes the value GetSize returns.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CmtDist() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend CmtCode() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend CmtName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend CmtNameAbbr() As Char
            ''' <summary>
            ''' The audit fields take 4 bytes each here against 8 in QDBIStruct. They hold the
            ''' output of QSSHPNET conversions made by the public AsString, not the Date and Integer
            ''' values themselves.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend CmtAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend CmtAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend CmtAuditTime() As Char

            ''' <summary>
            ''' Converts the structure to a fixed-width string
            ''' </summary>
            ''' <returns></returns>
            Friend Function AsString() As String
                Try
                    ' SL is the marshalled record size, 64 for this layout, and it sizes both the
                    ' managed byte array and the unmanaged buffer.
                    Dim SL As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(SL)
                    Try
                        ' StructureToPtr writes every field at its fixed offset, and Copy brings
                        ' exactly SL bytes back. The Finally frees the buffer even when
                        ' marshalling throws.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, SL)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' For a non-null array the result has one character per byte, so it is always
                    ' SL characters long.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' A failure here shows its own box and throws; the public AsString catches
                    ' that and shows a second box, wrapping this message inside its own.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Fills the structure from a fixed-width string
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str into unmanaged memory through the ANSI code
                    ' page, adding one terminating null. PtrToStructure then reads a full record
                    ' from that buffer, so a shorter str is first padded with blanks to the full
                    ' 64 characters.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(Runtime.InteropServices.Marshal.SizeOf(Me)))
                    ' PtrToStructure builds a new HPStruct from the buffer. Me is used only for
                    ' its type and size, so the shared instance this is called on changes only
                    ' when the caller assigns the result. Characters beyond the 64th are copied
                    ' into the buffer but never read.
                    Dim rec As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' Once rec holds its own copy of the fields, the buffer from
                    ' StringToHGlobalAnsi is no longer needed.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = rec
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a byte array to string
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim SL As Integer
                Try
                    ' SL is the HP record size of 64, used only for the all-blank result when the
                    ' array is Nothing.
                    SL = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Chr(32), SL)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' With two bytes per character, a 64-character HP record string would give 128
                    ' bytes, twice the marshalled record length.
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region 'HP

#Region "QDBI"

        ''' <summary>
        ''' This is the QDBI layout: widths of 3, 12, 30, 8, 8, 8 and 8 characters, 77 in all, at
        ''' one byte per character. It is wider than HP in the district field (3 against 2) and in
        ''' the three audit fields (8 against 4), so CmtName starts at offset 15 and CmtAuditTime at
        ''' offset 69. Both layouts must be kept in step with the widths used by the public
        ''' AsString.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend CmtDist() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend CmtCode() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend CmtName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend CmtNameAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend CmtAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend CmtAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend CmtAuditTime() As Char

            ''' <summary>
            ''' Converts the structure to a fixed-width string
            ''' </summary>
            ''' <returns></returns>
            Friend Function AsString() As String
                Try
                    ' SL is 77 for this layout and sizes both the byte array and the unmanaged
                    ' buffer.
                    Dim SL As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(SL)
                    Try
                        ' The Finally below frees the unmanaged buffer whether or not this copy
                        ' succeeds.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, SL)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' A non-null array gives exactly 77 characters, one per byte.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Fills the structure from a fixed-width string
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads a full record from this buffer, so a shorter str is
                    ' first padded with blanks to one whole QDBI record of 77 characters.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(Runtime.InteropServices.Marshal.SizeOf(Me)))
                    ' A new QDBIStruct is read from the buffer; only its first 77 bytes are used,
                    ' and Me supplies just the type.
                    Dim rec As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The buffer is released after rec holds its own copy.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = rec
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a byte array to string
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim SL As Integer
                Try
                    ' SL is the QDBI record size of 77, used only to build the blank string
                    ' returned for a Nothing array.
                    SL = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Chr(32), SL)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' As in the HP helper, the result has two bytes per character, so 77
                    ' characters give 154 bytes.
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region 'QDBI
#End Region 'Structures

#Region "Public Properties"
        ''' <summary>
        ''' Tag and ExtraData are never written into or read from the record strings. They are
        ''' Nothing unless the record was built through the dummy-argument constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Neither AsString nor FromString sets IsDirty, so records returned by FromString start
        ''' with it False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' The fields from CmtDist to CmtAuditTime are the only values carried through the record
        ''' strings. The string fields may be Nothing, and AsString writes blanks of the field width
        ''' for those.
        ''' </summary>
        Public CmtDist As String
        Public CmtCode As String
        Public CmtName As String
        Public CmtNameAbbr As String
        ''' <summary>
        ''' CmtAuditDate and CmtAuditTime are value types with no Nothing case, so a default Date or
        ''' a 0 is converted like any other value.
        ''' </summary>
        Public CmtAuditDate As Date
        Public CmtAuditId As String
        Public CmtAuditTime As Integer

        ''' <summary>
        ''' Both layout instances are shared by every M_COMMODITY. AsString overwrites all seven
        ''' fields before marshalling, and FromString replaces the whole instance with the parsed
        ''' record, so each holds the last record handled in its format.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region 'Public Properties

#Region "Constructors"
        ''' <summary>
        ''' Structures cannot declare a parameterless constructor, so this unused argument gives a
        ''' constructor that can set Tag and ExtraData. New M_COMMODITY() or a Dim without New
        ''' leaves both Nothing; FromString calls this constructor with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region 'Constructors

#Region "Methods"
        ''' <summary>
        ''' Returns the record length for the given data format
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format is trimmed and uppercased, as in AsString and FromString. Any other text
            ' returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Example: " qdbi" normalizes to "QDBI" and returns 77, while "HP" falls to
                    ' the other branch and returns 64.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP size is 64, the sum of the HPStruct widths.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Converts the record to a fixed-width string in the given data format
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Normalizing once means "qdbi " and "QDBI" select the same layout, matching GetSize
            ' and FromString.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' With on a shared field edits sQDBIInt in place rather than a copy. Every one
                    ' of its seven fields is reassigned below, so nothing from an earlier record
                    ' survives into this string.
                    With sQDBIInt
                        ' Each string is padded to its field width before conversion, and a
                        ' Nothing string is replaced by that many spaces. For example, "AB" in
                        ' CmtCode goes in as "AB" followed by ten blanks. PadRight never shortens,
                        ' so a longer value reaches the conversion at full length.
                        If CmtDist IsNot Nothing Then
                            ' Only the QDBI district goes through InflateString, with width 3 and
                            ' "0". FromString reads it back through DeflateString with width 2,
                            ' while the HP district is a plain 2-character string in both
                            ' directions.
                            .CmtDist = CType(QSSHPNET.InflateString(CmtDist.PadRight(3), 3, "0", False), Char())
                        Else
                            .CmtDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If CmtCode IsNot Nothing Then
                            .CmtCode = CType(QSSHPNET.VBStrToHPStr(CmtCode.PadRight(12), 12), Char())
                        Else
                            .CmtCode = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        End If
                        If CmtName IsNot Nothing Then
                            .CmtName = CType(QSSHPNET.VBStrToHPStr(CmtName.PadRight(30), 30), Char())
                        Else
                            .CmtName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If CmtNameAbbr IsNot Nothing Then
                            .CmtNameAbbr = CType(QSSHPNET.VBStrToHPStr(CmtNameAbbr.PadRight(8), 8), Char())
                        Else
                            .CmtNameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The date and the time have no Nothing check and are always converted,
                        ' into the 8-character audit fields of this layout.
                        .CmtAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(CmtAuditDate), Char())
                        If CmtAuditId IsNot Nothing Then
                            .CmtAuditId = CType(QSSHPNET.VBStrToHPStr(CmtAuditId.PadRight(8), 8), Char())
                        Else
                            .CmtAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .CmtAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CmtAuditTime, 8, 0), Char())
                    End With
                    ' This marshals the shared instance just filled. If it fails, one box appears
                    ' inside the structure's AsString and a second one here.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch follows the same steps with HP widths: a 2-character district
                    ' with no InflateString, a 4-character audit id, and the COMP conversions in
                    ' place of the unsigned-number ones for the date and time.
                    With sHPInt
                        If CmtDist IsNot Nothing Then
                            .CmtDist = CType(QSSHPNET.VBStrToHPStr(CmtDist.PadRight(2), 2), Char())
                        Else
                            .CmtDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CmtCode IsNot Nothing Then
                            .CmtCode = CType(QSSHPNET.VBStrToHPStr(CmtCode.PadRight(12), 12), Char())
                        Else
                            .CmtCode = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        End If
                        If CmtName IsNot Nothing Then
                            .CmtName = CType(QSSHPNET.VBStrToHPStr(CmtName.PadRight(30), 30), Char())
                        Else
                            .CmtName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If CmtNameAbbr IsNot Nothing Then
                            .CmtNameAbbr = CType(QSSHPNET.VBStrToHPStr(CmtNameAbbr.PadRight(8), 8), Char())
                        Else
                            .CmtNameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .CmtAuditDate = CType(QSSHPNET.VBDateToCOMP(CmtAuditDate), Char())
                        If CmtAuditId IsNot Nothing Then
                            ' The audit id is padded to 4 here against 8 in QDBI. An id such as
                            ' "ABCDEF" is therefore padded to 8 for QDBI but reaches VBStrToHPStr
                            ' at 6 characters for a 4-character HP field.
                            .CmtAuditId = CType(QSSHPNET.VBStrToHPStr(CmtAuditId.PadRight(4), 4), Char())
                        Else
                            .CmtAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .CmtAuditTime = CType(QSSHPNET.VarToCOMP(CmtAuditTime, 8, 0), Char())
                    End With
                    ' The HP string is 64 characters, one per marshalled byte of sHPInt.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a record from a fixed-width string in the given data format
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_COMMODITY
            Try
                ' FromString reads no field of the instance it is called on; it fills and returns
                ' this new record. The constructor call gives the record a Tag and an ExtraData
                ' dictionary.
                Dim rec As New M_COMMODITY(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The string is parsed into the shared QDBI instance first, and each field is
                    ' then read back from it, so that instance still holds this record after the
                    ' call.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString takes the 3-character QDBI district with width 2 and "0", the
                    ' counterpart of InflateString in AsString.
                    rec.CmtDist = QSSHPNET.DeflateString(New String(sQDBIInt.CmtDist), 2, "0", True)
                    rec.CmtCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CmtCode))
                    rec.CmtName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CmtName))
                    rec.CmtNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CmtNameAbbr))
                    rec.CmtAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CmtAuditDate))
                    rec.CmtAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CmtAuditId))
                    ' CInt throws OverflowException for a converted value outside the Integer
                    ' range, and the Catch below turns that into an ApplicationException.
                    rec.CmtAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CmtAuditTime), 0))
                Else
                    ' The HP branch parses into the shared HP instance, which then holds this
                    ' record.
                    sHPInt = sHPInt.FromString(str)
                    rec.CmtDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmtDist))
                    rec.CmtCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmtCode))
                    rec.CmtName = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmtName))
                    rec.CmtNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmtNameAbbr))
                    ' COMPToVBDate and COMPToVar read back what VBDateToCOMP and VarToCOMP wrote
                    ' in the HP branch of AsString.
                    rec.CmtAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CmtAuditDate))
                    rec.CmtAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmtAuditId))
                    rec.CmtAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.CmtAuditTime), 0))
                End If
                FromString = rec
            Catch ex As Exception
                ' All steps share one Try, so a failure in any field abandons the whole record and
                ' no partly filled record is returned.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_COMMODITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region 'Methods

#Region "IMasterfileRetriever Members"

        ''' <summary>
        ''' The string comes from this instance's own fields through AsString, and obj is not read,
        ''' so the result describes the instance the call is made on, whatever obj holds.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returning the M_COMMODITY as the interface boxes a copy of the structure, so later
        ''' changes to that boxed value do not reach any M_COMMODITY variable.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region 'IMasterfileRetriever Members
    End Structure
#End Region 'M_COMMODITY

End Class
