' Converts payroll master records between a fixed-size marshaled layout and a string with one
' character per byte, and defines a payroll profile record with a size lookup. QDBIStruct.AsString
' copies the structure into unmanaged memory and turns each byte into a character. FromString goes
' the other way: it pads the text, copies it to ANSI unmanaged memory and reads a structure back.
' M_PAYROLL_PROFLE holds the profile fields and sets up its arrays in a constructor, and GetSize
' reports the QDBI or host layout size according to a format name. Each helper shows a message box
' on failure and then throws an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY
    Partial Public Structure M_PAYROLL_MASTER
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The structure is marshaled to unmanaged memory, so the bytes follow its declared
            ''' marshaling layout; a record that marshals to N bytes gives a string of N characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    ' The buffer is freed in the Finally block, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, which keeps the string length equal to the
                    ' marshaled size.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The wrapper exception carries the message and stack trace only as text; the
                    ' original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A new structure is returned and Me is left unchanged; the current instance only
            ''' supplies the size and the type to read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to the size of the marshaled
                    ' record, because PtrToStructure reads that many bytes from the ANSI copy.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' With a marshaled size of 100 and the input "ABC", the string is padded to
                    ' 100 characters, so all 100 bytes read here come from the copied text.
                    Dim s As QDBIStruct = CType(Marshal.PtrToStructure(i, [GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' This size is used only when the input is Nothing.
                    Dim lenstr As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Nothing gives a string of lenstr spaces, the same as an all-blank
                        ' record.
                        Return New String(Space(1), lenstr)
                    End If
                    Dim localstring As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps 0 to 127 as ASCII, but higher bytes are mapped through the
                        ' current code page.
                        localstring &= Chr(b).ToString
                    Next
                    Return localstring
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with two bytes per character,
                    ' so 10 characters give 20 bytes; this is not the reverse of the
                    ' one-byte-per-character mapping in ByteArrayToString.
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure M_PAYROLL_PROFLE
        Implements IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created only by Sub New(dummy); a default-initialized value leaves
        ''' them and the arrays as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MppDiNo As String
        Public MppUser As String
        Public MppJbNo As String
        Public MppPcNo As String
        Public MppRetSystem As String
        Public MppRetCoding As String
        Public MppSui As Integer
        Public MppFica As Integer
        Public MppPaySched As String
        Public MppProfile As String
        ''' <summary>
        ''' ReDim gives an upper bound, so the constructor's ReDim (1) makes two elements, indices 0
        ''' and 1, matching this ArraySize value.
        ''' </summary>
        <ArraySize(1)>
        Public MppDeduction() As Integer
        <ArraySize(1)>
        Public MppOtRate() As Double
        Public MppPayDefaultD As String
        Public MppPayDefaultU As String
        ''' <summary>
        ''' ReDim (5) in the constructor makes six elements, indices 0 to 5, for each of the three
        ''' group arrays.
        ''' </summary>
        <ArraySize(5)>
        Public MppGroup() As String
        <ArraySize(5)>
        Public MppGroupStart() As String
        <ArraySize(5)>
        Public MppGroupEnd() As String
        Public MppAuditId As String
        Public MppAuditDate As Date
        Public MppAuditTime As Integer
        ''' <summary>
        ''' These shared instances are never filled in; they serve only as arguments to
        ''' Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct


        ''' <summary>
        ''' The argument is never read. A VB structure cannot declare a parameterless Sub New, so a
        ''' parameter is needed to run this setup.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            ReDim MppDeduction(1)
            ReDim MppOtRate(1)
            ReDim MppGroup(5)
            ReDim MppGroupStart(5)
            ReDim MppGroupEnd(5)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the match, and any other value, including
            ' Nothing, selects the host layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format other than QDBI comes here, and its errors are labelled
                    ' GetSizeMPE.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
