' Defines two fixed-width record layouts, HPStruct and QDBIStruct, nested in D_EMP_CUSTOMER. Each
' layout turns itself into a string with one character per marshalled byte, and builds a new
' instance from such a string by passing it through unmanaged memory. D_EMP_DED_SCHED holds its
' Bds fields in managed form, along with fields kept only in memory. Its GetSize picks between the
' two shared layout sizes by format name. Every method here shows a message box on failure and
' then rethrows the error as an ApplicationException.
#Region "Imports"
Option Explicit On
Imports LorroZo.VelraVel
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System.Security.Cryptography

Partial Public Class BENMGT

    Partial Public Structure D_EMP_CUSTOMER
        Implements IMasterfileRetriever
        ''' <summary>
        ''' HP record: ten ANSI char fields of 2, 1, 9, 2, 6, 4, 4, 4, 1 and 1 characters. Each
        ''' character marshals as one byte and the fields are packed in declaration order, 34 bytes
        ''' in all. The field order and SizeConst values define the record, so changing either
        ''' shifts every later field in the strings that AsString and FromString exchange.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BecDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BecSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend BecSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BecDiCustNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BecCustNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BecAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BecAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BecAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BecFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BecFlag2() As Char
            ''' <summary>
            ''' Marshals the structure into an unmanaged block sized by Marshal.SizeOf, copies those
            ''' bytes into a managed array and maps each byte to one character. The result has one
            ''' character per record byte, 34 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim hpsSize As Integer
                    hpsSize = Marshal.SizeOf(Me)
                    Dim databuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(hpsSize)
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, databuffer, 0, hpsSize)
                    Finally
                        ' Freed after Marshal.Copy has taken the bytes into the managed buffer, and
                        ' also when StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(p)
                    End Try
                    Return ByteArrayToString(databuffer)
                Catch ex As Exception
                    ' The message box comes first, then an ApplicationException whose text carries
                    ' the original message and stack trace; the same pattern repeats in every
                    ' method below.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Me supplies only the size and type. The result is a new instance and Me is left
            ''' unchanged, so the caller must keep the returned value. PtrToStructure reads only the
            ''' first 34 bytes, so any characters past the record length are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim hpsSize As Integer
                    hpsSize = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record size from this ANSI copy, so a shorter
                    ' str is first padded with spaces to that many characters, one byte each.
                    If str IsNot Nothing AndAlso str.Length < hpsSize Then str = str.PadRight(hpsSize)
                    ' PtrToStructure splits the ANSI bytes into fields by offset. For example, a
                    ' 10-character string fills BecDiSsn, BecSsn0 and the first seven characters
                    ' of BecSsn. The 24 padding spaces fill the rest of BecSsn and every later
                    ' field.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    Dim retValue As HPStruct = CType(Marshal.PtrToStructure(p, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(p)
                    Return retValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Chr maps each byte to one character, keeping the byte order and count. A Nothing
            ''' array instead yields spaces as long as Marshal.SizeOf(sHPInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim datalength As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), datalength)
                    Dim buffer As New StringBuilder()
                    For Each element As Byte In byteArray
                        buffer.Append(Chr(element))
                    Next
                    Return buffer.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 with two bytes per character and no byte-order mark,
            ''' so an n-character string gives 2n bytes. That is not the one-byte-per-character form
            ''' that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI record: seven char fields of 3, 9, 6, 8, 8, 8 and 1 characters, 43 in all. It has
        ''' no BecSsn0, BecDiCustNo or BecFlag2, and its audit fields are wider than HPStruct's. No
        ''' CharSet is given here, so bytes per character follow the StructLayout default rather
        ''' than being set to ANSI as in HPStruct.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BecDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend BecSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BecCustNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BecAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BecAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BecAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BecFlag1() As Char
            ''' <summary>
            ''' Uses the same marshal, copy and map steps as HPStruct.AsString, so the string length
            ''' equals Marshal.SizeOf of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sqlSize As Integer
                    sqlSize = Marshal.SizeOf(Me)
                    Dim databuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(sqlSize)
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, databuffer, 0, sqlSize)
                    Finally
                        ' Sits in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(p)
                    End Try
                    Return ByteArrayToString(databuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new QDBIStruct; Me is not changed. Shorter input is
            ''' space-padded to Marshal.SizeOf first, so the ANSI copy is at least as long as the
            ''' record that PtrToStructure reads.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sqlSize As Integer
                    sqlSize = Marshal.SizeOf(Me)
                    If str IsNot Nothing AndAlso str.Length < sqlSize Then str = str.PadRight(sqlSize)
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    Dim retValue As QDBIStruct = CType(Marshal.PtrToStructure(p, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(p)
                    Return retValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' A Nothing array gives spaces as long as Marshal.SizeOf(sQDBIInt); otherwise each
            ''' byte becomes one character.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim datalength As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), datalength)
                    Dim buffer As New StringBuilder()
                    For Each element As Byte In byteArray
                        buffer.Append(Chr(element))
                    Next
                    Return buffer.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding as in HPStruct, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_CUSTOMER.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_EMP_DED_SCHED
        Implements IMasterfileRetriever
        'the following values are not in the sql record.  This is just a variable storeage data type
        Public Tag As Object
        ''' <summary>
        ''' Keyed by string. Only the constructor with an argument creates it, so on a default
        ''' instance it is Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'End of variable storage non storeage variables
        Public BdsDiSsn As String
        Public BdsSsn0 As String
        Public BdsSsn As String
        ''' <summary>
        ''' VBFixedArray(19) sets an upper bound of 19, giving 20 elements indexed 0 to 19; the
        ''' constructor ReDims both arrays to that size.
        ''' </summary>
        <ArraySize(19), VBFixedArray(19)> Public BdsEmpeDs() As String
        <ArraySize(19), VBFixedArray(19)> Public BdsEmprDs() As String
        Public BdsAuditDate As Date
        Public BdsAuditTime As Integer
        Public BdsAuditId As String
        ''' <summary>
        ''' The implicit parameterless constructor leaves Tag, ExtraData and both arrays as Nothing.
        ''' The argument here is not read; calling this overload gives an instance with all four
        ''' allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' MyClass.New() first resets every field to its default value, so the allocations
            ' below start from a cleared instance.
            MyClass.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim BdsEmpeDs(19)
            ReDim BdsEmprDs(19)
        End Sub
        ''' <summary>
        ''' Shared layout instances whose field values do not matter, since Marshal.SizeOf depends
        ''' only on the layout of the type.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Returns Marshal.SizeOf of the chosen shared layout. That is the string length AsString
        ''' produces and FromString reads for that format.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects this
            ' layout; any other value, including Nothing or an empty string, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" _
                    & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
    End Structure
End Class
#End Region
