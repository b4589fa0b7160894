' Maps one request-queue user record between a fixed-width text record and a structure with typed
' members, in one of two layouts chosen by a format name: "QDBI", or the HP layout for any other
' name. The public FromString parses the text into the matching nested layout through interop
' marshaling, then converts each character field into a string, Double, Date or Integer with the
' imported helpers. Each parsed layout is kept in a shared field and overwritten on every call.
' ObjectToString and StringToObject meet the retriever interface by delegating to AsString and
' FromString. GetSize on D_REQ_ROUTE_PATH reports the byte width of a layout.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

#Region "Database Structure Definitions"
Partial Public Structure D_REQ_QUEUE_USER
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' HP record image. With sequential layout and the default ANSI character set, each Char
    ''' marshals to one byte with no padding, so the fields sum to 104 bytes
    ''' (2+12+2+16+5×1+5+6+44+4+4+4). Field order here is the byte order of the record and must not
    ''' be changed.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> Private Structure HPStruct
        ''' <summary>
        ''' Marked BINARY, so it may hold any byte value rather than printable text.
        ''' </summary>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend RqquDiQueue() As Char   '+2                 BINARY      X(02)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
        Friend RqquQueue() As Char   '+12                X(12)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend RqquDiUser() As Char   '+2                 BINARY      X(02)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
        Friend RqquUser() As Char   '+16                X(16)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquOwnerFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquNotifyFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquApprovalFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquReplaceRouteFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquUseAppMaxFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=5)> _
        Friend RqquFlagsRfu() As Char   '+5                 X(5)
        ''' <summary>
        ''' Packed decimal: 9 integer digits plus 2 decimals plus a sign nibble make 12 nibbles,
        ''' which is the 6 bytes reserved here.
        ''' </summary>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
        Friend RqquAppMax() As Char   '+6                 P9(9)V9(2)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=44)> _
        Friend RqquRfu() As Char   '+44                X(44)
        ''' <summary>
        ''' The audit date and time each take 4 bytes in this layout, against 8 zoned characters in
        ''' the QDBI layout.
        ''' </summary>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend RqquAuditDate() As Char   '+4                 P9(7)COMP-3
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend RqquAuditTime() As Char   '+4                 P9(7)COMP-3
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend RqquAuditId() As Char   '+4                 X(04)

        ''' <summary>
        ''' Writes this layout to unmanaged memory and turns each byte into one character, so the
        ''' result is exactly SizeOf characters long (104 here).
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim size As Integer
                size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                ' The buffer holds SizeOf bytes, matching the allocation so that Copy reads the
                ' whole block and nothing past it.
                Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                Try
                    System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                Finally
                    ' Runs in Finally, so the unmanaged block is released even when StructureToPtr
                    ' or Copy throws.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                End Try
                Return ByteArrayToString(arr)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Uses Me only for its size and type. The result is a new structure, which callers assign
        ''' back to the shared field.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As HPStruct

            Try
                Dim size As Integer
                Dim ptr As IntPtr
                Dim [structure] As HPStruct

                size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                ' PtrToStructure reads exactly SizeOf bytes from this buffer. A shorter string is
                ' therefore first padded with spaces to that many characters, one per byte after
                ' ANSI conversion, so the layout is never filled from memory past the text.
                ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                ' Each ANSI byte becomes one Char, so the fields are filled in declaration order.
                ' A string longer than SizeOf has its extra characters ignored.
                [structure] = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                FromString = [structure]
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Maps each byte to Chr of that byte, giving one character per byte. A Nothing array
        ''' instead yields SizeOf spaces, 104 for this layout.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                Dim stringSize As Integer
                ' Sizes the blank result from the shared HP layout, which has the same type as
                ' this structure.
                stringSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                If byteArray Is Nothing Then
                    ByteArrayToString = New String(CChar(Space(1)), stringSize)
                Else
                    Dim data As New System.Text.StringBuilder
                    Dim byt As Byte
                    For Each byt In byteArray
                        data.Append(Chr(byt))
                    Next byt
                    ByteArrayToString = data.ToString
                End If
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Encodes as UTF-16 with two bytes per character, so "AB" gives 4 bytes. This is unlike
        ''' ByteArrayToString, which maps one byte to one character.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As New System.Text.UnicodeEncoding
                StringToByteArray = encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' QDBI record image, with one byte per Char as in the HP layout: 3+12+16+5×1+5+12+38+8+8+8 =
    ''' 115 bytes. It has no separate user key field, and its numbers are held as zoned digits
    ''' rather than packed bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> Private Structure QDBIStruct
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend RqquDiQueue() As Char   '+3                 BINARY      X(03)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
        Friend RqquQueue() As Char   '+12                X(12)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
        Friend RqquUser() As Char   '+16                X(16)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquOwnerFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquNotifyFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquApprovalFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquReplaceRouteFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend RqquUseAppMaxFlag() As Char   '+1                 X(01)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=5)> _
        Friend RqquFlagsRfu() As Char   '+5                 X(5)
        ''' <summary>
        ''' 12 zoned characters: 9 integer digits and 2 implied decimals, plus one further position.
        ''' </summary>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
        Friend RqquAppMax() As Char   '+12                Z(09)V9(02)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=38)> _
        Friend RqquRfu() As Char   '+38                X(38)
        ''' <summary>
        ''' The audit date, time and id take 8 characters each here, twice their width in the HP
        ''' layout.
        ''' </summary>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend RqquAuditDate() As Char   '+8                 Z(08)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend RqquAuditTime() As Char   '+8                 Z(08)
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend RqquAuditId() As Char   '+8                 X(08)

        ''' <summary>
        ''' Works as in the HP layout, but the result is 115 characters long.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim size As Integer
                size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                Try
                    System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                Finally
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                End Try
                Return ByteArrayToString(arr)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Pads and parses as the HP FromString does, with 115 as the padded length.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
                Dim size As Integer
                Dim ptr As IntPtr
                Dim [structure] As QDBIStruct

                size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                [structure] = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                FromString = [structure]
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Blank fallback for a Nothing array: 115 spaces, sized from the shared QDBI layout.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                Dim stringSize As Integer
                stringSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    ByteArrayToString = New String(CChar(Space(1)), stringSize)
                Else
                    Dim data As New System.Text.StringBuilder
                    Dim byt As Byte
                    For Each byt In byteArray
                        data.Append(Chr(byt))
                    Next byt
                    ByteArrayToString = data.ToString
                End If
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' UTF-16 encoding with two bytes per character, as in the HP layout.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As New System.Text.UnicodeEncoding
                StringToByteArray = encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' Returns a new structure and leaves this instance unchanged, apart from overwriting the
    ''' shared layout field that matches the format.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_QUEUE_USER
        Try
            ' The constructor argument is ignored. Calling it ensures the reference members are
            ' created rather than left as Nothing.
            Dim [structure] As New D_REQ_QUEUE_USER(Nothing)
            ' The match ignores case and surrounding blanks, so " qdbi " selects QDBI. Every other
            ' value, including an empty one, falls to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Parses into the shared QDBI layout first, then reads each field from it, so
                    ' the two steps must stay in this order.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI field is 3 characters wide, and DeflateString is called with a
                    ' width of 2 to match the 2-character HP field.
                    [structure].RqquDiQueue = (DeflateString(sQDBIInt.RqquDiQueue, 2, "0", True))
                    [structure].RqquQueue = (HPStrToVBStr(sQDBIInt.RqquQueue))
                    [structure].RqquDiUser = (DeflateString(sQDBIInt.RqquDiQueue, 2, "0", True))
                    [structure].RqquUser = (HPStrToVBStr(sQDBIInt.RqquUser))
                    [structure].RqquOwnerFlag = (HPStrToVBStr(sQDBIInt.RqquOwnerFlag))
                    [structure].RqquNotifyFlag = (HPStrToVBStr(sQDBIInt.RqquNotifyFlag))
                    [structure].RqquApprovalFlag = (HPStrToVBStr(sQDBIInt.RqquApprovalFlag))
                    [structure].RqquReplaceRouteFlag = (HPStrToVBStr(sQDBIInt.RqquReplaceRouteFlag))
                    [structure].RqquUseAppMaxFlag = (HPStrToVBStr(sQDBIInt.RqquUseAppMaxFlag))
                    [structure].RqquFlagsRfu = (HPStrToVBStr(sQDBIInt.RqquFlagsRfu))
                    ' Zoned digits with 2 implied decimals, converted to Double.
                    [structure].RqquAppMax = CType(QDBISignedNumToVar(sQDBIInt.RqquAppMax, 2), Double)
                    [structure].RqquRfu = (HPStrToVBStr(sQDBIInt.RqquRfu))
                    ' Eight unsigned zoned digits converted to a Date. The time is parsed with 0
                    ' decimals and narrowed to Integer.
                    [structure].RqquAuditDate = (HPUnsignedNumToVBDate(sQDBIInt.RqquAuditDate))
                    [structure].RqquAuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.RqquAuditTime, 0))
                    [structure].RqquAuditId = (HPStrToVBStr(sQDBIInt.RqquAuditId))
                Case Else
                    ' Any unrecognized format name lands here, so a misspelled "QDBI" is parsed
                    ' silently with the 104-byte HP layout.
                    sHPInt = sHPInt.FromString(str)
                    [structure].RqquDiQueue = (HPStrToVBStr(sHPInt.RqquDiQueue))
                    [structure].RqquQueue = (HPStrToVBStr(sHPInt.RqquQueue))
                    [structure].RqquDiUser = (HPStrToVBStr(sHPInt.RqquDiUser))
                    [structure].RqquUser = (HPStrToVBStr(sHPInt.RqquUser))
                    [structure].RqquOwnerFlag = (HPStrToVBStr(sHPInt.RqquOwnerFlag))
                    [structure].RqquNotifyFlag = (HPStrToVBStr(sHPInt.RqquNotifyFlag))
                    [structure].RqquApprovalFlag = (HPStrToVBStr(sHPInt.RqquApprovalFlag))
                    [structure].RqquReplaceRouteFlag = (HPStrToVBStr(sHPInt.RqquReplaceRouteFlag))
                    [structure].RqquUseAppMaxFlag = (HPStrToVBStr(sHPInt.RqquUseAppMaxFlag))
                    [structure].RqquFlagsRfu = (HPStrToVBStr(sHPInt.RqquFlagsRfu))
                    ' Unpacks 9 integer and 2 decimal digits from the 6 packed bytes. The Double
                    ' keeps the scale, so digits 12345678901 with a positive sign give
                    ' 123456789.01.
                    [structure].RqquAppMax = CDbl(COMP3ToVar(sHPInt.RqquAppMax, 9, 2))
                    [structure].RqquRfu = (HPStrToVBStr(sHPInt.RqquRfu))
                    ' The 4-byte binary date and time go through the COMP converters. The time is
                    ' parsed with 0 decimals and narrowed to Integer.
                    [structure].RqquAuditDate = (COMPToVBDate(sHPInt.RqquAuditDate))
                    [structure].RqquAuditTime = CInt(COMPToVar(sHPInt.RqquAuditTime, 0))
                    [structure].RqquAuditId = (HPStrToVBStr(sHPInt.RqquAuditId))
            End Select
            FromString = [structure]
        Catch ex As Exception
            ' Callers see a modal message box first, then an ApplicationException whose message
            ' carries the original message and stack trace as text.
            MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw (New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
        End Try
    End Function

    ''' <summary>
    ''' Formats this instance and does not read obj.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return Me.AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Boxes the newly parsed structure as the interface. This instance's own fields stay as they
    ''' were.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        Return CType(Me.FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
    End Function
End Structure

<System.Serializable()> _
Partial Public Structure D_REQ_ROUTE_PATH
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Free slots for callers: Tag and ExtraData are created by the constructor and not read
    ''' anywhere else here.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    ''' <summary>
    ''' Nothing here sets or clears this flag.
    ''' </summary>
    Public IsDirty As Boolean
    Public RqrpDiRoute As String
    Public RqrpRoute As String
    Public RqrpSeq As String
    Public RqrpDiNode As String
    Public RqrpNode As String
    Public RqrpReferred As String
    Public RqrpReferredRfu As String
    Public RqrpRfu As String
    ''' <summary>
    ''' Audit values are stored already converted: a Date, and the time as an Integer.
    ''' </summary>
    Public RqrpAuditDate As Date
    Public RqrpAuditTime As Integer
    Public RqrpAuditId As String
    ''' <summary>
    ''' Default-valued instances of the layout structures, used only as arguments to Marshal.SizeOf
    ''' in GetSize.
    ''' </summary>
    Private Shared sHPInt As HPStruct = Nothing
    Private Shared sQDBIInt As QDBIStruct = Nothing

    ''' <summary>
    ''' Visual Basic structures cannot declare a parameterless constructor, so the unused argument
    ''' exists only to allow this one. It creates Tag and ExtraData.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Me.Tag = New Object
        Me.ExtraData = New Dictionary(Of String, Object)
    End Sub
    ''' <summary>
    ''' Returns the byte width of a whole record in the chosen layout, so callers can read or slice
    ''' exactly one record per string.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        ' This test trims and upper-cases the name first, as FromString does. Here " qdbi"
        ' gets the QDBI size.
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                ' Reports and rethrows as ApplicationException, following the same pattern as the
                ' other methods.
                MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        Else
            Try
                ' Every name other than QDBI, including empty, takes this branch.
                GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End If
    End Function
End Structure
#End Region 'Database Structure Definitions

End Class
