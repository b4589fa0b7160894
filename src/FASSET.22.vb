' Defines two fixed-width character layouts, HP and QDBI, and moves a record between one flat
' string and a structure of character fields. Each layout structure copies itself into unmanaged
' memory and turns every byte into one character (AsString). It reads a padded ANSI string back
' through the same layout (FromString). D_RCPT_GRP_DET keeps one shared, otherwise empty, instance
' of each layout only so that its marshalled width can be measured, and GetSize picks between
' those widths by format name. Each method with a Try block shows a message box on failure and
' then rethrows as an ApplicationException.
Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETBase.BaseFunctions
Imports LorroZo.TELTANORNetShared.DatabaseFunctions
Imports LorroZo.VelraVel.BaseFunctions
Imports System.Text.Encoding
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data
Imports LorroZo.QSSNETBase.Resources

Partial Public Class FASSET

    Partial Structure D_RCPT_GRP_DESC
        Implements IMasterfileRetriever

#Region "Data structures for data exchange"
        ''' <summary>
        ''' HP layout. At one byte per character the width is the sum of the SizeConst values, 118.
        ''' Field order sets the byte offsets, so reordering or resizing a field moves every later
        ''' field in existing strings.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardRefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FardIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardReqDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardReqYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FardReqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardPoDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardPoYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FardPoNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FardAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FardAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FardAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FardSeqNo() As Char
            ''' <summary>
            ''' Sits after 48 bytes of earlier fields (2+10+2+2+6+2+2+6+4+4+4+2+2), so the
            ''' description occupies offsets 48 to 87 of the record string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend FardDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FardSerial() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FardTag() As Char

            Friend Function AsString() As String
                Try
                    ' The buffer is sized from the layout, not from the field contents, so the
                    ' returned string always has the full layout width.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes each character array as ANSI bytes at its fixed offset in the
                        ' unmanaged block.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied into a managed array before the block is released,
                        ' so the later conversion never touches freed memory.
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Runs whether or not the copy succeeds, so the unmanaged block is
                        ' released on both paths.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The box is shown before the throw, so on a UI thread the caller gets the
                    ' exception only after the box is dismissed. The new exception carries the
                    ' original message and stack trace as text only.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record and leaves this instance unchanged. The string is converted
            ''' to ANSI, one byte per character, and read back field by field. A shorter string
            ''' is first padded with spaces to the layout width, so the later fields always have
            ''' source bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unpadded. A longer string is not cut, but only the
                    ' first size bytes are read. Example: "AB" is padded to 118 characters, so
                    ' FardRefDi gets "AB" and every later field is all spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Builds a new HPStruct by copying SizeConst bytes for each field from its
                    ' offset, which is why Me is left unchanged.
                    Dim tmp As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim s As Integer
                    ' The layout width is read from the shared sHPInt instance and is used only
                    ' when no array is given.
                    s = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' With no array, returns a blank record of s spaces, for example 118 for
                        ' this layout.
                        Return New String(Space(1), s)
                    End If
                    Dim z As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr yields one character per byte, so the string length always equals
                        ' the array length; bytes below 128 map to the same ASCII characters.
                        z.Append(Chr(b))
                    Next
                    Return z.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, so "AB" becomes 4 bytes. That is
            ''' twice the one-byte-per-character form the layouts use, so this output is not a
            ''' record image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI layout, 151 bytes at one byte per character. It differs from HP: there are no
        ''' district fields, and RefDi is 3 bytes. Years and item and sequence numbers are 4 bytes,
        ''' the audit fields 8, and the description 60. A string in one layout cannot be read
        ''' through the other.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FardRefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FardIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FardReqYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FardReqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend FardPoNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FardAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FardAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FardAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FardItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FardSeqNo() As Char
            ''' <summary>
            ''' Preceded by 61 bytes (3+10+4+6+6+8+8+8+4+4), so the description occupies offsets 61
            ''' to 120.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend FardDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FardSerial() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FardTag() As Char

            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Same sizing rule as the HP form: the array length is the layout width
                    ' whatever the fields hold.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Same padding rule as the HP form: an empty string becomes 151 spaces, giving
                    ' all-blank fields.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tmp As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' The ANSI copy, including the terminating null that StringToHGlobalAnsi
                    ' appends, is released once the structure has been built.
                    Marshal.FreeHGlobal(ptr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim s As Integer
                    ' The width comes from the shared sQDBIInt instance, so a Nothing array yields
                    ' 151 spaces.
                    s = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), s)
                    End If
                    Dim z As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the string keeps the byte
                        ' offsets of the layout.
                        z.Append(Chr(b))
                    Next
                    Return z.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' Produces UTF-16 bytes, two per character, not the one-byte form that
                    ' FromString reads.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_RCPT_GRP_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure

    Partial Structure D_RCPT_GRP_DET
        Implements IMasterfileRetriever

#Region "Data Structure"
        ''' <summary>passed to the control to be referenced by the grid</summary>
        Public Tag As Object
        ''' <summary>
        ''' A value made without New(dummy), for example by Dim alone, has Tag and ExtraData set to
        ''' Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public FargRefDi As String
        Public FargIdNo As String
        Public FargReqDist As String
        Public FargReqYear As String
        Public FargReqNo As String
        Public FargPoDist As String
        Public FargPoYear As String
        Public FargPoNo As String
        ''' <summary>
        ''' Audit date and time are held as typed values here, while both layouts keep them only as
        ''' fixed-width characters.
        ''' </summary>
        Public FargAuditDate As Date
        Public FargAuditTime As Integer
        Public FargAuditId As String
        Public FargItemNo As Integer
        Public FargGroup As String
        Public FargRfu1 As String
        Public FargQtyAsset As Integer
        ''' <summary>
        ''' FargAmount is a Double and FargQtyAsset an Integer; neither layout has a field of a
        ''' numeric type.
        ''' </summary>
        Public FargAmount As Double
        Public FargRfu As String

#End Region
#Region "Data structures for data exchange"
        ''' <summary>
        ''' Shared by every D_RCPT_GRP_DET value. Their arrays are never filled, and they serve only
        ''' for Marshal.SizeOf, because the marshalled width depends on the attributes, not the
        ''' contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the ignored dummy argument is
        ''' what allows Tag and ExtraData to be created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Example: GetSize(" qdbi ") returns 151, while GetSize("HP") and GetSize("") return 118.
        ''' </summary>
        Public Overloads Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI
            ' layout. Any other value, including Nothing, returns the HP width.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Measures the shared empty instance, so the result is the fixed layout width
                    ' and does not depend on any record.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Reached for every value other than QDBI, so the HP width is the default.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
