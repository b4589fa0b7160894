' M_CERTIF_LEVEL and M_CERTIF_TYPE convert a record of code, name, abbreviation and audit fields
' between public .NET fields and fixed-width character text in one of two layouts. A 52-character
' layout is used by default, and a 64-character layout is used when the trimmed, upper-cased
' format name is QDBI. The private HPStruct and QDBIStruct structures fix each layout through
' ByValArray sizes and move text in and out of it by marshalling through unmanaged memory. Writing
' fills a shared layout buffer field by field with QSSHPNET conversions and then marshals it to
' text. Reading marshals text into the shared buffer and converts each field back into a new
' structure value, while ObjectToString, StringToObject and GetSize serve the IMasterfileRetriever
' side.
#Region "Imports statements"

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

#End Region

Partial Public Class PERPAY
#Region "Structures"
#Region "M_CERTIF_LEVEL"
    Partial Public Structure M_CERTIF_LEVEL
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Default layout: the fields sit back to back in declaration order with widths 2, 30, 8,
        ''' 4, 4 and 4, so one record is 2+30+8+4+4+4 = 52 characters. Each Char marshals to a
        ''' single byte here, which is why Marshal.SizeOf yields 52 and not twice that.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst fixes one field's width in the record. Changing one shifts every
            ''' later field and changes the length that GetSize reports.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Packs this layout into text. The structure is marshalled into an unmanaged block of
            ''' record size, the block is copied out byte for byte, and each byte becomes one
            ''' character, so the result has exactly one character per record byte, 52 here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Of HPStruct)(Me)

                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Of HPStruct)(Me) - 1) {}

                    ' The block is released in the Finally, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Of HPStruct)(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps bytes to characters one for one through Chr; for
                    ' example, bytes 65 and 32 give "A ".
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Every catch in this file first shows a modal message box and then throws an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. Callers therefore see ApplicationException, not the original
                    ' exception type.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads fields positionally from the start of str. A string shorter than one full
            ''' record, 52 characters here, is first padded with spaces, so every field is read
            ''' from the padded record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Of HPStruct)(Me)

                    ' The string is copied to unmanaged memory as ANSI bytes. PadRight never
                    ' shortens, so a 60-character string is copied whole, but only its first 52
                    ' characters are read into the record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads exactly record-size bytes and splits them across the
                    ' Char arrays in declaration order. Characters 1-2 become Code, 3-32 Name,
                    ' 33-40 NameAbbr, 41-44 AuditId, 45-48 AuditDate and 49-52 AuditTime.
                    Dim tmpObj As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The returned value holds its own managed arrays, so the unmanaged copy can
                    ' be freed before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return tmpObj
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into text. For Nothing it returns a record-length run of
            ''' spaces, 52 here, measured on the shared sHPInt. Otherwise it returns one character
            ''' per byte with no length check.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Of HPStruct)(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    Else
                        ' Use a StringBuilder for performance instead of repeated string concatenation.
                        Dim strValue As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            strValue.Append(Chr(b))
                        Next
                        Return strValue.ToString()
                    End If
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Using UnicodeEncoding to convert string to byte array.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI layout: it has the same six fields in the same order, but AuditId, AuditDate and
        ''' AuditTime are 8 wide instead of 4, giving 2+30+8+8+8+8 = 64 characters. The first 40
        ''' characters, Code, Name and NameAbbr, sit at the same offsets in both layouts.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Packs the QDBI layout the same way as HPStruct.AsString, giving 64 characters per
            ''' record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)

                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) {}

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Of QDBIStruct)(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A shorter str is first padded with spaces to 64 characters, the full QDBI record
            ''' length, so that all fields are read from the padded record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' In this layout characters 1-2 become Code, 3-32 Name, 33-40 NameAbbr, 41-48
                    ' AuditId, 49-56 AuditDate and 57-64 AuditTime.
                    Dim tmpObj As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return tmpObj
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same mapping as the HPStruct helper, but for Nothing the run of spaces is measured
            ''' on sQDBIInt, giving 64 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    Else
                        ' Use a StringBuilder for performance instead of repeated string concatenation.
                        Dim strValue As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            strValue.Append(Chr(b))
                        Next
                        Return strValue.ToString()
                    End If
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Using UnicodeEncoding to convert string to byte array.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Error handling: Log the exception or throw an error message
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Builds a new value from one record of text; the fields of this instance are not read.
        ''' The format name is trimmed and upper-cased, so "qdbi" and " QDBI " pick the 64-character
        ''' layout, and every other name, empty included, picks the 52-character one.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_CERTIF_LEVEL
            Dim ret As M_CERTIF_LEVEL
            Try
                ret = New M_CERTIF_LEVEL(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in the shared buffer before its fields are
                        ' converted, so the buffer is left holding the last record read in this
                        ' layout.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ret.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        ret.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        ret.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        ret.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Text fields go through HPStrToVBStr in both layouts. Only AuditDate and
                        ' AuditTime differ: they use the HPUnsignedNum helpers here and the COMP
                        ' helpers in the default branch, with 0 as the second argument for the
                        ' time.
                        ret.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ret.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    Case Else
                        ' Any format name other than QDBI reads the 52-character layout.
                        sHPInt = sHPInt.FromString(str)
                        ret.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        ret.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        ret.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        ret.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ret.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        ret.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select
                Return ret
            Catch ex As Exception
                ' Error handling: Log the exception or throw an error message
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the text comes from this instance through AsString with
        ''' the same format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly parsed value boxed as the interface; this instance is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
#End Region
#Region "M_CERTIF_TYPE"
    Partial Public Structure M_CERTIF_TYPE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData belong to neither record layout, so they never reach the text.
        ''' FromString gives its result a fresh Object and an empty dictionary through New.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' These six fields are the ones AsString writes and FromString fills, in the same order as
        ''' the layout fields.
        ''' </summary>
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are held as Date and Integer and converted to and from record
        ''' text by QSSHPNET helpers chosen per layout.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer


        ''' <summary>
        ''' The dummy argument is never read. It exists so that New(Nothing), as FromString calls
        ''' it, runs this body, since a Visual Basic structure cannot declare its own parameterless
        ''' Sub New.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Without the explicit New, Tag and ExtraData would be Nothing.
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared scratch buffers: every M_CERTIF_TYPE value uses the same two. AsString and
        ''' FromString overwrite them, so after either call the buffer holds that record, and
        ''' GetSize measures through them as well.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' Returns the record length for a format name: 64 for QDBI and 52 for any other. It is
        ''' computed by Marshal.SizeOf on the layout rather than written as a constant, so it
        ''' follows any SizeConst change.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The layout name is trimmed and upper-cased first, as in AsString and
            ' FromString, so " qdbi " also selects the 64-character size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    Catch ex As Exception
                        ' Error handling: Log the exception or throw an error message
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                    Catch ex As Exception
                        ' Error handling: Log the exception or throw an error message
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Writes this instance's six fields into the shared buffer for the format name and returns
        ''' the buffer marshalled as text, 64 characters for QDBI and 52 otherwise. Nothing string
        ''' fields become spaces of the field width, so a Nothing Name passes 30 spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' PadRight only lengthens. Code "A" passes "A ", while a value longer
                            ' than the width is passed at full length, with the width as the
                            ' second argument.
                            If Not Code Is Nothing Then .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2) Else .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not Name Is Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Not NameAbbr Is Nothing Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' AuditId is 8 wide in this branch and 4 in the default one, matching
                            ' QDBIStruct and HPStruct.
                            If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' QDBI encodes the date and time through the HPUnsignedNum helpers,
                            ' which FromString decodes with HPUnsignedNumToVBDate and
                            ' HPUnsignedNumToVar.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        End With
                        ' Marshals the just-filled shared buffer, so the text reflects this call's
                        ' fields and not any earlier record.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If Not Code Is Nothing Then .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2) Else .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not Name Is Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Not NameAbbr Is Nothing Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' In the default layout AuditId is 4 wide, so it is padded to 4 before
                            ' conversion.
                            If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The default layout hands the date and time to the COMP helpers,
                            ' which FromString reverses with COMPToVBDate and COMPToVar.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        End With
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Builds a new M_CERTIF_TYPE from one record of text; this instance is neither read nor
        ''' changed. The trimmed, upper-cased format name selects the layout exactly as in AsString,
        ''' so text must be read with the name it was written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_CERTIF_TYPE
            Dim ret As M_CERTIF_TYPE
            Try
                ' New(Nothing) gives the result a fresh Tag and an empty ExtraData, while IsDirty
                ' keeps its default of False.
                ret = New M_CERTIF_TYPE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The record is parsed into the shared QDBI buffer first, and the six
                        ' fields are then converted from the buffer's Char arrays.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ret.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        ret.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        ret.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        ret.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ret.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ret.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    Case Else
                        ' Any other format name reads the first 52 characters into the shared
                        ' default buffer.
                        sHPInt = sHPInt.FromString(str)
                        ret.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        ret.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        ret.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        ret.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ret.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        ret.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select
                Return ret
            Catch ex As Exception
                ' Error handling: Log the exception or throw an error message
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_CERTIF_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not used; the text is produced from this instance by AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed value boxed as the interface type; the fields of this instance are
        ''' not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
#End Region
#End Region
#Region "Public Properties"

#End Region
#Region "Private Constants"

#End Region
#Region "Public Constants"

#End Region
#Region "Public Enumerations"

#End Region
#Region "Private Enumerations"

#End Region
#Region "Private Properties"

#End Region
#Region "Private Variables"

#End Region
#Region "Public Variables"

#End Region
#Region "Public Property procedures"

#End Region
#Region "Private Property procedures"

#End Region
#Region "Private Structure definitions"

#End Region
#Region "Public Methods"

#End Region
#Region "Private pmethods"

#End Region
#Region "Private Methods"

#End Region
#Region "Public Functions"

#End Region
#Region "Private Functions"

#End Region

End Class
