' Converts a D_PAY_DED_EFT record between fixed-width character layouts and strings, using two
' layouts: HP at 208 bytes and QDBI at 210 bytes. For each layout, AsString marshals the structure
' into unmanaged memory, copies the bytes out and turns each byte into one character. FromString
' goes the other way: it pads the string, copies it into ANSI memory and marshals a new structure
' back out. D_PAY_DED_EFT_T holds the record as typed public fields, and its GetSize reports a
' layout's byte length, measured from two shared default instances. Each method's caught errors
' are shown in a message box and then rethrown as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY

#Region "Data Structures"

    Partial Public Structure D_PAY_DED_EFT

#Region "Interop Classes for database retrieval"

        ''' <summary>
        ''' HP layout of twenty fixed-length character fields whose widths sum to 208 bytes under
        ''' the default one-byte-per-character marshalling. A field's width is set by its SizeConst,
        ''' so changing any SizeConst shifts every later field and changes the record size that
        ''' GetSize reports.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdeDiSsnVd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdeSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdeSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeVdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdeDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdeSsn20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdeSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdeDiVd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeVdNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdeDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdeIgnoreFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdeFlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PdeCaseAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeCasePercent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PdeCaseIdentifier() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend PdeComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PdeRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeAuditTime() As Char

            ''' <summary>
            ''' </summary>
            ''' <returns>Byte-packed String</returns>
            ''' <remarks>
            ''' Used to push database field information into a byte-packed format for use by builtin functions.
            ''' </remarks>
            Friend Function AsString() As String
                Try
                    ' A is the marshalled size, 208, and it sizes both the unmanaged buffer and
                    ' the managed Bytes array, so Copy moves exactly one whole record.
                    Dim A As Integer = Marshal.SizeOf(Me)
                    Dim Bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(A)
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Bytes, 0, A)
                        ' Freed after Copy has read it, or when either call throws; from here on Bytes
                        ' holds the only copy of the record.
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' Every byte becomes exactly one character, so the returned string is always
                    ' 208 characters long, the same length FromString expects back.
                    Return ByteArrayToString(Bytes)
                Catch EX As Exception
                    ' The original exception is not kept as an inner exception. Only its message
                    ' and stack trace survive as text, so callers must catch ApplicationException
                    ' rather than the original type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' </summary>
            ''' <param name="str">A string which contains byte-packed database field information</param>
            ''' <returns>Byte-packed database field information</returns>
            ''' <remarks>
            ''' Used to pull database field information from a byte-packed format such as that used by builtin functions.
            ''' </remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' A string longer than A is not cut off by PadRight, but PtrToStructure reads
                    ' only the first A bytes. For example, with 250 characters, the last 42 are
                    ' ignored.
                    Dim A As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to the layout size (208 here), because
                    ' PtrToStructure reads that many bytes from this buffer. The string goes
                    ' through the system ANSI code page, as Chr does in ByteArrayToString, so a
                    ' string made by AsString maps back to the same bytes under a single-byte code
                    ' page.
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(A)))
                    ' PtrToStructure returns Object, and it is converted implicitly to HPStruct.
                    ' Me is not changed, so callers must use the returned value.
                    Dim result As HPStruct = Marshal.PtrToStructure(Ptr, Me.GetType)
                    Marshal.FreeHGlobal(Ptr)
                    Return result
                Catch EX As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string that AsString returns. When byteArray is Nothing, the result is a
            ''' blank record of Size spaces, 208 for this layout. Space(1) is a one-character string
            ''' that is converted to its single Char for the String constructor.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Size is measured from the shared default instance, because this Shared
                    ' method has no Me. It matters only in the Nothing branch.
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), Size)
                    Else
                        Dim str As String = ""
                        ' Each byte maps through Chr, for example 65 to "A". The string therefore
                        ' has one character per byte, and values above 127 depend on the system
                        ' code page.
                        For Each a As Byte In byteArray
                            str += Chr(a).ToString
                        Next
                        Return str
                    End If
                Catch EX As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Unlike the one-byte-per-character form used by AsString and FromString, this encodes
            ''' UTF-16 with two bytes per character. "AB" gives the four bytes 65, 0, 66, 0, and a
            ''' 208-character record gives 416 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch EX As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout of thirteen fields totalling 210 bytes. It has a single 3-character
        ''' PdeDiSsnVd and none of HP's second SSN and vendor pieces. Its PdeCaseAmount is 12
        ''' characters against HP's 6, its PdeCasePercent is 8 against 4, and its three audit fields
        ''' are 8 each against 4.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PdeDiSsnVd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdeSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdeVdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdeIgnoreFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdeFlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PdeCaseAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdeCasePercent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PdeCaseIdentifier() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend PdeComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PdeRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdeAuditTime() As Char

            ''' <summary>
            ''' </summary>
            ''' <returns>Byte-packed String</returns>
            ''' <remarks>
            ''' Used to push database field information into a byte-packed format for use by builtin functions.
            ''' </remarks>
            Friend Function AsString() As String
                Try
                    ' A is 210 here. The same buffer-and-copy steps as the HP AsString give a
                    ' 210-character string.
                    Dim A As Integer = Marshal.SizeOf(Me)
                    Dim Bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(A)
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Bytes, 0, A)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' Each byte becomes one character, so the result is 210 characters long.
                    Return ByteArrayToString(Bytes)
                Catch EX As Exception
                    ' As in the HP methods, the message box appears before the rethrow, and the
                    ' original exception survives only as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' </summary>
            ''' <param name="str">A string which contains byte-packed database field information</param>
            ''' <returns>Byte-packed database field information</returns>
            ''' <remarks>
            ''' Used to pull database field information from a byte-packed format such as that used by builtin functions.
            ''' </remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim A As Integer = Marshal.SizeOf(Me)
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(A)))
                    ' A shorter str was padded with spaces to 210 characters, since PtrToStructure
                    ' reads that many bytes. Me is left unchanged; use the returned value.
                    Dim result As QDBIStruct = Marshal.PtrToStructure(Ptr, Me.GetType)
                    ' The buffer from StringToHGlobalAnsi is released here, after the structure
                    ' has been marshalled out of it.
                    Marshal.FreeHGlobal(Ptr)
                    Return result
                Catch EX As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' When byteArray is Nothing, the result is 210 spaces, the size of the QDBI layout.
            ''' Otherwise it is one Chr character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Measured from the shared sQDBIInt, because this Shared method cannot use Me.
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), Size)
                    Else
                        Dim str As String = ""
                        For Each a As Byte In byteArray
                            str += Chr(a).ToString
                        Next
                        Return str
                    End If
                Catch EX As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Two bytes per character, so this output is not the byte form that AsString
                    ' produces.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch EX As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End Function


        End Structure

#End Region

    End Structure

    Partial Public Structure D_PAY_DED_EFT_T
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Initialize"

        ''' <summary>
        ''' dummy is ignored. The parameter exists because a Visual Basic structure cannot declare a
        ''' parameterless instance constructor. A value created without this constructor has Tag and
        ''' ExtraData left as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format name is compared after trimming and upper-casing, so " qdbi " returns 210.
        ''' Any other value, including an empty string, falls to the HP layout and returns 208.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim Y As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Y = Marshal.SizeOf(sQDBIInt)
                Catch EX As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_DED_EFT_T." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_DED_EFT_T." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            Else
                Try
                    Y = Marshal.SizeOf(sHPInt)
                Catch EX As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_DED_EFT_T." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_DED_EFT_T." + " message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
                End Try
            End If
            Return Y
        End Function

