' Moves fixed-width text records in and out of marshalled structures for two record layouts, named
' HP and QDBI, by copying them through unmanaged memory. FromString writes the text as ANSI bytes
' into a buffer and lets PtrToStructure split it into fields. AsString goes the other way: it
' marshals a structure to a buffer, and ByteArrayToString turns each byte back into one character.
' D_TC_BATCH_TRAN holds a transaction's fields as ordinary .NET types and uses GetSize to report
' the record length for whichever layout a caller names. The shared sHPInt and sQDBIInt instances
' serve only as arguments to Marshal.SizeOf, whose result depends on the type, not on their
' contents.
Imports System.Runtime.InteropServices
Imports TELTANOR.Utilities
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
#Region "Partial Structures"
    Partial Public Structure D_TC_BATCH_FORM
        Implements IMasterfileRetriever

#Region "Private"
    Partial Private Structure HPStruct
        ''' <summary>
        ''' Rebuilds a record from text in the packed layout. PtrToStructure reads one whole record
        ''' from the start of the ANSI buffer, so a shorter text is first padded with spaces to a
        ''' full record.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As HPStruct
            Try
                Dim size As Integer = Marshal.SizeOf(Of HPStruct)(Me)
                Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                ' PtrToStructure reads exactly one record length from the buffer, so characters
                ' beyond it in a longer text are ignored, and the terminating zero byte that
                ' StringToHGlobalAnsi appends lies past a padded text and is not read.
                Dim sampleInt As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pStr, Me.GetType), HPStruct)

                ' The structure returned by PtrToStructure holds its own managed copy of the
                ' fields, so the unmanaged buffer can be released before returning.
                Marshal.FreeHGlobal(pStr)

                Return sampleInt
            Catch ex As Exception
                ' Errors are shown to the user and then rethrown as an ApplicationException with
                ' the same text, built from the original message and stack trace, so callers still
                ' see the failure.
                MsgBox("Error in Internal FromString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Each byte becomes one character through Chr, so the result has exactly as many
        ''' characters as the array has bytes. Bytes 0 to 127 keep their character codes, while
        ''' higher values are read through an ANSI code page.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                Dim size As Integer = Marshal.SizeOf(Of HPStruct)(sHPInt)

                If byteArray Is Nothing Then
                    ' Converting the one-character string Space(1) gives the space character, so a
                    ' Nothing array yields a blank record of size spaces.
                    Return New String(CType(Microsoft.VisualBasic.Space(1), Char), size)
                End If

                Dim sBuilder As New System.Text.StringBuilder

                Dim b As Byte
                For Each b In byteArray
                    sBuilder.Append(Microsoft.VisualBasic.Chr(b))
                Next

                Return sBuilder.ToString
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" becomes 65, 0, 66, 0.
        ''' That differs from the one-byte ANSI form the marshalled records use. A Nothing string
        ''' makes GetBytes throw, which surfaces here as an ApplicationException.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As New System.Text.UnicodeEncoding

                Return encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' Sequential layout with the Ansi char set places the fields back to back in declaration
    ''' order, each Char taking one byte. The record is therefore 3+9+4+4+4+6+50+4+2+2+8+8+8 = 112
    ''' bytes; TcfSsn, for example, occupies bytes 3 to 11.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Private Structure QDBIStruct
        ''' <summary>
        ''' Each ByValArray field is an inline slot whose SizeConst is that field's width in the
        ''' text record.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend TcfDiSsn() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend TcfSsn() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend TcfRefYear() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend TcfNo() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend TcfSite() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend TcfFormNo() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> Friend TcfAcctclass() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend TcfFormSeqNoX() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend TcfPppSeqNo() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend TcfPpaSeqNo() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend TcfAuditId() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend TcfAuditDate() As Char
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend TcfAuditTime() As Char

        ''' <summary>
        ''' StructureToPtr writes the fields into an unmanaged buffer one record long, Copy moves
        ''' those bytes into byteArray, and ByteArrayToString turns them into one character per
        ''' byte. The result is the same text layout that FromString reads back.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim nSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                Dim byteArray(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                Dim pStructure As IntPtr = Marshal.AllocHGlobal(nSize)

                ' The Finally frees the unmanaged buffer even when marshalling or copying throws.
                Try
                    Marshal.StructureToPtr(Of QDBIStruct)(Me, pStructure, True)
                    Marshal.Copy(pStructure, byteArray, 0, nSize)
                Finally
                    Marshal.FreeHGlobal(pStructure)
                End Try

                Return ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Pads and marshals the same way as HPStruct.FromString, but for this layout. For example,
        ''' "123456789012" is padded to 112 characters, so TcfDiSsn receives "123", TcfSsn receives
        ''' "456789012", and every later field is filled with spaces.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
                Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                Dim sampleInt As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pStr, Me.GetType), QDBIStruct)

                Marshal.FreeHGlobal(pStr)

                Return sampleInt
            Catch ex As Exception
                MsgBox("Error in Internal FromString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                ' The size only matters for a Nothing array, where the blank result is one QDBI
                ' record long rather than one HP record.
                Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

                If byteArray Is Nothing Then
                    Return New String(CType(Microsoft.VisualBasic.Space(1), Char), size)
                End If

                Dim sBuilder As New System.Text.StringBuilder

                Dim b As Byte
                For Each b In byteArray
                    sBuilder.Append(Microsoft.VisualBasic.Chr(b))
                Next

                Return sBuilder.ToString
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As New System.Text.UnicodeEncoding

                Return encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray." & "  Class>PERPAY and structure>" & "D_TC_BATCH_FORM" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
#End Region

    End Structure

    Partial Public Structure D_TC_BATCH_TRAN
        Implements IMasterfileRetriever

#Region "Constructors"
        ''' <summary>
        ''' A structure's built-in parameterless constructor leaves Tag, ExtraData and DtcHoursWkd
        ''' as Nothing; this overload creates all three. Its argument is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 4 gives five elements, indexes 0 to 4, each 0.0, which
            ' matches the VBFixedArray(4) declaration.
            ReDim DtcHoursWkd(4)
        End Sub
#End Region

#Region "Properties"
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DtcDiSsn As String
        Public DtcSsn0 As Integer
        Public DtcSsn As Integer
        Public DtcDiSsn2 As String
        Public DtcSsn02 As Integer
        Public DtcSsn2 As Integer
        Public DtcRefYear As String
        Public DtcNo As String
        Public DtcSite As String
        Public DtcDiSsn3 As String
        Public DtcRefYear3 As String
        Public DtcFormNo As Integer
        Public DtcFormSeqNo As String
        Public DtcPppSeqNo As String
        Public DtcPpaSeqNo As String
        Public DtcAcctclass As String
        Public DtcPayType As String
        Public DtcStaDedProfile As String
        Public DtcPppRate As Double
        ''' <summary>
        ''' VBFixedArray(4) fixes the upper bound at 4, so the array holds five elements. It is only
        ''' allocated by the String constructor and stays Nothing on a default instance.
        ''' </summary>
        <ArraySize(4), VBFixedArray(4)> Public DtcHoursWkd() As Double
        Public DtcPostedDate As DateTime
        Public DtcAuditDate As DateTime
        Public DtcAuditTime As Integer
        Public DtcAuditId As String

        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
#End Region

#Region "Public"
        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
        ''' other value, including Nothing or an empty string, returns the HP record size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf uses only the type of sQDBIInt, so its field values do not affect the
                    ' returned length.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The two branches report different method names, GetSizeQDBI and GetSizeMPE,
                    ' so the message shows which layout was being measured when the failure
                    ' occurred.
                    MsgBox("Error in GetSizeQDBI." & "  Class>PERPAY and structure>" & "D_TC_BATCH_TRAN" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI." & "  Class>PERPAY and structure>" & "D_TC_BATCH_TRAN" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE." & "  Class>PERPAY and structure>" & "D_TC_BATCH_TRAN" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE." & "  Class>PERPAY and structure>" & "D_TC_BATCH_TRAN" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region
    End Structure
#End Region

End Class
