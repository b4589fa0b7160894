' Defines two fixed-width byte layouts, HP and QDBI, for one header record, and converts each
' between a packed structure and a string that holds one character per byte. AsString writes a
' structure to unmanaged memory and reads back its bytes. FromString pads a string to the record
' length and reads the same memory back into a structure. REV_CASH holds decoded values as .NET
' types, and GetSize picks a record length from a format name. Every error shows a message box and
' then throws an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

#Region "Structures"

    Partial Public Structure RC_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Pack:=1 with CharSet.Ansi makes each Char element one byte and leaves no padding between
        ''' fields. The record is therefore the fields in declared order, and its length is the sum
        ''' of the SizeConst values: 136 bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
         Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEntered() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Batch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TransType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend XDdStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend XDdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend XDdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend XDdAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=19)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Builds a 136-character string, one character per marshaled byte. FromString can read
            ''' the result back into an equal structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The buffer is sized to the record, so Marshal.Copy below fills it exactly.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each Char array is written into its fixed slot at the field's offset,
                        ' for example InvNo at bytes 34 through 63.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The Finally block frees the unmanaged block even if marshaling or
                        ' copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return (ByteArrayToString(arr))
                Catch ex As Exception
                    ' The dialog appears even when a caller catches the exception. The new
                    ' exception carries only the message and stack trace text, not the original
                    ' exception as InnerException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads only Me's size and type, never its field values, and returns a new structure.
            ''' Example: "ABC" is padded to 136 characters, so RefDist gets "A","B" and RefYear gets
            ''' "C"," ".
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, matching the one-byte fields. A longer string is not cut, and only its
                    ' first 136 bytes are read. Nothing is passed through without padding.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' This reads the full record length from the start of the block, so a
                    ' shorter str was padded with spaces to that many characters above.
                    Dim retStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)

                    ' PtrToStructure has already built the managed structure, so the block can be
                    ' released before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return (retStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character, so the result's length equals the array's
            ''' length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is measured before the Nothing check. It is used only to size the
                    ' all-space string returned for a missing array.
                    Dim numBytes As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return (New String(CChar(Strings.Space(1)), numBytes))
                    End If
                    Dim ret As String = ""
                    For Each a As Byte In byteArray
                        ' Chr maps bytes 0 to 127 directly and 128 to 255 through the current ANSI
                        ' code page. This mirrors the conversion StringToHGlobalAnsi does in
                        ' FromString.
                        ret = ret & Chr(a).ToString
                    Next
                    Return (ret)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, two per character, so "AB" gives 4 bytes. That differs from
            ''' the one-byte-per-character form used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return (enc.GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Same marshaling rules as HPStruct, but with wider date and audit fields, a 38-byte Rfu,
        ''' and VeAddrNo placed before Batch. The sum of the SizeConst values is 161 bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEntered() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Batch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TransType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=38)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same steps as HPStruct.AsString, giving a 161-character string in QDBI field order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return (ByteArrayToString(arr))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure without changing Me. Example: the first 3 characters fill
            ''' RefDist and the next 4 fill RefYear.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter input is padded with spaces to 161 characters, so the read below
                    ' stays inside the converted text.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Reads exactly 161 bytes from the start of the converted text.
                    Dim retStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                    ' The structure has already been built from the block, so freeing it here does
                    ' not affect the returned value.
                    Marshal.FreeHGlobal(ptr)
                    Return (retStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same conversion as HPStruct.ByteArrayToString, but the all-space result for Nothing
            ''' takes its length from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim numBytes As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return (New String(CChar(Strings.Space(1)), numBytes))
                    End If
                    Dim ret As String = ""
                    For Each a As Byte In byteArray
                        ' Appending one character at a time builds a new string on each pass,
                        ' which costs about 161 copies per record.
                        ret = ret & Chr(a).ToString
                    Next
                    Return (ret)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, not the one-byte record form.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return (enc.GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>RC_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

    Partial Public Structure REV_CASH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are reference types. Copying a REV_CASH value copies the references,
        ''' so the copies share the same object and dictionary.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' This stays Nothing unless the structure is created through New(dummy).
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

#Region "Publicly Accessible Elements"
        ''' <summary>
        ''' These fields hold values as .NET types such as String, Date, Double and Integer, not as
        ''' the fixed-width Char arrays of the record layouts.
        ''' </summary>
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public LineNo As String
        Public Acctclass As String
        Public Vendor As String
        Public VendorDesc As String
        Public TransDate As Date
        Public CheckNo As String
        Public Amount As Double
        Public OverrideTrans As String
        Public Velposted As String
        Public Rc1099Flag As String
        Public Filler As String
        Public VeAddrNo As String
        Public Rfu As String
        Public AuditDate As Date
        Public AuditId As String
        ''' <summary>
        ''' AuditTime is an Integer while AuditDate is a Date, so the two are held in different
        ''' forms.
        ''' </summary>
        Public AuditTime As Integer
#End Region

        ''' <summary>
        ''' The argument is ignored. Calling this constructor is what creates Tag and ExtraData,
        ''' which a default-initialized structure leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Example: " qdbi" becomes "QDBI" and returns the size of sQDBIInt. "HP", "" and Nothing
        ''' all return the size of sHPInt.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also matches. Any other value,
            ' including Nothing, returns the legacy size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the marshaled layout from the attributes, not the
                    ' managed size of the Char array references.
                    Return (Marshal.SizeOf(sQDBIInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>REV_CASH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>REV_CASH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return (Marshal.SizeOf(sHPInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>REV_CASH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>REV_CASH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' GetSize uses these two Shared instances only to measure their layout size, so their
        ''' field values are never read.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

    End Structure

#End Region

End Class
