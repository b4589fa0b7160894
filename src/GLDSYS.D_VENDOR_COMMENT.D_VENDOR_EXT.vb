' Converts fixed-width vendor comment records between text and structures, and declares the vendor
' extension record with a helper that reports the byte size of either record layout. Each layout
' structure turns a string into a structure by copying it into unmanaged ANSI memory and
' marshaling it back, and turns a structure into a string by marshaling it out to unmanaged memory
' and mapping each byte to a character. The extension record's two shared layout instances exist
' so their marshaled sizes can be measured. Every conversion shows a message box on failure, then
' throws an ApplicationException with the same text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Public Structure D_VENDOR_COMMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Builds a new HPStruct from a record string. The receiver's own field values are
            ''' ignored; only its type and marshaled size are used, so it can be called on any
            ''' instance.
            ''' </summary>
            Friend Function FromString(str As String) As GLDSYS.D_VENDOR_COMMENT.HPStruct
                Dim st As New HPStruct
                Try
                    Dim sz as integer = Marshal.SizeOf(me)

                    ' Padding with spaces to the structure's size keeps the marshaler from reading
                    ' past the copied characters when the input is short. A longer string is
                    ' copied whole, but only the first SizeOf bytes are read into the fields.
                    Dim i as IntPTR = marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(marshal.SizeOf(Me))))
                    Dim tmp As Object = Marshal.PtrToStructure(i, Me.[GetType]())
                    ' If marshaling yields nothing, a blank structure is returned instead of
                    ' failing the cast.
                    st = If((tmp Is Nothing), New HPStruct(), CType(tmp, HPStruct))
                    ' PtrToStructure has already copied the bytes into the managed structure, so
                    ' the unmanaged buffer can be released here.
                    Marshal.FreeHGlobal(i)
                    FromString = st
                Catch ex As Exception
                    msgbox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to the character with the same code, so a byte array from AsString
            ''' becomes a string of the same length that FromString can read back.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim length as integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array gives a string of spaces as long as the HP layout's
                        ' marshaled size, not an empty string.
                        ByteArrayToString = new string(Space(1), length)
                        Exit Function
                    End If

                    DIm sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr interprets byte values from 128 to 255 through the system ANSI code
                        ' page, matching the ANSI conversion in FromString.
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    msgbox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, so each character becomes two bytes. For example, an 87-character
            ''' record gives 174 bytes, twice what the ANSI layout occupies.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    msgbox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' The fields are laid out in declaration order, 3+6+4+50+8+8+8 = 87 characters in total.
        ''' VecDist is at 0–2, VecNo at 3–8, VecSeq at 9–12, VecComment at 13–62, VecAuditDate at
        ''' 63–70, VecAuditId at 71–78 and VecAuditTime at 79–86.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend VecDist() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend VecNo() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend VecSeq() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend VecComment() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend VecAuditDate() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend VecAuditId() As Char
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend VecAuditTime() As Char

            ''' <summary>
            ''' Serializes the structure into its fixed-width text form, which is the inverse of
            ''' FromString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim length as integer = Marshal.SizeOf(Me)
                    Dim byteVal(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr as IntPtr = Marshal.AllocHGlobal(length)
                    Try
                        ' Writes the fields into the freshly allocated unmanaged block so its raw
                        ' bytes can be copied into byteVal.
                        Marshal.StructureToPtr(me, ptr, true)
                        Marshal.Copy(ptr, byteVal, 0, length)
                    Finally
                        ' The Finally releases the unmanaged block even when the marshal or the
                        ' copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteVal)
                Catch ex As Exception
                    msgbox("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(str As String) As GLDSYS.D_VENDOR_COMMENT.QDBIStruct
                Dim st As New QDBIStruct
                Try
                    Dim sz as integer = Marshal.SizeOf(me)

                    ' With the 87-character layout, a 20-character input gets 67 trailing spaces.
                    ' Its characters at positions 13–19 land at the start of VecComment, and every
                    ' later field is filled with spaces.
                    Dim i as IntPTR = marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(marshal.SizeOf(Me))))
                    Dim tmp As Object = Marshal.PtrToStructure(i, Me.[GetType]())
                    st = If((tmp Is Nothing), New QDBIStruct(), CType(tmp, QDBIStruct))
                    Marshal.FreeHGlobal(i)
                    FromString = st
                Catch ex As Exception
                    msgbox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim length as integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a string of spaces as long as the marshaled size
                        ' of the shared QDBI instance.
                        ByteArrayToString = new string(Space(1), length)
                        Exit Function
                    End If

                    DIm sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    msgbox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    msgbox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    throw new ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_VENDOR_EXT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' These shared instances hold no record data. GetSize and the ByteArrayToString helpers
        ''' measure them with Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
        ''' <summary>
        ''' A structure's default constructor can't run initialization code, so this overload exists
        ''' to create the collections and arrays. The string argument is never read. An instance
        ''' made with New D_VENDOR_EXT() instead leaves Tag, ExtraData and every array as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            ' VB array bounds are upper bounds, so New String(2) {} has three elements, 0 to 2.
            ' Likewise VeeContactPhone gets 18 elements, VeeContactRfuFlag 12 and VeeAddtlCategory
            ' 9.
            VeeContactName = New String(2) {}
            VeeContactTitle = New String(2) {}
            VeeContactDept = New String(2) {}
            VeeContactPhone = New String(17) {}
            VeeContactEmail = New String(2) {}
            VeeContactWebPage = New String(2) {}
            VeeContactRfuFlag = New String(11) {}
            VeeAddtlCategory = New String(8) {}
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte length of one record in the chosen layout, measured on the
        ''' shared instances. Failures are reported in a message box and then rethrown as an
        ''' ApplicationException.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim retVal As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects that layout; any
            ' other value, including Nothing or an empty string, gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Equals the 87 one-byte characters of the QDBI fields.
                    retVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    msgbox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    retVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    msgbox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return retVal
        End Function

#Region "Properties"
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public VeeDist As String
        Public VeeNo As String
        Public VeeDiNo As String
        Public VeeBankTrType As String
        Public VeeBankAbaNo As String
        Public VeeBankAcctNo As String
        Public VeeBankRfuFlag As String
        ''' <summary>
        ''' Each ArraySize value matches the upper bound that the dummy-argument constructor
        ''' allocates, so the array holds one more element than the number shown.
        ''' </summary>
        <ArraySize(2)> Public VeeContactName() As String
        <ArraySize(2)> Public VeeContactTitle() As String
        <ArraySize(2)> Public VeeContactDept() As String
        <ArraySize(17)> Public VeeContactPhone() As String
        <ArraySize(2)> Public VeeContactEmail() As String
        <ArraySize(2)> Public VeeContactWebPage() As String
        <ArraySize(11)> Public VeeContactRfuFlag() As String
        Public VeeRfu As String
        Public VeeAuditDate As Date
        Public VeeAuditId As String
        Public VeeAuditTime As Integer
        <ArraySize(8)> Public VeeAddtlCategory() As String
#End Region

    End Structure
End Class
