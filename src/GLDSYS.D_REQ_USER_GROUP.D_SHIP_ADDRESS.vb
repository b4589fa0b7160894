' Converts fixed-width text records to and from the D_REQ_USER_GROUP value, and reports the byte
' width of the two D_SHIP_ADDRESS layouts. A record comes in one of two layouts: an HP layout of
' 124 bytes, or a QDBI layout of 133 bytes chosen by the "QDBI" format string. The public
' FromString parses the text into the matching private layout structure, kept in a shared field.
' It then converts each fixed character field into the public field through QSSHPNET helpers. Each
' layout's AsString turns a layout back into one character per byte. GetSize reports the width of
' the chosen layout without reading any record.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_REQ_USER_GROUP
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Sequential ANSI layout where every field is a fixed char array marshalled as one byte
        ''' per char, so the fields sit back to back with no padding. The widths add up to 124
        ''' bytes, and the order here is the byte order of the record.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqugDiUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqugUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqugDiGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqugGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqugSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugPrimary As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugPrimaryRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqugGrpQDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqugGrpQueue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugImpliedQueue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugImpliedQRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugChangeReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugDeleteReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqugFlagsRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqugRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqugAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqugAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqugAuditId As Char()

            ''' <summary>
            ''' Serialises the layout by marshalling it into unmanaged memory and copying those
            ''' bytes out. The result therefore has exactly one character per layout byte, 124 for
            ''' this structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The buffer, the allocation and the copy all use this one size, so the whole
                    ' layout is copied with no trailing bytes.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ar As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr writes each char array as ANSI bytes at its fixed offset.
                        ' The arrays are those filled by FromString, so each already has its
                        ' declared length.
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, ar, 0, iSize)
                    Finally
                        ' The unmanaged buffer is freed in Finally, so it is released even when
                        ' marshalling or the copy throws.
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    AsString = ByteArrayToString(ar)
                Catch ex As Exception
                    ' Errors are shown in a message box and then rethrown as ApplicationException,
                    ' with the original message and stack trace in its text. Callers therefore
                    ' catch ApplicationException, not the original exception type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Only the type of Me is used, not its field values, so this can be called on an empty
            ''' value. The caller assigns the returned copy back to the shared field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI bytes, and PtrToStructure then reads the
                    ' full layout width from that buffer. So a shorter str is first padded
                    ' with spaces to one character per layout byte: 124 for the native
                    ' layout, 133 for QDBI.
                    ' Characters outside the current code page do not survive the conversion.
                    Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a new HPStruct from the buffer, filling each char
                    ' array from its offset. For example, the first 2 characters become RqugDiUser
                    ' and the next 16 become RqugUser.
                    Dim structOut As HPStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType), GLDSYS.D_REQ_USER_GROUP.HPStruct)
                    Marshal.FreeHGlobal(pnt)
                    Return structOut
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the string length equals the byte
            ''' count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The null fallback is sized from the layout in sHPInt, so a missing array
                    ' still yields a string of record width made entirely of spaces.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GLDSYS.D_REQ_USER_GROUP.sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), iSize)
                    End If
                    Dim sb As StringBuilder = New StringBuilder

                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character (UTF-16). Its output is twice the
            ''' string's length and is not the one-byte-per-character form that ByteArrayToString
            ''' reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI variant of the same record, 133 bytes in all. Its DI-user field is 3 wide instead
        ''' of 2, it has no DI-group or group-queue DI-number fields, and each of the three audit
        ''' fields is 8 wide instead of 4.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqugDiUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqugUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqugGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqugSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugPrimary As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugPrimaryRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqugGrpQueue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugImpliedQueue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugImpliedQRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugChangeReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqugDeleteReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqugFlagsRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqugRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqugAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqugAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqugAuditId As Char()

            ''' <summary>
            ''' Same marshalling as the HP AsString, but the result has one character per byte of
            ''' this layout, so it is 133 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ar As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, ar, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    AsString = ByteArrayToString(ar)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same parsing as the HP FromString, but the input is padded to the QDBI width of 133
            ''' before the ANSI copy. A 120-character QDBI record therefore gains 13 trailing
            ''' spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me.GetType selects QDBIStruct, so the offsets follow the QDBI widths above.
                    ' RqugGroup starts at byte 19 here, not at byte 20 as in the HP layout.
                    Dim structOut As QDBIStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType), GLDSYS.D_REQ_USER_GROUP.QDBIStruct)
                    Marshal.FreeHGlobal(pnt)
                    Return structOut
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The width comes from the layout held in sQDBIInt, so the all-space fallback
                    ' matches the QDBI width.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GLDSYS.D_REQ_USER_GROUP.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), iSize)
                    End If
                    Dim sb As StringBuilder = New StringBuilder

                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Gives two bytes per character, like the HP version.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' The format string is trimmed and upper-cased, so "qdbi" and " QDBI " both select the
        ''' QDBI layout. Every other value is parsed with the HP layout. Each branch converts the
        ''' raw char arrays field by field into a fresh value. Me's own fields are never changed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_USER_GROUP
            Try
                ' Built through the one-argument constructor, so the result starts from that
                ' constructor's state, not from the default value.
                Dim tStruct As D_REQ_USER_GROUP = New D_REQ_USER_GROUP(Nothing)
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The parsed layout is stored in the shared field, not a local. Every
                        ' instance shares it, and it keeps the last parsed record until the next
                        ' call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character QDBI DI-user field goes through DeflateString with width
                        ' argument 2 and "0", not HPStrToVBStr like the text fields.
                        tStruct.RqugDiUser = QSSHPNET.DeflateString(New String(sQDBIInt.RqugDiUser), 2, "0", True)
                        tStruct.RqugUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugUser))
                        tStruct.RqugDiGroup = QSSHPNET.DeflateString(New String(sQDBIInt.RqugDiUser), 2, "0", True)
                        tStruct.RqugGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugGroup))
                        tStruct.RqugSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugSeq))
                        tStruct.RqugPrimary = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugPrimary))
                        tStruct.RqugPrimaryRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugPrimaryRfu))
                        tStruct.RqugGrpQDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RqugDiUser), 2, "0", True)
                        tStruct.RqugGrpQueue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugGrpQueue))
                        tStruct.RqugImpliedQueue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugImpliedQueue))
                        tStruct.RqugImpliedQRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugImpliedQRfu))
                        tStruct.RqugChangeReq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugChangeReq))
                        tStruct.RqugDeleteReq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugDeleteReq))
                        tStruct.RqugFlagsRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugFlagsRfu))
                        tStruct.RqugRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugRfu))
                        ' In the QDBI layout the audit date and time are 8-character fields read
                        ' by the unsigned-number converters, while the HP branch reads 4-character
                        ' fields with the COMP converters. The same audit value has a different
                        ' encoding in each layout.
                        tStruct.RqugAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqugAuditDate))
                        tStruct.RqugAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqugAuditTime), 0)
                        tStruct.RqugAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqugAuditId))
                    Case Else
                        ' Any format other than QDBI lands here, including an empty string, so the
                        ' 124-byte layout is the default. The parsed layout is kept in the shared
                        ' sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        tStruct.RqugDiUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugDiUser))
                        tStruct.RqugUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugUser))
                        tStruct.RqugDiGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugDiGroup))
                        tStruct.RqugGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugGroup))
                        tStruct.RqugSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugSeq))
                        tStruct.RqugPrimary = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugPrimary))
                        tStruct.RqugPrimaryRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugPrimaryRfu))
                        tStruct.RqugGrpQDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugGrpQDiNo))
                        tStruct.RqugGrpQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugGrpQueue))
                        tStruct.RqugImpliedQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugImpliedQueue))
                        tStruct.RqugImpliedQRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugImpliedQRfu))
                        tStruct.RqugChangeReq = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugChangeReq))
                        tStruct.RqugDeleteReq = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugDeleteReq))
                        tStruct.RqugFlagsRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugFlagsRfu))
                        tStruct.RqugRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugRfu))
                        ' The 4-character audit date and time go through the COMP converters, with
                        ' 0 passed as the second argument for the time. Every other field in this
                        ' branch is text read with HPStrToVBStr.
                        tStruct.RqugAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqugAuditDate))
                        tStruct.RqugAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.RqugAuditTime), 0)
                        tStruct.RqugAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqugAuditId))

                End Select

                Return tStruct

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_USER_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The value serialised is always Me, in the layout named by
        ''' DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a newly parsed value boxed as the interface. Being a structure, Me keeps its old
        ''' field values, so callers must use the returned object.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Partial Public Structure D_SHIP_ADDRESS
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Tag, ExtraData and DsdShipText are only set by the constructor below. A value made with
        ''' Dim and no New(...) has all three as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DsdRefDist As String
        Public DsdNo As String
        Public DsdDiNo As String
        ''' <summary>
        ''' VBFixedArray(5) gives an upper bound of 5, so the array holds six entries, indices 0 to
        ''' 5. This matches the New String(5) {} in the constructor.
        ''' </summary>
        <ArraySize(5), VBFixedArray(5)> Public DsdShipText As String()
        Public DsdAuditDate As Date
        Public DsdAuditId As String
        Public DsdAuditTime As Integer

        ''' <summary>
        ''' Shared layout instances used only for their marshalled size in GetSize. Marshal.SizeOf
        ''' takes the width from the layout type, so these empty values are enough.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes
        ''' an argument it never reads. Its job is to create Tag, an empty ExtraData dictionary and
        ''' the six-slot DsdShipText array.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            Me.DsdShipText = New String(5) {}
        End Sub


        ''' <summary>
        ''' Returns the marshalled byte width of the chosen layout, read from the type without
        ''' parsing any record. It is the width a caller needs when cutting a stream into whole
        ''' records.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim lITotalLen As Integer
            ' This comparison trims and upper-cases, as FromString does. Here "qdbi" or
            ' "QDBI " returns the QDBI layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    lITotalLen = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format other than QDBI, including an empty string, returns the HP layout
                    ' width. A misspelt format therefore silently yields the HP size rather than
                    ' an error.
                    lITotalLen = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' On failure both branches throw before reaching this line, so the returned length
            ' always comes from a successful SizeOf call.
            Return lITotalLen
        End Function

    End Structure

End Class
