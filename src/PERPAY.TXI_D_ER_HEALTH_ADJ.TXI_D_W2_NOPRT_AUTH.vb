' Defines fixed-width record layouts for the PERPAY class and converts them to and from flat
' strings. Each nested layout lists Char arrays whose SizeConst values fix every field's byte
' offset. Its AsString and FromString methods move the whole record through unmanaged memory with
' the Marshal class, one byte per character. AsString hands its bytes to ByteArrayToString, while
' FromString reads an ANSI copy of the text straight back into the layout. TXI_D_W2_NOPRT_AUTH
' holds a record's values as typed public fields, and GetSize reports the byte length of either
' the HP or the QDBI layout by measuring a shared instance of it.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


#Region "Records"

    Partial Public Structure TXI_D_ER_HEALTH_ADJ
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout of the HP record. Field order and SizeConst values form the byte map:
        ''' HwaDiSsn occupies bytes 0–1, Filler byte 2 and HwaSsn bytes 3–11, then the group
        ''' repeats, so HwaTaxYr starts at byte 24. Under the default ANSI character set each Char
        ''' takes one byte, so the fields add up to 208 bytes, ending with the 50-byte HwaRfu50.
        ''' Inserting, removing or resizing a field shifts every later offset and changes the record
        ''' length.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend HwaDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend HwaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend HwaDiSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend HwaSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HwaTaxYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend HwaDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HwaDiTaxYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HwaAdjAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend HwaRefText() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend HwaMiscFlags() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend HwaRfu50() As Char
            ''' <summary>
            ''' Copies the record into a freshly allocated unmanaged block of exactly Marshal.SizeOf
            ''' bytes, then back into a managed byte array. The result has one character per byte in
            ''' field order, with no separators, so fields are found only by offset.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Bbuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Bbuffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(Bbuffer)

                Catch ex As Exception
                    ' Shows the error to the user, then rethrows it as an ApplicationException
                    ' that carries the original message and stack trace only as text. The original
                    ' exception is not attached as InnerException, so callers see just this
                    ' wrapper. The other Catch blocks in this file follow the same pattern.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new record rather than changing this one; Me supplies only the
            ''' size and the type. Padding with spaces to the record length means a short string
            ''' yields space-filled trailing fields. For the 208-byte HP record, "ABC" becomes 3
            ''' characters followed by 205 spaces. A longer string is not cut, but only the first
            ''' size bytes are read into the fields.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, plus a terminating null. PtrToStructure then reads those bytes into
                    ' the fields in order.
                    Dim ptr2 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    Dim NewRecord As HPStruct = CType(Marshal.PtrToStructure(ptr2, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr2)
                    Return NewRecord
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts each byte with Chr, so the string length equals the array length, and byte
            ''' values above 127 map through the current ANSI code page. A Nothing array instead
            ''' yields a string of spaces as long as the marshalled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim l As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), l)
                    End If

                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        str += Chr(CInt(b)).ToString
                    Next

                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with no byte-order mark, two bytes per character, so
            ''' "AB" gives 4 bytes. That is twice the width of the one-byte-per-character form that
            ''' AsString produces, so the two outputs are not interchangeable.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI form of the record. It has a single identifier group, with a 3-character HwaDiSsn
        ''' and no filler, and then the audit, amount, reference and flag fields in the same order
        ''' as HP. It has no HwaDiNo, no HwaDiTaxYr and no 50-byte trailer. The fields add up to 140
        ''' bytes, with HwaTaxYr at bytes 12–15.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend HwaDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend HwaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HwaTaxYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaAuditSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HwaAdjAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HwaRefType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend HwaRefText() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend HwaMiscFlags() As Char
            ''' <summary>
            ''' Same round trip through unmanaged memory as the HP AsString, giving a 140-character
            ''' string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Bbuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Bbuffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(Bbuffer)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Padding to 140 here means, for example, that a 120-character string leaves
                    ' the last 20 bytes, HwaMiscFlags, as spaces.
                    Dim ptr2 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    Dim NewRecord As QDBIStruct = CType(Marshal.PtrToStructure(ptr2, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr2)
                    Return NewRecord
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Unlike the HP version, the Nothing case here is sized from sQDBIInt, so the
                    ' blank result has QDBI record width.
                    Dim l As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), l)
                    End If

                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        str += Chr(CInt(b)).ToString
                    Next

                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure TXI_D_W2_NOPRT_AUTH
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Me.New() first zeroes every field, so dates start at Date.MinValue, W2npSsn at 0 and
        ''' strings at Nothing. The argument is ignored and serves only to select this overload,
        ''' which also creates Tag and ExtraData. A value made with plain New leaves both of those
        ''' Nothing.
        ''' </summary>
        Sub New(ByVal dummy As String)
            Me.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)()
        End Sub
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public W2npDiSsn As String
        Public Filler As String
        ''' <summary>
        ''' Stored as an Integer, which cannot keep leading zeros, so 012345678 is held as 12345678.
        ''' </summary>
        Public W2npSsn As Integer
        Public W2npDiNo As String
        Public W2npAuditId As String
        Public W2npAuditDate As Date
        Public W2npAuditTime As String
        Public W2npAuditSource As String
        Public W2npConsentDate As Date
        Public W2npConsentEffYr As String
        Public W2npConsentComment As String
        Public W2npRescindDate As Date
        Public W2npRescindEffYr As String
        Public W2npRescindComment As String
        Public W2npMiscFlags As String
        Public W2npRfu50 As String
        ''' <summary>
        ''' Returns the byte length of a stored record. The name is trimmed and upper-cased
        ''' first, so "QDBI" in any case selects the QDBI layout. Any other value, including
        ''' Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Measures the layout held in sQDBIInt, 140 bytes with one byte per Char,
                    ' while the Else branch returns the 208-byte HP size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function


        ''' <summary>
        ''' Default instances kept only so that Marshal.SizeOf has a value to measure. SizeOf uses
        ''' the type's declared layout, so the unset arrays in these instances do not change the
        ''' result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
    End Structure
#End Region

End Class
