' Fixed-width character records are converted between flat strings and marshalled structures by
' passing them through unmanaged memory. FromString pads the text to the structure's marshalled
' size, copies it into an ANSI buffer and reads a new structure back from it. AsString does the
' reverse: it marshals the structure into a buffer, copies out the raw bytes and turns each byte
' into one character through ByteArrayToString. GetSize picks one of two record sizes from a
' format name, using shared default instances only as arguments to Marshal.SizeOf. Every failure
' is shown in a message box and then rethrown as an ApplicationException.
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class SYSCTL


#Region "Old SESS_SERVERS"
    Partial Public Structure D_SESS_SERVERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The field widths add up to 18+16+6+16+8+8+20 = 92 characters, and the fields are
        ''' marshalled in declaration order. Changing any SizeConst moves every later field and
        ''' changes Marshal.SizeOf for this type.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Id() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Ip() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SessPin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend AppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LogonDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LogonTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char
            ''' <summary>
            ''' Returns the record as one character per marshalled byte. For this layout that is a
            ''' 92-character string, with fields laid end to end in declaration order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lenInt As Integer = Marshal.SizeOf(Me)
                    Dim RtnValue(Marshal.SizeOf(Me) - 1) As Byte
                    Dim byteArray As System.IntPtr = Marshal.AllocHGlobal(lenInt)
                    Try
                        Marshal.StructureToPtr(Me, byteArray, True)
                        ' The buffer is freed after its bytes are copied out, so the returned
                        ' string does not depend on unmanaged memory. The Finally also frees it if
                        ' marshalling throws.
                        Marshal.Copy(byteArray, RtnValue, 0, lenInt)
                    Finally
                        Marshal.FreeHGlobal(byteArray)
                    End Try
                    ' The conversion is byte by byte, not a decoding step, so the string length
                    ' always equals the marshalled size.
                    Return ByteArrayToString(RtnValue)
                Catch e As Exception
                    ' The message box needs an interactive session. The rethrown
                    ' ApplicationException keeps the original message and stack trace only as
                    ' text, not as an InnerException.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads a record from its text form. PtrToStructure reads Marshal.SizeOf bytes from
            ''' the ANSI copy of str, so a shorter str is first padded with spaces to that length (92
            ''' characters here). Me is left unchanged and a new value is returned.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim tempInt As Integer = Marshal.SizeOf(Me)
                    ' If passes Nothing through unpadded. Longer strings are not truncated, but
                    ' only the first SizeOf bytes are read. For example, "AB12" becomes "AB12"
                    ' plus 88 spaces, so Id gets "AB12" followed by 14 spaces and every other
                    ' field is blank.
                    Dim byteArray As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tempInt)))
                    Dim RtnValue As QDBIStruct = Marshal.PtrToStructure(byteArray, Me.GetType)
                    Marshal.FreeHGlobal(byteArray)
                    Return RtnValue
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a string from a byte array with one character per byte. A Nothing array gives
            ''' a string of spaces as long as the QDBI record instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim lenInt As Integer = Marshal.SizeOf(sQDBIInt)
                    Dim RtnValue As String
                    If byteArray Is Nothing Then
                        ' CType(Space(1), Char) is a single space, so with a 92-byte layout this
                        ' yields 92 spaces.
                        RtnValue = New String(CType(Space(1), Char), lenInt)
                    Else
                        Dim sb As New StringBuilder()
                        Dim b As Byte
                        For Each b In byteArray
                            ' Bytes 0 to 127 map straight to the same character code, and higher
                            ' values go through the current ANSI code page. Zero bytes become null
                            ' characters and stay in the string.
                            sb.Append(Chr(b))
                        Next b
                        RtnValue = sb.ToString()
                    End If
                    Return RtnValue
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces UTF-16 little-endian bytes, two per character, so "AB" gives 4 bytes. That
            ''' is twice the width ByteArrayToString expects per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Works like QDBIStruct.FromString, but pads to and reads Marshal.SizeOf of HPStruct.
            ''' The result is a new value, and Me is not changed.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim tempInt As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tempInt)))
                    Dim RtnValue As HPStruct = Marshal.PtrToStructure(byteArray, Me.GetType)
                    Marshal.FreeHGlobal(byteArray)
                    Return RtnValue
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Matches the QDBI version, except that a Nothing array gives a string of spaces sized
            ''' from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim lenInt As Integer = Marshal.SizeOf(sHPInt)
                    Dim RtnValue As String
                    If byteArray Is Nothing Then
                        RtnValue = New String(CType(Space(1), Char), lenInt)
                    Else
                        Dim sb As New StringBuilder()
                        Dim b As Byte
                        For Each b In byteArray
                            sb.Append(Chr(b))
                        Next b
                        RtnValue = sb.ToString()
                    End If
                    Return RtnValue
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#End Region

    Partial Public Structure D_SETTINGS : Implements IMasterfileRetriever

        ''' <summary>
        ''' These default instances are used here only to measure layouts with Marshal.SizeOf; their
        ''' field values are never read in this code.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        Public Tag As Object
        ''' <summary>
        ''' Fields left unset by the constructor, including ExtraData, Tag and MiscFlags20, are
        ''' Nothing in a default-initialised structure.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public UserId As String
        Public SeUserId As String
        Public SeAppId As String
        Public SeModId As String
        Public SeSection As String
        Public KeyUserId As String
        Public KeyAppId As String
        Public KeyModId As String
        Public KeySection As String
        Public KeyKey As String
        Public Desc As String
        Public Value As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        ''' <summary>
        ''' ArraySize(19) gives the upper bound, so the array holds 20 elements, indexed 0 to 19.
        ''' </summary>
        <ArraySize(19)> Public MiscFlags20() As String
        Public CtlParms As String
        Public CtlParmsRfu As String

        ''' <summary>
        ''' The dummy argument is never read. Visual Basic does not allow a structure to declare a
        ''' parameterless Sub New, so a value built with New D_SETTINGS() skips this initialisation.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 19 creates 20 empty slots, matching the ArraySize attribute
            ' and the field's name.
            ReDim MiscFlags20(19)
        End Sub

        ''' <summary>
        ''' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Any other value,
        ''' including Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' For example, " qdbi " is upper-cased and trimmed to "QDBI" and selects the QDBI
            ' size, while "QDB" or "HP" falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_SETTINGS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_SETTINGS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The else branch covers every format name other than "QDBI", not only one
                    ' named format.
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_SETTINGS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_SETTINGS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