#End Region

#Region "Properties"

        ''' <summary>
        ''' Tag and ExtraData are created only by New(dummy), so code using a default-constructed
        ''' value must allow for Nothing in both.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' These are typed values, whereas the interop layouts hold only characters. For example,
        ''' PdetCaseAmount is a Double, but it is stored as 6 characters in HP and 12 in QDBI.
        ''' </summary>
        Public PdetDiSsnVd As Integer
        Public PdetSsn0 As Integer
        Public PdetSsn As Integer
        Public PdetVdNo As Integer
        Public PdetDiSsn As Integer
        Public PdetSsn20 As Integer
        Public PdetSsn2 As Integer
        Public PdetDiVd As Integer
        Public PdetVdNo2 As Integer
        Public PdetDiNo As Integer
        ''' <summary>
        ''' PdetWrNo, the flags after PdetIgnoreFlag, the three dates, PdetPayName, PdetVdAmount,
        ''' PdetEftTraceNo and the three Ach fields have no field in either interop layout.
        ''' </summary>
        Public PdetWrNo As Integer
        Public PdetIgnoreFlag As String
        Public PdetDataSourceFlag As String
        Public PdetCannedWrFlag As String
        Public PdetTransmittedFlag As String
        Public PdetAdjustFlag As String
        Public PdetFlagRfu As String
        Public PdetDatePaid As Date
        Public PdetDatePeriodEnd As Date
        Public PdetDateRfu As Date
        Public PdetPayName As String
        Public PdetCaseAmount As Double
        Public PdetCasePercent As Double
        Public PdetVdAmount As Double
        Public PdetCaseIdentifier As String
        Public PdetEftTraceNo As String
        Public PdetComment As String
        Public PdetRfu As String
        Public PdetAuditId As String
        ''' <summary>
        ''' PdetAuditDate is a Date and PdetAuditTime is an Integer. The matching PdeAuditDate and
        ''' PdeAuditTime are 4 characters in HP and 8 in QDBI.
        ''' </summary>
        Public PdetAuditDate As Date
        Public PdetAuditTime As Integer
        Public PdetAchId As String
        Public PdetAchDate As Date
        Public PdetAchTime As Integer
#End Region

#Region "Internal Structures for Interop retrieving from DB"

        ''' <summary>
        ''' A default HPStruct whose arrays are never filled. Here it serves only as the instance
        ''' measured by Marshal.SizeOf in GetSize and ByteArrayToString.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct

        ''' <summary>
        ''' A default QDBIStruct, measured the same way in GetSize and in
        ''' QDBIStruct.ByteArrayToString to obtain 210.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#End Region

    End Structure

#End Region

End Class
