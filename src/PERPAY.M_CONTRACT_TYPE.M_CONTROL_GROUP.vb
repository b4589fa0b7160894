' Converts masterfile records between .NET structures and fixed-width text, using one layout when
' the format string is "QDBI" and another for any other format. For M_CONTROL_GROUP, AsString
' copies the public fields into a shared marshalling structure, using QSSHPNET to turn each string
' into a fixed width and to encode the audit date and time. It then marshals that structure to
' bytes and maps each byte to one character. FromString runs the reverse path: it pads the text to
' the record length, copies it to unmanaged memory as ANSI, reads it back into the shared
' structure with PtrToStructure and decodes it field by field into a new value. Each conversion
' overwrites the shared sHPInt and sQDBIInt records, and GetSize reports their marshalled sizes;
' the M_CONTRACT_TYPE part adds its own QDBI layout and helpers that follow the same marshalling
' pattern.
#Region "Option Statements"

Option Strict On
Option Explicit On
#End Region

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

#Region "Masterfile Structures"

    Partial Public Structure M_CONTRACT_TYPE
        Implements IMasterfileRetriever

#Region "Structures"

#Region "HP Interface Structure"
        Partial Private Structure HPStruct

            'convert a byte array to a string
            'Shared function so that this function can be called with an object variable name.  
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Each byte becomes one character through Chr, so a 56-byte record gives a
                ' 56-character string. Bytes 0 to 127 keep their codes and higher bytes go through
                ' the current ANSI code page. A Nothing array instead yields spaces as long as the
                ' marshalled sHPInt record.
                Try
                    Dim asize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return (New String(CType(Space(1), Char), asize))
                    Dim s As New StringBuilder
                    For Each ch As Byte In byteArray
                        s.Append(Chr(ch))
                    Next
                    Return s.ToString
                Catch ex As Exception
                    ' The caller sees a message box and then an ApplicationException whose text
                    ' carries the original message and stack trace; the original exception is not
                    ' attached as InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'Convert a string to its required byte array
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so
                    ' "AB" becomes four bytes, unlike the one byte per character of the marshalled
                    ' records. A Nothing str makes GetBytes throw, and that is rethrown as an
                    ' ApplicationException.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region 'HP Interface Structure

#Region "Data File Interface Structure" 'Used only for writing data
        ''' <summary>
        ''' No CharSet is given, so each Char marshals as one ANSI byte and the seven fields, in
        ''' declaration order, total 3+2+30+8+8+8+8 = 67 bytes.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Field order is byte order in the record text, so reordering or resizing a field
            ''' shifts every later field and changes the 67-byte length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend Dist As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Code As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime As Char()

            Friend Function AsString() As String
                Try
                    ' SizeOf depends only on the layout, so the byte array and the unmanaged block
                    ' are always 67 bytes, whatever the fields hold.
                    Dim asize As Integer = Marshal.SizeOf(Me)
                    Dim asByte(Marshal.SizeOf(Me) - 1) As Byte
                    Dim I As IntPtr = Marshal.AllocHGlobal(asize)
                    Try
                        Marshal.StructureToPtr(Me, I, True)
                        Marshal.Copy(I, asByte, 0, asize)
                        ' The block is freed after Marshal.Copy has taken the bytes out; freeing
                        ' it first would leave Copy reading released memory. The Finally also frees it
                        ' when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(I)
                    End Try
                    ' The returned string has one character per record byte, so its Length equals
                    ' Marshal.SizeOf of this structure.
                    Return ByteArrayToString(asByte)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'Covert string to structure type. 
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' SizeOf(Me) ignores field contents, so calling FromString on any instance,
                    ' even one with no fields set, uses the same 67.
                    Dim asize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads a full record from this block, so a shorter str is first
                    ' padded with spaces to a record's length of characters (67 for this layout).
                    Dim I As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(asize)))
                    ' PtrToStructure builds a new structure from the block and leaves Me
                    ' unchanged; a str longer than 67 characters is not cut by PadRight, but only
                    ' its first 67 bytes are read.
                    Dim retStruct As QDBIStruct = CType(Marshal.PtrToStructure(I, Me.GetType), QDBIStruct)
                    ' The unmanaged ANSI copy is released only after PtrToStructure has finished
                    ' reading it.
                    Marshal.FreeHGlobal(I)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            'convert a byte array to a string
            'Shared function so that this function can be called with an object variable name.  
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Same byte-to-character mapping as the HP helper, but a Nothing array yields
                ' spaces as long as the shared sQDBIInt record.
                Try
                    Dim asize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return (New String(CType(Space(1), Char), asize))
                    Dim s As New StringBuilder
                    For Each ch As Byte In byteArray
                        s.Append(Chr(ch))
                    Next
                    Return s.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'Convert a string to its required byte array
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Same UTF-16 conversion as the HP helper, two bytes per character.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region 'Data File Interface Structure
#End Region 'Structures
    End Structure
    Partial Public Structure M_CONTROL_GROUP
        Implements IMasterfileRetriever

