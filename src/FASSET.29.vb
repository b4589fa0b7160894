' Converts two fixed-width masterfile records, an inventory set and an odometer, to and from flat
' strings in two layouts: the HP record, and the QDBI record chosen when the trimmed, uppercased
' format name is "QDBI". For ODOMETER, AsString copies the public fields into a shared private
' layout structure, which marshals itself to unmanaged memory and returns its bytes as one
' character each. FromString goes the other way: it pads the string to the record length, overlays
' the layout on it, and converts each character array back into a field of a new ODOMETER. Each
' catch shows a message box and then throws an ApplicationException that carries only the text of
' the original error.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class FASSET

    Partial Public Structure M_INV_SET
        Implements IMasterfileRetriever

#Region "Private Structures - define and overlay actual FBMS data "
#Region "HP 3000/MPE structures"
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Returns the record's marshaled bytes as a string, one character per byte, so the
            ''' string length equals Marshal.SizeOf of the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The byte array is given the same length as the unmanaged buffer, so the Copy
                    ' below fills it exactly.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        ' Freeing the buffer in Finally releases it even when marshaling or
                        ' copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The dialog is shown before the throw, so callers on a UI thread see the
                    ' error twice: once in the box and once through the ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The string is copied to unmanaged memory as ANSI with a terminating null, and
            ''' PtrToStructure then reads Marshal.SizeOf bytes from it. A shorter input is therefore
            ''' first padded with spaces to one full record. Characters past the record length, such
            ''' as a trailing linefeed, are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' A Nothing input is passed through without padding, because PadRight cannot
                    ' be called on Nothing.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim aStruct As HPStruct = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' PtrToStructure has already copied the bytes into the managed aStruct, so the
                    ' buffer can be freed before aStruct is returned.
                    Marshal.FreeHGlobal(ptr)
                    Return aStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is used only when the array is Nothing; in that case the result is
                    ' a blank record of the shared HP layout's length.
                    Dim intTemp As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), intTemp)
                    End If
                    Dim strT As New StringBuilder()
                    For Each byteT As Byte In byteArray
                        ' Chr maps 0 to 127 straight to ASCII and maps higher values through the
                        ' current ANSI code page. Embedded zero bytes become null characters, so
                        ' no byte is dropped.
                        strT.Append(Chr(byteT))
                    Next
                    Return strT.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding yields UTF-16 little-endian, two bytes per character, so "AB"
            ''' becomes 4 bytes. This is not the reverse of ByteArrayToString, which maps one byte
            ''' to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As UnicodeEncoding = New UnicodeEncoding()
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#Region "QDBI  structures - QDBIMicro format. In this format the string bytes are always divisable by 2.  FBMS stores like this, but appends a linefeed or other extra padded characters to the end of the string that must be truncated to bring it back round."
        ''' <summary>
        ''' The layout is sequential with Pack 1 and ANSI characters, so fields sit in declaration
        ''' order with no gaps and each Char occupies one byte. The record length is therefore the
        ''' sum of the SizeConst values: 3 + 6 + 30 + twelve fields of 8 = 135.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, Charset:=CharSet.Ansi)> _
        Private Structure QDBIStruct

            ''' <summary>
            ''' Occupies offsets 0 to 2 of the record.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=3)> _
            Friend DiNo() As Char
            ''' <summary>
            ''' Occupies offsets 3 to 8.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=6)> _
            Friend InvSet() As Char
            ''' <summary>
            ''' Occupies offsets 9 to 38. It is the widest field.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=30)> _
            Friend InvSetDesc() As Char
            ''' <summary>
            ''' The twelve 8-character date, time and audit fields follow in groups of three
            ''' (create, close, reopen, delete), starting at offset 39.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend CreateDate() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend CreateTime() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend CreateAudit() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend CloseDate() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend CloseTime() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend CloseAudit() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend ReopenDate() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend ReopenTime() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend ReopenAudit() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend DeleteDate() As Char
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend DeleteTime() As Char
            ''' <summary>
            ''' This is the last field, ending at offset 134, which gives the 135-character record.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=8)> _
            Friend DeleteAudit() As Char

            ''' <summary>
            ''' This works the same way as the HP record's AsString, so the string it returns is
            ''' always 135 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' As in the HP record, a shorter input is first padded with spaces to the
            ''' 135-character record, and anything after that length is not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' As in the HP record, Nothing is passed through without padding.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim aStruct As QDBIStruct = Marshal.PtrToStructure(ptr, Me.GetType)
                    Marshal.FreeHGlobal(ptr)
                    Return aStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' For a Nothing array, it returns as many blanks as the shared QDBI record's marshaled
            ''' size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intTemp As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), intTemp)
                    End If
                    Dim strT As New StringBuilder()
                    For Each byteT As Byte In byteArray
                        strT.Append(Chr(byteT))
                    Next
                    Return strT.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This produces two UTF-16 bytes per character, the same as the HP record's
            ''' StringToByteArray.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As UnicodeEncoding = New UnicodeEncoding()
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>M_INV_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region

    End Structure

    Partial Public Structure ODOMETER
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by New(dummy). A default ODOMETER, such as one
        ''' declared without New, holds Nothing in both.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#Region "Private Structures - define and overlay actual FBMS data "
