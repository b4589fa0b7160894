Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXTXRET : Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width character layout of one record: each field is a Char array of constant
        ''' length, so Marshal places the fields one after another at fixed offsets, and the
        ''' declared widths add up to 106 characters.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxtxretEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxtxretAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxtxretAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxtxretComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretEeCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretErCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretPdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend TxtxretStJobCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretErRpeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxtxretErPenRate() As Char
            Friend Function AsString() As String
                Try
                    ' The record goes to unmanaged memory and then back into a byte array of the
                    ' same marshaled size, so the layout Marshal uses decides both the field
                    ' offsets and the string length.
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The byte array is filled only from the buffer, so arr holds exactly size
                        ' bytes in field order.
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Finally frees the buffer even when StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string has exactly size
                    ' characters.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' A failure is shown in a message box and then raised again as an
                    ' ApplicationException with the same text, so callers still see it; the other
                    ' methods handle errors the same way.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me is left unchanged, and a new record parsed from str is returned. A shorter str is
            ''' first padded with spaces to one full record, because PtrToStructure reads the whole
            ''' record size from the buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte for each character. A string longer than
                    ' size is not cut, and only its first size bytes are read back.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Example: an 8-character str is padded to 106 characters; its 8 characters
                    ' fill TxtxretEffDate and every later field holds spaces.
                    Dim obj As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' size is used only for a Nothing array, which gives a string of that many
                    ' spaces instead of an empty one.
                    Dim size As Integer = Marshal.SizeOf(PERPAY.TXTXRET.sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), size)
                    Dim builder As New System.Text.StringBuilder()
                    ' The builder appends one character per byte and never stops early, so zero
                    ' bytes become characters in the result.
                    For Each singleByte As Byte In byteArray
                        ' Chr maps byte values 0 to 127 as ASCII and values 128 to 255 through the
                        ' current ANSI code page.
                        builder.Append(Chr(singleByte))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with two bytes per character,
                    ' so "AB" gives 4 bytes.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXTXRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure TXUTRET : Implements IMasterfileRetriever

        ''' <summary>
        ''' In-memory form of the record with typed fields; Tag and ExtraData carry data that has no
        ''' field of its own, and IsDirty is a plain flag that this code does not set.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TxutretEffDate As Date
        Public TxutretAuditDate As Date
        Public TxutretAuditId As String
        Public TxutretComment As String
        Public TxutretCeRate As Object
        Public TxutretCrRate As Object
        Public TxutretNeRate As Object
        Public TxutretNrRate As Object
        Public TxutretNr401kRate As Object
        Public TxutretRateTableValid As String
        ''' <summary>
        ''' Each of these arrays is Nothing in a default structure value; the constructor ReDims
        ''' each one with upper bound 9, giving ten elements indexed 0 to 9.
        ''' </summary>
        <ArraySize(9)> Public TxutretXRs() As String
        <ArraySize(9)> Public TxutretXSded() As String
        <ArraySize(9)> Public TxutretXEeRate() As Object
        <ArraySize(9)> Public TxutretXBoRate() As Object
        <ArraySize(9)> Public TxutretXErRate() As Object
        <ArraySize(9)> Public TxutretX401kRate() As Object
        <ArraySize(9)> Public TxutretX457Rate() As Object
        <ArraySize(9)> Public TxutretXOthRate() As Object
        <ArraySize(9)> Public TxutretXFund() As String
        <ArraySize(9)> Public TxutretXUsrsType() As String
        <ArraySize(9)> Public TxutretXEeTs() As String

#Region "Declarations"

        ''' <summary>
        ''' These shared instances are only measured by GetSize. A default New structure value is
        ''' enough for Marshal.SizeOf, because only the layout counts and not the contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Returns the marshaled byte length of one record in the chosen format. Example: " qdbi "
        ''' becomes "QDBI" after Trim and UCase and gives the QDBI size, while "HP" gives the HP
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The match is made after Trim and UCase. Any other value, including Nothing or an
            ' empty string, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any exception here is reported with the text GetSizeMPE, not HP.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

        ''' <summary>
        ''' dummy is never read. The constructor only creates Tag, ExtraData and the eleven arrays,
        ''' so the scalar fields keep their default values.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim without Preserve makes fresh arrays, so String elements start as Nothing and
            ' Object elements start as Nothing.
            ReDim TxutretXRs(9)
            ReDim TxutretXSded(9)
            ReDim TxutretXEeRate(9)
            ReDim TxutretXBoRate(9)
            ReDim TxutretXErRate(9)
            ReDim TxutretX401kRate(9)
            ReDim TxutretX457Rate(9)
            ReDim TxutretXOthRate(9)
            ReDim TxutretXFund(9)
            ReDim TxutretXUsrsType(9)
            ReDim TxutretXEeTs(9)
        End Sub

    End Structure

End Class
