' Converts M_RET_SYSTEM records to and from fixed-width character records in one of two layouts,
' chosen per call by a format name: "QDBI" gives a 72-character record and any other name gives
' the 60-character HP record. The public AsString fills a shared layout buffer field by field
' through the QSSHPNET converters; that buffer then marshals itself to unmanaged memory and reads
' back as a string with one character per byte. FromString runs the same path in reverse into a
' new record. The two shared buffers are reused by every call and keep the last record written or
' parsed. Each failure is shown in a message box and rethrown as an ApplicationException whose
' text carries the original message and stack trace.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Structure M_RET_SYSTEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Function AsString(ByVal DataFormatString As String) As String _
         Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is trimmed and upper-cased, then compared exactly with "QDBI". Any
            ' other value, including an empty string or Nothing, takes the HP branch below, so
            ' "qdbi " gets the QDBI layout but "QDB" gets the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The fields are written into the shared sQDBIInt buffer and not into a local
                    ' copy, so the buffer still holds this record after the call returns. Fields
                    ' must all be set before AsString marshals the buffer.
                    With sQDBIInt
                        .MrsCode = QSSHPNET.VarToHPUnsignedNum(CType(MrsCode, Object), 2, 0)
                        If MrsName IsNot Nothing Then
                            ' PadRight only lengthens, so a name over 30 characters reaches
                            ' VBStrToHPStr uncut, with 30 passed as the width. A Nothing name
                            ' becomes 30 blanks, which keeps the slot filled.
                            .MrsName = QSSHPNET.VBStrToHPStr(MrsName.PadRight(30), 30)
                        Else
                            .MrsName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If MrsNameAbbr IsNot Nothing Then
                            .MrsNameAbbr = QSSHPNET.VBStrToHPStr(MrsNameAbbr.PadRight(8), 8)
                        Else
                            .MrsNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If MrsCoding IsNot Nothing Then
                            .MrsCoding = QSSHPNET.VBStrToHPStr(MrsCoding.PadRight(8), 8)
                        Else
                            .MrsCoding = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If MrsAuditId IsNot Nothing Then
                            ' In the QDBI layout the audit id gets 8 characters. The HP branch
                            ' gives it only 4, so "AB" becomes "AB" plus six spaces here and "AB"
                            ' plus two spaces there.
                            .MrsAuditId = QSSHPNET.VBStrToHPStr(MrsAuditId.PadRight(8), 8)
                        Else
                            .MrsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The QDBI layout writes the date and time with the unsigned-number
                        ' converters into 8-character slots. The HP branch uses the COMP
                        ' converters into 4-character slots.
                        .MrsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MrsAuditDate)
                        .MrsAuditTime = QSSHPNET.VarToHPUnsignedNum(CType(MrsAuditTime, Object), 8, 0)
                        ' Both the padding and the marshalling depend on the MarshalAs sizes in
                        ' QDBIStruct. Changing a width here without changing the matching
                        ' sizeconst would put fields at the wrong offsets.
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only the text of the caught one, not the exception
                    ' object itself, and the message box is shown before the throw.
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch mirrors the QDBI branch but fills the shared sHPInt buffer,
                    ' which uses the narrower audit fields and the COMP encodings.
                    With sHPInt
                        .MrsCode = QSSHPNET.VarToHPUnsignedNum(CType(MrsCode, Object), 2, 0)
                        If MrsName IsNot Nothing Then
                            .MrsName = QSSHPNET.VBStrToHPStr(MrsName.PadRight(30), 30)
                        Else
                            .MrsName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If MrsNameAbbr IsNot Nothing Then
                            .MrsNameAbbr = QSSHPNET.VBStrToHPStr(MrsNameAbbr.PadRight(8), 8)
                        Else
                            .MrsNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If MrsCoding IsNot Nothing Then
                            .MrsCoding = QSSHPNET.VBStrToHPStr(MrsCoding.PadRight(8), 8)
                        Else
                            .MrsCoding = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If MrsAuditId IsNot Nothing Then
                            .MrsAuditId = QSSHPNET.VBStrToHPStr(MrsAuditId.PadRight(4), 4)
                        Else
                            .MrsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' VBDateToCOMP and VarToCOMP fill the 4-character audit date and time
                        ' slots of HPStruct. FromString reads them back with COMPToVBDate and
                        ' COMPToVar.
                        .MrsAuditDate = QSSHPNET.VBDateToCOMP(MrsAuditDate)
                        .MrsAuditTime = QSSHPNET.VarToCOMP(CType(MrsAuditTime, Object), 8, 0)
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RET_SYSTEM
            Try
                ' The result is a fresh record built with the one-argument constructor, so the
                ' instance FromString is called on is left unchanged. Only the shared layout
                ' buffer is overwritten.
                Dim rec As New M_RET_SYSTEM(Nothing)
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The shared buffer is replaced by the parsed layout. Each field is then
                    ' rebuilt as a String from its fixed char array and decoded with the converter
                    ' that undoes the encoding AsString used.
                    sQDBIInt = sQDBIInt.FromString(str)
                    rec.MrsCode = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MrsCode), 0))
                    rec.MrsName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrsName))
                    rec.MrsNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrsNameAbbr))
                    rec.MrsCoding = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrsCoding))
                    rec.MrsAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrsAuditId))
                    rec.MrsAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MrsAuditDate))
                    rec.MrsAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MrsAuditTime), 0))
                Else
                    ' The HP path decodes the audit date and time with the COMP converters,
                    ' matching the VBDateToCOMP and VarToCOMP calls in AsString.
                    sHPInt = sHPInt.FromString(str)
                    rec.MrsCode = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.MrsCode), 0))
                    rec.MrsName = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrsName))
                    rec.MrsNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrsNameAbbr))
                    rec.MrsCoding = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrsCoding))
                    rec.MrsAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MrsAuditId))
                    rec.MrsAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MrsAuditDate))
                    rec.MrsAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.MrsAuditTime), 0))
                End If
                Return rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String _
         Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' obj is not read. The string returned always encodes this instance.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever _
         Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The new record is a structure, so the caller receives it boxed as an
            ' IMasterfileRetriever.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fields marshal in declaration order at one byte per character, which gives these
        ''' offsets: code 0-1, name 2-31, abbreviation 32-39, coding 40-47, audit id 48-55, audit
        ''' date 56-63 and audit time 64-71.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MrsCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend MrsName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsCoding() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsAuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim num As Integer
                    ' Marshal.SizeOf takes the size from the MarshalAs layout, here 72, and not
                    ' from the array contents.
                    num = Marshal.SizeOf(Me)
                    Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(num)
                    Try
                        ' The structure is copied into unmanaged memory so that Marshal.Copy can
                        ' lift its exact bytes into bytearr. The Finally block frees the block
                        ' even if the copy fails.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytearr, 0, num)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The 72 bytes become a 72-character string, one character per byte, in the
                    ' same order as the offsets above.
                    AsString = ByteArrayToString(bytearr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim num1 As Integer
                    Dim sptrstr As String
                    Dim objectvar As Object
                    Dim Result As QDBIStruct
                    ' num1 is the record width in bytes. The input string is padded to this width
                    ' so that PtrToStructure never reads past the ANSI buffer for a short record.
                    num1 = Marshal.SizeOf(Me)
                    sptrstr = str
                    ' A shorter str is first padded with spaces to a full 72-character record. It is
                    ' then converted through the ANSI code page, and PtrToStructure reads the record
                    ' width in bytes from that buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(sptrstr Is Nothing, sptrstr, sptrstr.PadRight(num1)))
                    ' If str was Nothing, the ANSI conversion yields a zero pointer.
                    ' PtrToStructure then returns Nothing, and the next line substitutes a default
                    ' structure.
                    objectvar = Marshal.PtrToStructure(ptr, Me.GetType)
                    Result = If(objectvar Is Nothing, New QDBIStruct, CType(objectvar, QDBIStruct))
                    ' Freeing a zero pointer from a Nothing input has no effect.
                    Marshal.FreeHGlobal(ptr)
                    Return Result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim sLen As Integer
                    ' sLen is the QDBI record width, 72. It is used only to build an all-blank
                    ' string when no byte array is given.
                    sLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields 72 spaces, the same length a real record would
                        ' have.
                        ByteArrayToString = New String(CType(Space(1), Char), sLen)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps each byte through the ANSI code page, so the result has one
                            ' character per input byte.
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16, two bytes per character, so a 72-character
                    ' record becomes 144 bytes. This is unlike the one-byte ANSI path used by
                    ' AsString and FromString.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' The HP layout puts the same first four fields at the same offsets as QDBIStruct, then
        ''' narrows the last three: audit id 48-51, audit date 52-55 and audit time 56-59.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MrsCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend MrsName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MrsCoding() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MrsAuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim num As Integer
                    ' The size here is 60, taken from the MarshalAs sizes.
                    num = Marshal.SizeOf(Me)
                    Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(num)
                    Try
                        ' This is the same unmanaged round trip as in QDBIStruct, sized for 60
                        ' bytes.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytearr, 0, num)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bytearr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim num1 As Integer
                    Dim sptrstr As String
                    Dim objectvar As Object
                    Dim Result As HPStruct
                    ' num1 is 60 here, so a shorter input is padded to 60 characters before it is
                    ' read.
                    num1 = Marshal.SizeOf(Me)
                    sptrstr = str
                    ' A shorter str is first padded with spaces to a full 60-character record. It is
                    ' converted through the ANSI code page before PtrToStructure reads it.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(sptrstr Is Nothing, sptrstr, sptrstr.PadRight(num1)))
                    objectvar = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' A Nothing input leads to a zero pointer and a default HPStruct, as in
                    ' QDBIStruct.FromString.
                    Result = If(objectvar Is Nothing, New HPStruct, CType(objectvar, HPStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return Result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim sLen As Integer
                    ' sLen is the HP record width, 60. A Nothing array therefore gives 60 spaces.
                    sLen = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), sLen)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Each byte becomes one character through Chr, so the output length
                            ' equals the byte count.
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' This produces UTF-16 bytes, two per character, not the one-byte form used by
                    ' the marshalling paths.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Structure M_SEN_CLASS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The constructor sets Tag and ExtraData to new instances. A default-initialized
        ''' M_SEN_CLASS has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        '的Dist:LC107,6,C
        Public Dist As String

        '的Code
        '* KEY OF CLASS_CODE_NDX IN Class.pgm
        Public Code As String

        '的Name:LI18,STD
        '* ENTRY NAME
        Public Name As String

        '的NameAbbr:LI8
        Public NameAbbr As String

        '的AuditId:LC4
        Public AuditId As String

        '的AuditDate:DI4
        Public AuditDate As Date

        '的AuditTime:TI4
        Public AuditTime As Integer

        ''' <summary>
        ''' These shared layout instances are used here only as arguments to Marshal.SizeOf, which
        ''' reads their type layout rather than their contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' dummy is never read. A Visual Basic structure can declare only constructors that take
        ''' parameters, and calling this one is what gives Tag and ExtraData fresh objects.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        '*Structure M_SEN_CLASS member function GetSize(ByVal DataFormatString As String) As Integer

        '*Public function to get the size of a data structure.

        '*This function is meant to be called by application programs to get the size of
        '*the compacted structure so that its bytes can read/write to disk.

        '*Parameters:
        '*DataFormatString - Defines the runtime data format for non-declarative use

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased first, like the test in
            ' M_RET_SYSTEM. Here "qdbi" or " QDBI" gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' For QDBI the result is the 72-byte layout size, whatever the buffer's arrays
                    ' currently hold.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' An empty or Nothing format name falls here too, because it never equals "QDBI"
                ' after Trim and UCase. The result is 60.
                Try
                    ' Any format other than QDBI, after Trim and UCase, returns the HP size.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_SEN_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function


    End Structure

End Class