#Region "HP 3000/MPE structures"
        ''' <summary>
        ''' With Pack 1 and one byte per Char, the record length is 2 + 2 + 10 = 14. That is the
        ''' value GetSize returns for any format other than QDBI.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, Charset:=CharSet.Ansi)> _
        Private Structure HPStruct

            ''' <summary>
            ''' Occupies offsets 0 to 1 of the HP record.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=2)> _
            Friend FaomDiNo() As Char
            ''' <summary>
            ''' Occupies offsets 2 to 3.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=2)> _
            Friend FaomType() As Char
            ''' <summary>
            ''' Occupies offsets 4 to 13.
            ''' </summary>
            <MarshalAs( _
               UnmanagedType.ByValArray, _
               SizeConst:=10)> _
            Friend FaomNextNo() As Char

            ''' <summary>
            ''' Returns a string of exactly 14 characters, one per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A shorter input is padded with blanks to the 14-character record, and anything after
            ''' that length is not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Unlike the inventory-set records, this calls PadRight directly. A Nothing
                    ' input therefore raises NullReferenceException, which the catch turns into an
                    ' ApplicationException. For example, "0102" is padded to 14 characters and
                    ' read as FaomDiNo "01", FaomType "02" and a FaomNextNo of ten blanks.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(iSize))
                    Dim aStruct As HPStruct = Marshal.PtrToStructure(ptr, Me.GetType)
                    Marshal.FreeHGlobal(ptr)
                    Return aStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Marshal.SizeOf(sHPInt) is 14, so a Nothing array gives 14 spaces.
                    Dim intTemp As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), intTemp)
                    End If
                    Dim strT As New StringBuilder()
                    For Each byteT As Byte In byteArray
                        strT.Append(Chr(byteT))
                    Next
                    Return strT.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This encodes as UTF-16, so a 14-character record would give 28 bytes, not the 14 the
            ''' layout holds.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As UnicodeEncoding = New UnicodeEncoding()
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#Region "QDBI  structures - QDBIMicro format. In this format the string bytes are always divisable by 2.  FBMS stores like this, but appends a linefeed or other extra padded characters to the end of the string that must be truncated to bring it back round."