#Region "Fields"
        ''' <summary>
        ''' Set by the constructor but not read or written by AsString or FromString.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Only the New(dummy) constructor creates this dictionary; a value made with New
        ''' M_CONTROL_GROUP() or left as default has it as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Not set or cleared by AsString or FromString.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Written at width 2 in the HP layout and at width 3 in the QDBI layout; read back from
        ''' QDBI through DeflateString at width 2.
        ''' </summary>
        Public McgDiNo As String
        ''' <summary>
        ''' Width 4 in both layouts.
        ''' </summary>
        Public McgGroup As String
        ''' <summary>
        ''' Width 30 in both layouts; Nothing is written as 30 spaces.
        ''' </summary>
        Public McgName As String
        ''' <summary>
        ''' Width 8 in both layouts.
        ''' </summary>
        Public McgNameAbbr As String
        ''' <summary>
        ''' Width 8 in the QDBI layout but only 4 in the HP layout.
        ''' </summary>
        Public McgAuditId As String
        ''' <summary>
        ''' Encoded by different QSSHPNET date converters per layout; in HP it fills a 4-character
        ''' field.
        ''' </summary>
        Public McgAuditDate As DateTime
        ''' <summary>
        ''' Passed with the same extra arguments 8 and 0 in both layouts; in HP it fills a
        ''' 4-character field.
        ''' </summary>
        Public McgAuditTime As Integer
#End Region 'Fields

#Region "Constructor"
        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so the string argument only
        ''' selects this constructor and its value is ignored; FromString calls it with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#End Region 'Constructor

