' Converts FASSET records between .NET fields and fixed-width character strings in one of two
' layouts, chosen by a format name: "QDBI", or any other name for the MPE layout. BC_XREF keeps
' the record as ordinary fields. Its AsString copies those fields into a shared nested layout
' structure and serializes it, and its FromString parses a string into that same shared structure
' and copies the values out. ASSET_UDF defines its two layouts here, and each one turns itself
' into a string with one character per byte and parses such a string back. Every failure is shown
' in a message box and then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class FASSET
    Partial Public Structure BC_XREF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Neither AsString nor FromString reads or writes Tag, ExtraData or IsDirty, so these
        ''' values never appear in the record string.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Only the String constructor creates this dictionary, so a BC_XREF made with the default
        ''' constructor has Nothing here.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RefDi As String
        Public No As String
        Public FaRefDi As String
        Public FaIdNo As String
        ''' <summary>
        ''' The three audit fields are written and read only in the QDBI branches, so after
        ''' FromString with an MPE layout they keep their default values.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AuditId As Integer

        ''' <summary>
        ''' These layout buffers are Shared, so every BC_XREF instance and call uses the same pair.
        ''' Whatever one call writes into them stays there until the next call overwrites it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this unused argument is
        ''' what lets callers get Tag and ExtraData created. FromString relies on it by passing
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record width for the chosen layout. The name is trimmed and upper-cased
        ''' first, so "QDBI" or lowercase "qdbi" selects the QDBI layout, and any other value gives
        ''' the MPE width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Passing the structure boxes a copy, and with Pack 1 and ANSI single-byte
                    ' characters the size is the sum of its SizeConst widths.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The same pattern appears throughout: a modal message box that waits for the
                    ' user, then a new ApplicationException carrying the text. Callers receive
                    ' ApplicationException instead of the original exception type.
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Each field is padded to its column width and written into the shared layout structure,
        ''' which is then serialized. A field that is Nothing becomes a column of spaces. PadRight
        ''' never shortens, so a value longer than its column, such as an 11-character No, reaches
        ''' the converter unchanged along with the width argument.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dataFormat As String = Trim(UCase(DataFormatString))
            If dataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If RefDi IsNot Nothing Then
                            ' In the QDBI layout RefDi takes 3 characters and goes through
                            ' InflateString with "0". In the MPE branch it takes 2 characters and
                            ' goes through VBStrToHPStr.
                            .RefDi = CType(QSSHPNET.InflateString(RefDi.PadRight(3), 3, "0", False), Char())
                        Else
                            .RefDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If No IsNot Nothing Then
                            .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(10), 10), Char())
                        Else
                            .No = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        ' The QDBI branch does not write FaRefDi. FromString fills FaRefDi from
                        ' the RefDi column in this layout.
                        If FaIdNo IsNot Nothing Then
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(FaIdNo.PadRight(10), 10), Char())
                        Else
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        ' The audit values are converted with a width argument of 8 and 0 as the
                        ' last argument, whatever their size.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        .AuditId = CType(QSSHPNET.VarToHPUnsignedNum(AuditId, 8, 0), Char())
                    End With
                    ' Returns the serialization of the shared sQDBIInt, which keeps these values
                    ' after the call returns.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The MPE branch writes four columns, with FaRefDi as its own 2-character
                    ' column and no audit fields.
                    With sHPInt
                        If RefDi IsNot Nothing Then
                            .RefDi = CType(QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2), Char())
                        Else
                            .RefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If No IsNot Nothing Then
                            .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(10), 10), Char())
                        Else
                            .No = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If FaRefDi IsNot Nothing Then
                            .FaRefDi = CType(QSSHPNET.VBStrToHPStr(FaRefDi.PadRight(2), 2), Char())
                        Else
                            .FaRefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FaIdNo IsNot Nothing Then
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(FaIdNo.PadRight(10), 10), Char())
                        Else
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                    End With
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Reads only str and the format name, not this instance's fields, and returns a new
        ''' BC_XREF built with the String constructor. The parsed layout is also stored back into
        ''' the shared field, replacing whatever AsString last left there.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BC_XREF
            Try
                Dim result As New BC_XREF(Nothing)
                Dim dataFormat As String = Trim(UCase(DataFormatString))
                If dataFormat = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The 3-character QDBI RefDi column is passed to DeflateString with 2 and "0",
                    ' the counterpart of the InflateString call in AsString.
                    result.RefDi = QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)
                    result.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ' FaRefDi is taken from sQDBIInt.RefDi, so in the QDBI layout it always equals
                    ' RefDi after this call.
                    result.FaRefDi = QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)
                    result.FaIdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaIdNo))
                    result.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt rounds the returned value to the nearest integer and throws
                    ' OverflowException outside the Integer range. That exception surfaces here as
                    ' an ApplicationException.
                    result.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    result.AuditId = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditId), 0))
                Else
                    ' The MPE layout has no audit columns, so AuditDate, AuditTime and AuditId
                    ' stay at their default values, for example Date.MinValue and 0.
                    sHPInt = sHPInt.FromString(str)
                    result.RefDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDi))
                    result.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    result.FaRefDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.FaRefDi))
                    result.FaIdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FaIdNo))
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored, and the string always comes from this instance's own
        ''' fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned BC_XREF is boxed as an IMasterfileRetriever, so callers have to unbox it to
        ''' read its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "HP/MPE/QDBI Data Representations"

        ''' <summary>
        ''' Structure containing the HP/MPE layout of the record
        ''' </summary>
        ''' <remarks>This structure is used internally to transfer the data from 
        ''' the HP to the project and back. The data is in HP format in this
        ''' record.</remarks>
        <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Pack:=1)> _
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Sequential layout with Pack 1 leaves no padding, so the columns sit back to back in
            ''' declaration order, each ANSI Char taking one byte.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaRefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FaIdNo() As Char
        End Structure

#End Region

    End Structure
    Partial Public Structure ASSET_UDF
        Implements IMasterfileRetriever

#Region "HP/MPE/QDBI Data Representations"

        ''' <summary>
        ''' Structure containing the HP/MPE layout of the record
        ''' </summary>
        ''' <remarks>This structure is used internally to transfer the data from 
        ''' the HP to the project and back. The data is in HP format in this
        ''' record.</remarks>
        <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Pack:=1)> _
        Private Structure HPStruct
            ''' <summary>
            ''' The columns add up to 2+10+5×2+5×6+5×10 = 102 characters, which is the width
            ''' FromString pads to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend IdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_5() As Char

            ''' <summary>
            ''' Serializes through unmanaged memory: it copies the structure into a block of SizeOf
            ''' bytes, reads those bytes back, and turns each byte into one character. The result is
            ''' exactly the layout width long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' The Finally block frees the block even if StructureToPtr or Copy throws.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to the layout width (102 characters).
            ''' StringToHGlobalAnsi converts it to one byte per character, and PtrToStructure reads
            ''' that many bytes from the start.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Only the first SizeOf bytes of the ANSI copy are read, so characters beyond
                    ' the layout width are ignored.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' size is used only when byteArray is Nothing. In that case the result is all
                    ' spaces at the layout width, for example 102 spaces for this layout.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 0–127 to the same characters, while bytes 128–255 depend
                        ' on the current ANSI code page. For example, the bytes {65, 32} become "A
                        ' ".
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian, so each character becomes two
                    ' bytes. For example, "A" gives {65, 0}, unlike the one byte per character
                    ' that ByteArrayToString reads.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Structure containing the HP/QDBI layout of the record
        ''' </summary>
        ''' <remarks>This structure is used internally to transfer the data from 
        ''' the HP to the project and back. The data is in HP format in this
        ''' record.</remarks>
        <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Pack:=1)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Compared with the MPE layout, RefDi is one character wider (3 instead of 2), and
            ''' three 8-character audit columns follow the user fields. The total is
            ''' 3+10+10+30+50+24 = 127.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend IdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Udf2_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Udf6_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Udf10_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            ''' <summary>
            ''' Works like the MPE AsString, but over 127 bytes, and its result has 127 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' As in the MPE layout, a shorter str is first padded with spaces, here to 127
                    ' characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' As in the MPE layout, characters past the 127th are never read.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' When byteArray is Nothing, the result is 127 spaces, the width of this
                    ' layout.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Each byte becomes one character, so a 127-byte array gives a
                        ' 127-character string.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Produces two bytes per character, so a 127-character string gives 254 bytes,
                    ' twice the layout width.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ASSET_UDF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure

End Class
