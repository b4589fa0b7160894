' Converts buyer master records between their in-memory fields and two fixed-width text layouts: a
' 93-character QDBI layout, and a 78-character layout used for every other format string (labelled
' MPE). The public M_BUYER_MASTER members choose a layout from the trimmed, upper-cased format
' string and then work through one shared nested structure. AsString copies each field into
' sQDBIInt or sHPInt through QSSHPNET conversions and marshals the result to a string. FromString
' unmarshals a string into that same shared structure and converts each field back into a new
' record.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
#Region "Type Definitions"
    Partial Public Structure M_APC_ODOMETER
        Implements IMasterfileRetriever
#Region "Binary File Structure"
        Partial Private Structure QDBIStruct

            ' Template for string handling and marshalling methods
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Each byte becomes one character, so the string is as long as the array. A
                ' Nothing array instead yields spaces as long as the marshalled size of sQDBIInt.
                Dim str As String
                Try
                    ' It would be possible to cache the structure size associated with particular
                    ' structures if size detection was shown to be a performance bottleneck
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ' CType(Space(1), Char) is the single space character, repeated size
                        ' times.
                        str = New String(CType(Space(1), Char), size)
                    Else
                        ' Convert byteArray to a string
                        Dim ret As New StringBuilder()
                        For Each item As Byte In byteArray
                            ' Chr turns each byte into exactly one character, so no byte is merged
                            ' or split and the record keeps its byte positions.
                            ret.Append(Chr(item))
                        Next
                        str = ret.ToString()
                    End If
                Catch ex As Exception
                    ' The message box appears before the rethrow, so callers still receive an
                    ' ApplicationException. The original exception survives only as text in its
                    ' message, not as an inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_APC_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_APC_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function
            ''' <summary>
            ''' This encodes as UTF-16, giving two bytes per character, so it is not the
            ''' byte-for-byte inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex1 As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_APC_ODOMETER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_APC_ODOMETER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region
    End Structure

    Partial Public Structure M_BUYER_MASTER
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor. A record declared without
        ''' New(...) has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' None of the members shown here sets IsDirty, and records returned by FromString have it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
        Public BuyDist As String
        Public BuyBuyer As String
        Public BuyName As String
        Public BuyPoText As String
        Public BuyAuditDate As Date
        Public BuyAuditId As String
        Public BuyAuditTime As Integer
        ''' <summary>
        ''' BuyStatus and BuyRfu exist only in the QDBI layout. The other layout neither writes nor
        ''' reads them.
        ''' </summary>
        Public BuyStatus As String
        Public BuyRfu As String
        ''' <summary>
        ''' These scratch structures are shared by every instance. Each AsString or FromString call
        ''' overwrites all fields of the one it uses before reading it, so a result depends on that
        ''' call's input alone.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument is never read. Any value, including the Nothing that FromString passes,
        ''' gives a record with a fresh Tag and an empty ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Any other format string returns the 78-byte size of the non-QDBI layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim Size As Integer
            ' Like AsString and FromString, this comparison trims and upper-cases, so "qdbi" or
            ' "QDBI " returns the 93-byte QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size is 3+4+30+30+1+1+8+8+8 = 93, with one byte per marshalled Char
                    ' element.
                    Size = Marshal.SizeOf(sQDBIInt)
                Catch ex1 As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The size is 2+4+30+30+4+4+4 = 78.
                    Size = Marshal.SizeOf(sHPInt)
                Catch ex1 As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                End Try
            End If
            Return Size
        End Function
        ''' <summary>
        ''' Fills the shared layout structure field by field and then marshals it to a fixed-width
        ''' string. Each string field is padded with spaces to its width before conversion. PadRight
        ''' never shortens a value, so an overlong value reaches the conversion at full length. A
        ''' Nothing field is sent as spaces of the field width; for example, a Nothing BuyName
        ''' becomes 30 spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim str As String

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The order of these assignments does not matter. Byte positions come from
                        ' the declaration order in QDBIStruct, which places BuyStatus and BuyRfu
                        ' at offsets 67 and 68, ahead of the audit fields at 69, 77 and 85.
                        With sQDBIInt
                            If Not BuyDist Is Nothing Then
                                ' In the QDBI layout only BuyDist goes through InflateString, into
                                ' its 3-character field. FromString reads it back with
                                ' DeflateString and a width of 2, which is the BuyDist width in
                                ' the other layout.
                                .BuyDist = QSSHPNET.InflateString(BuyDist.PadRight(3), 3, "0", False)
                            Else
                                .BuyDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Not BuyBuyer Is Nothing Then
                                .BuyBuyer = QSSHPNET.VBStrToHPStr(BuyBuyer.PadRight(4), 4)
                            Else
                                .BuyBuyer = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not BuyName Is Nothing Then
                                .BuyName = QSSHPNET.VBStrToHPStr(BuyName.PadRight(30), 30)
                            Else
                                .BuyName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not BuyPoText Is Nothing Then
                                .BuyPoText = QSSHPNET.VBStrToHPStr(BuyPoText.PadRight(30), 30)
                            Else
                                .BuyPoText = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' In this layout the audit date and time are written as unsigned
                            ' numbers into 8-character fields, and BuyAuditId is padded to 8
                            ' rather than 4.
                            .BuyAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BuyAuditDate)
                            If Not BuyAuditId Is Nothing Then
                                .BuyAuditId = QSSHPNET.VBStrToHPStr(BuyAuditId.PadRight(8), 8)
                            Else
                                .BuyAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .BuyAuditTime = QSSHPNET.VarToHPUnsignedNum(BuyAuditTime, 8, False)
                            If Not BuyStatus Is Nothing Then
                                .BuyStatus = QSSHPNET.VBStrToHPStr(BuyStatus.PadRight(1), 1)
                            Else
                                .BuyStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not BuyRfu Is Nothing Then
                                .BuyRfu = QSSHPNET.VBStrToHPStr(BuyRfu.PadRight(1), 1)
                            Else
                                .BuyRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The filled structure is marshalled by its own AsString, giving
                            ' exactly 93 characters.
                            str = sQDBIInt.AsString
                        End With
                    Catch ex1 As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    End Try
                ' Any format string other than QDBI, for example "MPE" or " hp ", lands here and
                ' uses the 78-character layout.
                Case Else  'Default is MPE
                    Try
                        ' This layout has no status or reserved field, so BuyStatus and BuyRfu are
                        ' not written. A round trip through it returns them as Nothing.
                        With sHPInt
                            If Not BuyDist Is Nothing Then
                                ' Here BuyDist is a plain 2-character string, without the
                                ' inflation used in the QDBI branch.
                                .BuyDist = QSSHPNET.VBStrToHPStr(BuyDist.PadRight(2), 2)
                            Else
                                .BuyDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not BuyBuyer Is Nothing Then
                                .BuyBuyer = QSSHPNET.VBStrToHPStr(BuyBuyer.PadRight(4), 4)
                            Else
                                .BuyBuyer = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not BuyName Is Nothing Then
                                .BuyName = QSSHPNET.VBStrToHPStr(BuyName.PadRight(30), 30)
                            Else
                                .BuyName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not BuyPoText Is Nothing Then
                                .BuyPoText = QSSHPNET.VBStrToHPStr(BuyPoText.PadRight(30), 30)
                            Else
                                .BuyPoText = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' The audit date and time use COMP conversions into the 4-character
                            ' HPStruct fields, rather than the unsigned-number form used by QDBI.
                            .BuyAuditDate = QSSHPNET.VBDateToCOMP(BuyAuditDate)
                            If Not BuyAuditId Is Nothing Then
                                ' BuyAuditId gets 4 characters here, against 8 in QDBI.
                                .BuyAuditId = QSSHPNET.VBStrToHPStr(BuyAuditId.PadRight(4), 4)
                            Else
                                .BuyAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .BuyAuditTime = QSSHPNET.VarToCOMP(BuyAuditTime, 8, False)
                            str = sHPInt.AsString
                        End With
                    Catch ex1 As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    End Try

            End Select
            ' The code only gets here when no exception occurred, because every Catch above
            ' throws.
            Return str
        End Function
        ''' <summary>
        ''' Ignores this instance's fields and builds a new record from str. Only the shared
        ''' structure for the chosen layout is overwritten. Fields absent from that layout keep
        ''' their defaults, so after a non-QDBI read BuyStatus and BuyRfu are Nothing and IsDirty is
        ''' False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BUYER_MASTER
            Dim rec As M_BUYER_MASTER
            Try
                ' Calling the constructor gives the returned record its own Tag and ExtraData,
                ' separate from this instance's.
                rec = New M_BUYER_MASTER(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The fresh structure replaces the shared one, so the field reads below
                        ' see this string's data.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' New String turns each marshalled Char array back into text before
                        ' conversion. For example, BuyName comes from zero-based positions 7 to 36
                        ' of the 93-character string.
                        rec.BuyDist = QSSHPNET.DeflateString(New String(sQDBIInt.BuyDist), 2, "0", True)
                        rec.BuyBuyer = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuyBuyer))
                        rec.BuyName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuyName))
                        rec.BuyPoText = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuyPoText))
                        rec.BuyAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BuyAuditDate))
                        rec.BuyAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuyAuditId))
                        rec.BuyAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BuyAuditTime), False)
                        rec.BuyStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuyStatus))
                        rec.BuyRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuyRfu))
                    Case Else
                        ' The same pattern applies to the 78-character layout. For example,
                        ' BuyName comes from positions 6 to 35 and BuyAuditDate from 66 to 69.
                        sHPInt = sHPInt.FromString(str)
                        rec.BuyDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuyDist))
                        rec.BuyBuyer = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuyBuyer))
                        rec.BuyName = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuyName))
                        rec.BuyPoText = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuyPoText))
                        rec.BuyAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BuyAuditDate))
                        rec.BuyAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuyAuditId))
                        rec.BuyAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.BuyAuditTime), False)
                End Select
                Return rec
            Catch ex1 As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' obj is not read. The string comes from this instance, using the same format rules as
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new record boxed as IMasterfileRetriever, which callers cast back to
        ''' M_BUYER_MASTER. This instance is left unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
#Region "Binary File Structure"
        ''' <summary>
        ''' The fields sit in a 78-character layout: BuyDist 0-1, BuyBuyer 2-5, BuyName 6-35,
        ''' BuyPoText 36-65, BuyAuditDate 66-69, BuyAuditId 70-73, BuyAuditTime 74-77. Declaration
        ''' order sets these offsets, so reordering the members changes the record format.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BuyDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyBuyer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BuyName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BuyPoText() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyAuditTime() As Char

            ' Template for string handling and marshalling methods
            Friend Function AsString() As String
                ' Marshals this structure into unmanaged memory and copies it out byte by byte.
                ' The string is therefore exactly SizeOf(Me) characters long, 78 here.
                Dim str As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally even when marshalling fails, and
                    ' the error then reaches the outer Catch.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Converting one byte to one character keeps the string length equal to the
                    ' layout size.
                    str = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function
            ''' <summary>
            ''' Builds a new structure from a record string. Me supplies only the size and type, and
            ''' its own fields are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_BUYER_MASTER.HPStruct
                Dim result As M_BUYER_MASTER.HPStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating null.
                    ' PtrToStructure then reads SizeOf(Me) bytes, so a shorter str is first
                    ' padded with spaces to 78 characters for this layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads only the first 78 bytes, so any characters beyond the
                    ' layout in a longer str are ignored.
                    result = CType(Marshal.PtrToStructure(ptr, Me.GetType), M_BUYER_MASTER.HPStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex1 As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                End Try
                Return result
            End Function

            ' Template for string handling and marshalling methods
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim str As String
                Try
                    ' It would be possible to cache the structure size associated with particular
                    ' structures if size detection was shown to be a performance bottleneck
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array gives 78 spaces, sized from sHPInt.
                    If (byteArray Is Nothing) Then
                        str = New String(CType(Space(1), Char), size)
                    Else
                        ' Convert byteArray to a string
                        Dim ret As New StringBuilder()
                        For Each item As Byte In byteArray
                            ret.Append(Chr(item))
                        Next
                        str = ret.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function
            ''' <summary>
            ''' The result has two bytes per character, for example 156 bytes for a 78-character
            ''' record.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex1 As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The fields sit in a 93-character layout: BuyDist 0-2, BuyBuyer 3-6, BuyName 7-36,
            ''' BuyPoText 37-66, BuyStatus 67, BuyRfu 68, BuyAuditDate 69-76, BuyAuditId 77-84,
            ''' BuyAuditTime 85-92. The status and reserved bytes come before the audit fields here,
            ''' unlike the member order in M_BUYER_MASTER.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BuyDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyBuyer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BuyName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BuyPoText() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BuyStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BuyRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuyAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuyAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuyAuditTime() As Char

            ' Template for string handling and marshalling methods
            Friend Function AsString() As String
                ' Uses the same marshalling as the 78-character layout and produces exactly 93
                ' characters.
                Dim str As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    str = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function
            ''' <summary>
            ''' Me contributes only its size and type. PtrToStructure reads just the first 93 bytes,
            ''' so extra characters in str are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_BUYER_MASTER.QDBIStruct
                Dim result As M_BUYER_MASTER.QDBIStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The same rule applies here with this layout's size: a shorter str is padded
                    ' with spaces to 93 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    result = CType(Marshal.PtrToStructure(ptr, Me.GetType), M_BUYER_MASTER.QDBIStruct)
                    ' The block can be freed here because PtrToStructure has already copied its
                    ' bytes into the result's managed arrays.
                    Marshal.FreeHGlobal(ptr)
                Catch ex1 As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_BUYER_MASTER.  message>" & ex1.Message.ToString & "<stacktrace>" & ex1.StackTrace.ToString)
                End Try
                Return result
            End Function

        End Structure

#End Region

    End Structure
#End Region

End Class