#End Region
#End Region

        ''' <summary>
        ''' The argument is ignored. It exists only so that callers such as FromString can get a
        ''' constructor that creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format name is trimmed and uppercased, as in AsString and FromString, so " qdbi"
        ''' returns the QDBI size. Any other value, including Nothing, gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The size comes from the shared layout instances, not from any ODOMETER's field
            ' values. The HP branch therefore always returns 14.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' This fills the shared layout for the selected format from this instance's fields and
        ''' then marshals it. Because the layout is Shared, every ODOMETER writes into the same
        ''' record, and each call overwrites the previous one.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim str As String = Trim(UCase(DataFormatString))
            If str = "QDBI" Then
                Try
                    With sQDBIInt
                        ' The division number is 3 characters wide in the QDBI record but 2 in HP,
                        ' and it is built with InflateString and "0". FromString's QDBI branch
                        ' brings it back to 2 with DeflateString and the same "0", so the widths
                        ' and pad character in both methods must stay matched.
                        If FaomDiNo IsNot Nothing Then .FaomDiNo = QSSHPNET.InflateString(FaomDiNo.PadRight(3), 3, "0", False) Else .FaomDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        If FaomType IsNot Nothing Then .FaomType = QSSHPNET.VBStrToHPStr(FaomType.PadRight(2), 2) Else .FaomType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If FaomNextNo IsNot Nothing Then .FaomNextNo = QSSHPNET.VBStrToHPStr(FaomNextNo.PadRight(10), 10) Else .FaomNextNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        ' Only the QDBI record takes the audit date, id and time. Each integer is
                        ' converted at width 8 with 0 as the last argument.
                        .FaomAuditDate = QSSHPNET.VBDateToHPUnsignedNum(FaomAuditDate)
                        .FaomAuditId = QSSHPNET.VarToHPUnsignedNum(FaomAuditId, 8, 0)
                        .FaomAuditTime = QSSHPNET.VarToHPUnsignedNum(FaomAuditTime, 8, 0)
                    End With
                    ' This marshals the shared QDBI record just filled above.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' A Nothing field is written as blanks of the field's width. PadRight only
                        ' lengthens a value, so a FaomType of "A" becomes "A " before conversion.
                        If FaomDiNo IsNot Nothing Then .FaomDiNo = QSSHPNET.VBStrToHPStr(FaomDiNo.PadRight(2), 2) Else .FaomDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If FaomType IsNot Nothing Then .FaomType = QSSHPNET.VBStrToHPStr(FaomType.PadRight(2), 2) Else .FaomType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' FaomNextNo fills all ten characters at offsets 4 to 13 of the HP record.
                        If FaomNextNo IsNot Nothing Then .FaomNextNo = QSSHPNET.VBStrToHPStr(FaomNextNo.PadRight(10), 10) Else .FaomNextNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                    End With
                    ' The HP record has no audit slots, so FaomAuditDate, FaomAuditId and
                    ' FaomAuditTime are not written in this format.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Parses str in the named format into a new ODOMETER and leaves this instance's fields
        ''' unchanged. The result starts with IsDirty False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ODOMETER
            Try
                ' Building the result with New(Nothing) means its Tag and ExtraData are already
                ' created.
                Dim aStruct As New FASSET.ODOMETER(Nothing)
                Dim strT As String = Trim(UCase(DataFormatString))
                If strT = "QDBI" Then
                    ' The parsed record is stored back into the shared field, so the With block
                    ' below reads the new values. It also replaces whatever the last AsString left
                    ' there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' This reduces the 3-character QDBI division number to 2 characters with
                        ' "0", reversing the widening done in AsString.
                        aStruct.FaomDiNo = QSSHPNET.DeflateString(New String(.FaomDiNo), 2, "0", True)
                        aStruct.FaomType = QSSHPNET.HPStrToVBStr(New String(.FaomType))
                        aStruct.FaomNextNo = QSSHPNET.HPStrToVBStr(New String(.FaomNextNo))
                        ' The audit values are read only from a QDBI record.
                        aStruct.FaomAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.FaomAuditDate))
                        aStruct.FaomAuditId = QSSHPNET.HPUnsignedNumToVar(New String(.FaomAuditId))
                        aStruct.FaomAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.FaomAuditTime))
                    End With
                Else
                    ' The HP branch reads only three strings. After an HP round trip,
                    ' FaomAuditDate holds Date's default and FaomAuditId and FaomAuditTime hold 0.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        aStruct.FaomDiNo = QSSHPNET.HPStrToVBStr(New String(.FaomDiNo))
                        aStruct.FaomType = QSSHPNET.HPStrToVBStr(New String(.FaomType))
                        aStruct.FaomNextNo = QSSHPNET.HPStrToVBStr(New String(.FaomNextNo))
                    End With
                End If
                Return aStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not read. This instance is serialized, so callers must call the
        ''' method on the object they want converted.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The new ODOMETER is a structure, so it is returned boxed behind the interface, and
        ''' callers must cast it back to read its fields.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' These public fields are what callers read and write. A Nothing string field is
        ''' serialized as blanks of the field's width.
        ''' </summary>
        Public FaomDiNo As String
        Public FaomType As String
        Public FaomNextNo As String
        ''' <summary>
        ''' The three audit fields are stored only by the QDBI format.
        ''' </summary>
        Public FaomAuditDate As Date
        Public FaomAuditId As Integer
        Public FaomAuditTime As Integer

        ''' <summary>
        ''' These are scratch records shared by all ODOMETER values. Every call to AsString,
        ''' FromString and GetSize uses them.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
    End Structure

End Class