#Region "Methods"
        ''' <summary>
        ''' Shared, so it needs no instance; any format other than QDBI, including an empty or
        ''' Nothing one, gets the HP size, which is 2+4+30+8+4+4+4 = 56 from HPStruct.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the format is compared after Trim and UCase, so
            ' "qdbi" or " QDBI" gets the QDBI record size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the shared record for the chosen layout and marshals it; any format other than
        ''' QDBI after Trim and UCase, including an empty one, takes the HP branch. Because sQDBIInt
        ''' and sHPInt are shared, the fields set here stay in that record until the next AsString
        ''' or FromString call replaces them.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string is padded before conversion so the converter receives it at
                        ' full width; for example McgDiNo "7" becomes "7" plus two spaces here,
                        ' and a Nothing field becomes the same number of spaces.
                        If McgDiNo IsNot Nothing Then
                            ' The key goes to InflateString at width 3 with "0", while FromString
                            ' reads it back through DeflateString at width 2 with "0", so the two
                            ' calls must be changed together.
                            .McgDiNo = CType(QSSHPNET.InflateString(McgDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .McgDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If McgGroup IsNot Nothing Then
                            .McgGroup = CType(QSSHPNET.VBStrToHPStr(McgGroup.PadRight(4), 4), Char())
                        Else
                            .McgGroup = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If McgName IsNot Nothing Then
                            .McgName = CType(QSSHPNET.VBStrToHPStr(McgName.PadRight(30), 30), Char())
                        Else
                            .McgName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If McgNameAbbr IsNot Nothing Then
                            .McgNameAbbr = CType(QSSHPNET.VBStrToHPStr(McgNameAbbr.PadRight(8), 8), Char())
                        Else
                            .McgNameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If McgAuditId IsNot Nothing Then
                            .McgAuditId = CType(QSSHPNET.VBStrToHPStr(McgAuditId.PadRight(8), 8), Char())
                        Else
                            .McgAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' This layout uses VBDateToHPUnsignedNum and VarToHPUnsignedNum, while the
                        ' HP branch uses the COMP converters, so the two layouts encode the same
                        ' date and time differently.
                        .McgAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(McgAuditDate), Char())
                        .McgAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(McgAuditTime, 8, 0), Char())
                    End With
                    ' Returns the marshalled text of the shared record, one character per byte.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Widths in this branch match the HPStruct SizeConst values field by
                        ' field, so McgName "Sales" goes in as "Sales" followed by 25 spaces.
                        If McgDiNo IsNot Nothing Then
                            .McgDiNo = CType(QSSHPNET.VBStrToHPStr(McgDiNo.PadRight(2), 2), Char())
                        Else
                            .McgDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If McgGroup IsNot Nothing Then
                            .McgGroup = CType(QSSHPNET.VBStrToHPStr(McgGroup.PadRight(4), 4), Char())
                        Else
                            .McgGroup = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If McgName IsNot Nothing Then
                            .McgName = CType(QSSHPNET.VBStrToHPStr(McgName.PadRight(30), 30), Char())
                        Else
                            .McgName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If McgNameAbbr IsNot Nothing Then
                            .McgNameAbbr = CType(QSSHPNET.VBStrToHPStr(McgNameAbbr.PadRight(8), 8), Char())
                        Else
                            .McgNameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If McgAuditId IsNot Nothing Then
                            ' McgAuditId is given width 4 in this layout, against 8 in the QDBI
                            ' branch.
                            .McgAuditId = CType(QSSHPNET.VBStrToHPStr(McgAuditId.PadRight(4), 4), Char())
                        Else
                            .McgAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' Date and time go through the COMP converters into the 4-character
                        ' McgAuditDate and McgAuditTime fields.
                        .McgAuditDate = CType(QSSHPNET.VBDateToCOMP(McgAuditDate), Char())
                        .McgAuditTime = CType(QSSHPNET.VarToCOMP(McgAuditTime, 8, 0), Char())
                    End With
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a new value rather than changing Me, so it can be called on any instance. The
        ''' chosen shared record is first overwritten with the parsed text and then decoded field by
        ''' field.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_CONTROL_GROUP
            Try
                ' Going through the constructor makes sure the result has Tag and ExtraData set,
                ' which a default structure would leave as Nothing.
                Dim retObj As New M_CONTROL_GROUP(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString at width 2 with "0" reverses the write side, which sent the
                    ' key through InflateString at width 3.
                    retObj.McgDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.McgDiNo), 2, "0", True)
                    retObj.McgGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McgGroup))
                    retObj.McgName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McgName))
                    retObj.McgNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McgNameAbbr))
                    retObj.McgAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McgAuditId))
                    retObj.McgAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.McgAuditDate))
                    ' CInt throws if the decoded value cannot be converted to an Integer; the
                    ' Catch below turns that into an ApplicationException.
                    retObj.McgAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.McgAuditTime), 0))
                Else
                    ' A failure inside HPStruct.FromString shows its own message box and throws;
                    ' the Catch below then shows a second box and wraps that exception again, so
                    ' one bad record gives two boxes.
                    sHPInt = sHPInt.FromString(str)
                    retObj.McgDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.McgDiNo))
                    retObj.McgGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.McgGroup))
                    retObj.McgName = QSSHPNET.HPStrToVBStr(New String(sHPInt.McgName))
                    retObj.McgNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.McgNameAbbr))
                    retObj.McgAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.McgAuditId))
                    retObj.McgAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.McgAuditDate))
                    retObj.McgAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.McgAuditTime), 0))
                End If
                Return retObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text comes from this instance's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed structure is returned boxed as IMasterfileRetriever, so changes made through
        ''' it do not reach Me.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region 'Methods

#Region "Structures"

#Region "HP Interface Structure"
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each Char marshals as one ANSI byte in declaration order, so this record is
            ''' 2+4+30+8+4+4+4 = 56 bytes, and each field's offset in the text follows from the
            ''' widths before it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend McgDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend McgGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend McgName As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend McgNameAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend McgAuditId As Char()
            ''' <summary>
            ''' Audit date and time each take 4 bytes here and hold the COMP-encoded values written
            ''' by AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend McgAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend McgAuditTime As Char()

            Friend Function AsString() As String
                Try
                    ' Same marshalling path as the QDBI record: the result always has 56
                    ' characters, one per byte.
                    Dim asize As Integer = Marshal.SizeOf(Me)
                    Dim asByte(Marshal.SizeOf(Me) - 1) As Byte
                    Dim I As IntPtr = Marshal.AllocHGlobal(asize)
                    Try
                        Marshal.StructureToPtr(Me, I, True)
                        Marshal.Copy(I, asByte, 0, asize)
                        ' The block is freed after Marshal.Copy has taken the bytes out; freeing
                        ' it first would leave Copy reading released memory. The Finally also frees it
                        ' when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(I)
                    End Try
                    Return ByteArrayToString(asByte)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'Covert string to structure type. 
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim asize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts with the system ANSI code page, and
                    ' PtrToStructure then reads a full record from that block, so a shorter str is
                    ' first padded with spaces to a record's length of characters (56 for this
                    ' layout).
                    Dim I As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(asize)))
                    ' Only the first 56 bytes are read, so extra characters in str are ignored,
                    ' and Me is not changed.
                    Dim retStruct As HPStruct = CType(Marshal.PtrToStructure(I, Me.GetType), HPStruct)
                    ' Freed only after the read, so PtrToStructure never works on released memory.
                    Marshal.FreeHGlobal(I)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'convert a byte array to a string
            'Shared function so that this function can be called with an object variable name.  
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' sHPInt has this same layout, so a Nothing array becomes 56 spaces.
                    Dim asize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return (New String(CType(Space(1), Char), asize))
                    Dim s As New StringBuilder
                    For Each ch As Byte In byteArray
                        s.Append(Chr(ch))
                    Next
                    Return s.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CONTROL_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region 'HP Interface Structure
        ''' <summary>
        ''' Single marshalling buffer for the HP layout, shared by every M_CONTROL_GROUP value;
        ''' GetSize reads its size, and AsString and FromString overwrite its contents.
        ''' </summary>
        Private Shared sHPInt As M_CONTROL_GROUP.HPStruct 'Shared over all copies
        ''' <summary>
        ''' QDBI counterpart of sHPInt, used in the same way by GetSize, AsString and FromString.
        ''' </summary>
        Private Shared sQDBIInt As M_CONTROL_GROUP.QDBIStruct 'Shared over all copies

#End Region 'Structures

    End Structure
#End Region 'Masterfile Structures

End Class
