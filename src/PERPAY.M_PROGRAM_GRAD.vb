' Converts a record between its field values and two fixed-width text layouts: a 56-character HP
' layout and a 69-character QDBI layout. The format name picks the layout, and any name other than
' QDBI gives the HP layout. AsString converts each field through QSSHPNET into the shared scratch
' structure for that layout, which then marshals itself to unmanaged memory and reads back as one
' character per byte. FromString goes the other way: the inner FromString marshals the text into
' the scratch structure, and each field is converted back into a new record. ObjectToString and
' StringToObject route the IMasterfileRetriever calls to these two methods.
Imports System
Imports System.Text
Imports System.Runtime.InteropServices

Imports LorroZo
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY
#Region "M_PROGRAM_GRAD"
    Partial Public Structure M_PROGRAM_GRAD
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The record's values in .NET form. A string left as Nothing is written as spaces of its
        ''' field width in either layout.
        ''' </summary>
        Dim Dist As String
        Dim Code As String
        Dim Name As String
        Dim NameAbbr As String
        ''' <summary>
        ''' AuditId takes 8 characters in the QDBI layout but only 4 in the HP layout.
        ''' </summary>
        Dim AuditId As String
        ''' <summary>
        ''' Dates and times are held as HP unsigned numbers of 8 characters each in QDBI, and as
        ''' COMP values of 4 characters each in HP.
        ''' </summary>
        Dim AuditDate As DateTime
        Dim AuditTime As Integer

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trim and UCase turn Nothing into an empty string, so a missing format name falls
            ' through to the HP branch.
            Dim datform As String = Trim(UCase(DataFormatString))
            If datform = "QDBI" Then
                Try
                    ' With on the shared scratch field writes straight into it, so its fields keep
                    ' these values until the next conversion of either direction.
                    With sQDBIInt
                        ' Only Dist goes through InflateString, with width 3 and fill "0", to fill
                        ' the three-character QDBI field. FromString reads it back through
                        ' DeflateString with length 2.
                        If Dist IsNot Nothing Then .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False).ToCharArray Else .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        ' PadRight only lengthens: "AB" becomes "AB  " for the 4-character Code
                        ' field, while a longer value reaches VBStrToHPStr whole, together with
                        ' the width.
                        If Code IsNot Nothing Then .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4).ToCharArray Else .Code = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Name IsNot Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30).ToCharArray Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        If NameAbbr IsNot Nothing Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8).ToCharArray Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate).ToCharArray
                        ' AuditTime is passed to VarToHPUnsignedNum with 8 and 0 to fill its
                        ' 8-character field.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
                        ' The result is 69 characters long: 3 + 4 + 30 + 8 + 8 + 8 + 8.
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The user sees a message box before the exception propagates. The new
                    ' ApplicationException carries the original message and stack trace as text
                    ' only, not as an InnerException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' In the HP layout Dist is a plain 2-character string, with none of the
                        ' zero filling used for QDBI.
                        If Dist IsNot Nothing Then .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2).ToCharArray Else .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Code IsNot Nothing Then .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4).ToCharArray Else .Code = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Name IsNot Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30).ToCharArray Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        If NameAbbr IsNot Nothing Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8).ToCharArray Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' VBDateToCOMP and VarToCOMP fill the 4-character AuditDate and AuditTime
                        ' fields of the HP layout.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate).ToCharArray
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0).ToCharArray
                        ' The result is 56 characters long: 2 + 4 + 30 + 8 + 4 + 4 + 4.
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The fields of the instance it is called on are not read. The parsed layout stays in the
        ''' shared scratch structure after the call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PROGRAM_GRAD
            Try
                ' A fresh record is filled, so the caller's instance keeps its values.
                Dim rv As New M_PROGRAM_GRAD("")
                Dim datform As String = Trim(UCase(DataFormatString))
                If datform = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-character QDBI Dist is narrowed to two through DeflateString with
                    ' fill "0", matching the width used in the HP layout.
                    rv.Dist = QSSHPNET.DeflateString(sQDBIInt.Dist, 2, "0")
                    rv.Code = QSSHPNET.HPStrToVBStr(sQDBIInt.Code)
                    rv.Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                    rv.NameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                    rv.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                    rv.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    ' AuditTime and AuditDate go through the HP unsigned-number decoders, the
                    ' inverse pair of the calls AsString makes for QDBI.
                    rv.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    Return rv
                Else
                    sHPInt = sHPInt.FromString(str)
                    rv.Dist = QSSHPNET.HPStrToVBStr(sHPInt.Dist)
                    rv.Code = QSSHPNET.HPStrToVBStr(sHPInt.Code)
                    rv.Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                    rv.NameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                    rv.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                    ' COMP decoding is used here because the HP layout stores the date and time in
                    ' 4-character COMP fields.
                    rv.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                    rv.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                    Return rv
                End If
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not used: the record this is called on is the one converted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The returned record is boxed into the interface type.
            Return FromString(str, DataFormatString)
        End Function

        ' Internal Structures
        Private Structure HPStruct
            ''' <summary>
            ''' Each ByValArray of Char marshals one byte per character, so field order fixes the
            ''' offsets: Dist 0–1, Code 2–5, Name 6–35, NameAbbr 36–43, AuditId 44–47, AuditDate
            ''' 48–51, AuditTime 52–55.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' SizeOf measures the marshaled layout, 56 bytes, not the managed arrays.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The Finally block frees the unmanaged buffer even when marshaling or copying
                    ' throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string length equals the layout
                    ' size.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' str is converted to ANSI and the record is read from the start of that buffer. str
            ''' is padded with spaces to 56 characters if shorter, and any beyond that are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = IntPtr.Zero
                    ' StringToHGlobalAnsi writes one byte per character. Padding to the layout
                    ' size lets PtrToStructure read all 56 bytes from text the caller supplied.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' buffer can be freed before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A null array yields spaces of the HP layout size, 56 characters.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim tempBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    For Each tempByte As Byte In byteArray
                        ' Chr maps bytes 128 to 255 through the current ANSI code page, so those
                        ' characters depend on the machine's settings.
                        tempBuilder.Append(Chr(tempByte))
                    Next
                    Return tempBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim utf As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding writes two little-endian bytes per character, so "AB"
                    ' becomes 4 bytes.
                    Return utf.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Private Structure QDBIStruct
            ''' <summary>
            ''' Offsets in this layout: Dist 0–2, Code 3–6, Name 7–36, NameAbbr 37–44, AuditId
            ''' 45–52, AuditDate 53–60, AuditTime 61–68.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' SizeOf measures the marshaled size, 69 bytes for this layout.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One character per byte gives a 69-character string, matching the width
                    ' AsString of the record returns for QDBI.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' str is padded with spaces to the 69 characters of this layout if shorter, and any
            ''' beyond that are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = IntPtr.Zero
                    ' The text is padded to 69 characters before the ANSI conversion so that
                    ' PtrToStructure reads only bytes from the caller's text.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim ret As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A null array yields 69 spaces, the QDBI layout size.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim tempBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    For Each tempByte As Byte In byteArray
                        tempBuilder.Append(Chr(tempByte))
                    Next
                    Return tempBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim utf As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' Two bytes per character, so the byte count is twice the string length.
                    Return utf.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PROGRAM_GRAD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
#End Region
End Class
