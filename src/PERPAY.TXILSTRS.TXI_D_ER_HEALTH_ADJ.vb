' Converts a record of two dates, an audit id, a 30-character comment and five numeric values to
' and from a fixed-width string in one of two byte layouts: the 80-byte QDBI form or, for any
' other format name, the 58-byte HP form. Encoding copies each public field through a QSSHPNET
' helper into the shared layout buffer sQDBIInt or sHPInt, then marshals that buffer to one
' character per byte. Decoding runs the same path backwards and fills a new TXILSTRS. The
' IMasterFileRetriever members only forward to AsString and FromString. Both directions write the
' shared buffers, so they hold whatever record was converted last.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared


Partial Public Class PERPAY


    Partial Public Structure TXILSTRS
        Implements IMasterFileRetriever

        ''' <summary>
        ''' Each public field maps to the field of the same name in HPStruct and QDBIStruct, so
        ''' adding or removing one means changing AsString, FromString and both layouts together. In
        ''' a new TXILSTRS the dates hold Date's default value and the strings and Object fields are
        ''' Nothing.
        ''' </summary>
        Public TxilstrsEffDate As Date
        Public TxilstrsAuditDate As Date
        ''' <summary>
        ''' Stored as 8 characters in QDBI and 4 in HP. Shorter values are padded with spaces before
        ''' encoding, and Nothing is written as all spaces.
        ''' </summary>
        Public TxilstrsAuditId As String
        Public TxilstrsComment As String
        Public TxilstrsEeRate As Double
        ''' <summary>
        ''' Three of the values are typed Object and keep whatever the decode helper returns, while
        ''' EeRate and EeHealthRate are Double. Option Strict Off lets any narrowing conversion on
        ''' either path happen implicitly.
        ''' </summary>
        Public TxilstrsErNmlRate As Object
        Public TxilstrsErHealthRate As Object
        Public TxilstrsErFed As Object
        Public TxilstrsEeHealthRate As Double
#Region "DBI Declarations"

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like AsString and FromString, this test trims and upper-cases its input first. So
            ' "qdbi" or " QDBI" selects the QDBI size; any other value returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf gives 80 here (8+8+8+30+4+6+6+6+4 one-byte characters) and 58 in the
                    ' HP branch (4+4+4+30+2+4+4+4+2). That is the record length a caller reads or
                    ' writes.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Every catch in this file shows the message and stack trace in a modal box
                    ' and then throws an ApplicationException carrying the same text. The first
                    ' exception is not attached as InnerException, so only its text reaches the
                    ' caller.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Fills the shared buffer of the chosen layout field by field, then returns that buffer's
        ''' bytes as a string, one character per byte. The result is 80 characters for QDBI and 58
        ''' otherwise.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' QDBI dates go through the unsigned-number helper into 8-character
                            ' fields. The HP branch uses VBDateToCOMP into 4-character fields
                            ' instead.
                            .TxilstrsEffDate = (QSSHPNET.VBDateToHPUnsignedNum(TxilstrsEffDate))
                            .TxilstrsAuditDate = (QSSHPNET.VBDateToHPUnsignedNum(TxilstrsAuditDate))
                            If TxilstrsAuditId IsNot Nothing Then
                                ' PadRight only lengthens a string, so an id of 8 or more
                                ' characters reaches VBStrToHPStr unchanged. The second argument,
                                ' 8, equals the width of QDBIStruct.TxilstrsAuditId.
                                .TxilstrsAuditId = (QSSHPNET.VBStrToHPStr(TxilstrsAuditId.PadRight(8), 8))
                            Else
                                .TxilstrsAuditId = (QSSHPNET.VBStrToHPStr(Space(8), 8))
                            End If
                            If TxilstrsComment IsNot Nothing Then
                                .TxilstrsComment = (QSSHPNET.VBStrToHPStr(TxilstrsComment.PadRight(30), 30))
                            Else
                                .TxilstrsComment = (QSSHPNET.VBStrToHPStr(Space(30), 30))
                            End If
                            ' The last argument is 4 for the Ee values and 6 for the Er values.
                            ' FromString passes the same number to HPUnsignedNumToVar for that
                            ' field, so the two must be changed together.
                            .TxilstrsEeRate = (QSSHPNET.VarToHPUnsignedNum(TxilstrsEeRate, 0, 4))
                            .TxilstrsErNmlRate = (QSSHPNET.VarToHPUnsignedNum(TxilstrsErNmlRate, 0, 6))
                            .TxilstrsErHealthRate = (QSSHPNET.VarToHPUnsignedNum(TxilstrsErHealthRate, 0, 6))
                            .TxilstrsErFed = (QSSHPNET.VarToHPUnsignedNum(TxilstrsErFed, 0, 6))
                            .TxilstrsEeHealthRate = (QSSHPNET.VarToHPUnsignedNum(TxilstrsEeHealthRate, 0, 4))
                        End With
                        ' The With block wrote into sQDBIInt itself, because it is a field and not
                        ' a local copy, so this call serializes the values just set.
                        Return sQDBIInt.AsString()

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' Same sequence as the QDBI branch, but the audit id is 4 characters and
                        ' the numbers go through the COMP helpers into fields 2 or 4 characters
                        ' wide.
                        With sHPInt
                            .TxilstrsEffDate = (QSSHPNET.VBDateToCOMP(TxilstrsEffDate))
                            .TxilstrsAuditDate = (QSSHPNET.VBDateToCOMP(TxilstrsAuditDate))
                            If TxilstrsAuditId IsNot Nothing Then
                                .TxilstrsAuditId = (QSSHPNET.VBStrToHPStr(TxilstrsAuditId.PadRight(4), 4))
                            Else
                                .TxilstrsAuditId = (QSSHPNET.VBStrToHPStr(Space(4), 4))
                            End If
                            If TxilstrsComment IsNot Nothing Then
                                .TxilstrsComment = (QSSHPNET.VBStrToHPStr(TxilstrsComment.PadRight(30), 30))
                            Else
                                .TxilstrsComment = (QSSHPNET.VBStrToHPStr(Space(30), 30))
                            End If
                            ' VarToCOMP receives the same (0, 4) and (0, 6) arguments as the QDBI
                            ' branch, even though the HP fields are only 2 and 4 characters wide.
                            ' COMPToVar in FromString takes the matching 4 or 6.
                            .TxilstrsEeRate = (QSSHPNET.VarToCOMP(TxilstrsEeRate, 0, 4))
                            .TxilstrsErNmlRate = (QSSHPNET.VarToCOMP(TxilstrsErNmlRate, 0, 6))
                            .TxilstrsErHealthRate = (QSSHPNET.VarToCOMP(TxilstrsErHealthRate, 0, 6))
                            .TxilstrsErFed = (QSSHPNET.VarToCOMP(TxilstrsErFed, 0, 6))
                            .TxilstrsEeHealthRate = (QSSHPNET.VarToCOMP(TxilstrsEeHealthRate, 0, 4))
                        End With
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Decodes str into a new TXILSTRS and leaves this instance unchanged. The case test trims
        ''' before upper-casing, the reverse of AsString's order, which gives the same result.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXILSTRS
            Dim ret As New TXILSTRS
            Try

                Select Case UCase(Trim(DataFormatString))
                    Case "QDBI"
                        ' The shared buffer is replaced by the unpacked record, then read field by
                        ' field into ret.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With ret
                            .TxilstrsEffDate = (QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxilstrsEffDate))
                            .TxilstrsAuditDate = (QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxilstrsAuditDate))
                            .TxilstrsAuditId = (QSSHPNET.HPStrToVBStr(sQDBIInt.TxilstrsAuditId))
                            .TxilstrsComment = (QSSHPNET.HPStrToVBStr(sQDBIInt.TxilstrsComment))
                            .TxilstrsEeRate = (QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxilstrsEeRate, 4))
                            .TxilstrsErNmlRate = (QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxilstrsErNmlRate, 6))
                            .TxilstrsErHealthRate = (QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxilstrsErHealthRate, 6))
                            .TxilstrsErFed = (QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxilstrsErFed, 6))
                            .TxilstrsEeHealthRate = (QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxilstrsEeHealthRate, 4))
                        End With
                    Case Else
                        ' HP records go through sHPInt and the COMP decoders. A str shorter than
                        ' 58 characters is padded inside HPStruct.FromString.
                        sHPInt = sHPInt.FromString(str)
                        With ret
                            .TxilstrsEffDate = (QSSHPNET.COMPToVBDate(sHPInt.TxilstrsEffDate))
                            .TxilstrsAuditDate = (QSSHPNET.COMPToVBDate(sHPInt.TxilstrsAuditDate))
                            .TxilstrsAuditId = (QSSHPNET.HPStrToVBStr(sHPInt.TxilstrsAuditId))
                            .TxilstrsComment = (QSSHPNET.HPStrToVBStr(sHPInt.TxilstrsComment))
                            .TxilstrsEeRate = (QSSHPNET.COMPToVar(sHPInt.TxilstrsEeRate, 4))
                            .TxilstrsErNmlRate = (QSSHPNET.COMPToVar(sHPInt.TxilstrsErNmlRate, 6))
                            .TxilstrsErHealthRate = (QSSHPNET.COMPToVar(sHPInt.TxilstrsErHealthRate, 6))
                            .TxilstrsErFed = (QSSHPNET.COMPToVar(sHPInt.TxilstrsErFed, 6))
                            .TxilstrsEeHealthRate = (QSSHPNET.COMPToVar(sHPInt.TxilstrsEeHealthRate, 4))
                        End With
                End Select
                Return ret
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' obj is not read. The string always comes from this instance's own fields, through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterFileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new TXILSTRS boxed as IMasterfileRetriever and does not fill in this instance,
        ''' so callers must use the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterFileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential layout with Pack 1 and CharSet.Ansi marshals each Char as one byte with no
        ''' gaps. The byte offsets are: EffDate 0-3, AuditDate 4-7, AuditId 8-11, Comment 12-41,
        ''' EeRate 42-43, ErNmlRate 44-47, ErHealthRate 48-51, ErFed 52-55, EeHealthRate 56-57.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=0, CharSet:=CharSet.Ansi)> _
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend TxilstrsComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend TxilstrsEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsErNmlRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsErHealthRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsErFed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend TxilstrsEeHealthRate() As Char
            ''' <summary>
            ''' Marshals the buffer into unmanaged memory of its own size, copies those bytes into
            ''' arr and turns them into a string. The Finally frees the memory even when marshalling
            ''' or copying throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = CType(Marshal.SizeOf(Me), Integer)
                    Dim arr(CType(Marshal.SizeOf(Me) - 1, Integer)) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte to one character, so the string keeps the
                    ' record's length.
                    Return ByteArrayToString(arr)
                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct read from str. The instance it is called on only supplies the
            ''' type and size, so the caller assigns the result back, as TXILSTRS.FromString does.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = CType(Marshal.SizeOf(Me), Integer)
                    ' The string is copied to unmanaged memory as ANSI text, one byte per
                    ' character. PtrToStructure then reads the full record length from it, so a
                    ' shorter str is first padded with spaces to 58 characters (80 for QDBI).
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads exactly the structure's 58 bytes, so any characters
                    ' past that in a longer str are ignored.
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds the string with Chr, one character per byte. When byteArray is Nothing it
            ''' returns 58 spaces instead, the size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), size)
                    End If
                    Dim builder As New System.Text.StringBuilder
                    Dim v As Byte
                    For Each v In byteArray
                        builder.Append(Chr(v))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so this is not the inverse of
            ''' ByteArrayToString: a 58-character record would give 116 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' The 80-byte layout has EffDate 0-7, AuditDate 8-15, AuditId 16-23, Comment 24-53, EeRate
        ''' 54-57, ErNmlRate 58-63, ErHealthRate 64-69, ErFed 70-75 and EeHealthRate 76-79.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=0, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxilstrsEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxilstrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxilstrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend TxilstrsComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxilstrsErNmlRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxilstrsErHealthRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TxilstrsErFed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxilstrsEeHealthRate() As Char
            ''' <summary>
            ''' Same marshalling steps as HPStruct.AsString, producing 80 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = CType(Marshal.SizeOf(Me), Integer)
                    Dim arr(CType(Marshal.SizeOf(Me) - 1, Integer)) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works like HPStruct.FromString. The returned value must be assigned back, which
            ''' TXILSTRS.FromString does with sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = CType(Marshal.SizeOf(Me), Integer)
                    ' As in HPStruct, a shorter str is padded with spaces to 80 characters, because
                    ' 80 bytes are read from the copy.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Only the first 80 bytes are read, so a longer str is cut at that point.
                    Dim ret As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' When byteArray is Nothing this version returns 80 spaces, taken from the size of
            ''' sQDBIInt rather than HPStruct's 58.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), size)
                    End If
                    Dim builder As New System.Text.StringBuilder
                    Dim v As Byte
                    For Each v In byteArray
                        builder.Append(Chr(v))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXILSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure


    Partial Public Structure TXI_D_ER_HEALTH_ADJ
        Implements IMasterFileRetriever

        ''' <summary>
        ''' Members declared with Dim in a Structure are Public. In a new TXI_D_ER_HEALTH_ADJ, Tag
        ''' and ExtraData are Nothing, so ExtraData must be created before anything is added to it.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        Dim HwaDiSsn As String
        Dim Filler As String
        Dim HwaSsn As Integer
        Dim HwaDiSsn2 As String
        Dim Filler2 As String
        Dim HwaSsn2 As Integer
        Dim HwaTaxYr As String
        Dim HwaDiNo As String
        Dim HwaDiTaxYr As String
        Dim HwaAuditId As String
        ''' <summary>
        ''' HwaAuditDate and HwaRefDate start at Date's default value, and the Integer and Double
        ''' fields start at zero, until assigned.
        ''' </summary>
        Dim HwaAuditDate As Date
        Dim HwaAuditTime As Integer
        Dim HwaAuditSource As String
        Dim HwaAdjAmount As Double
        Dim HwaRefDate As Date
        Dim HwaRefWrNo As Integer
        Dim HwaRefCode As String
        Dim HwaRefType As String
        Dim HwaRefText As String
        Dim HwaMiscFlags As String
        Dim HwaRfu50 As String
#Region "DBI Declarations"
        ''' <summary>
        ''' These are Shared, so one HPStruct buffer and one QDBIStruct buffer exist for the whole
        ''' type rather than per instance. They are created once, when the type initializes.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#End Region
    End Structure

End Class
