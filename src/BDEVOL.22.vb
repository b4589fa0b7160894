Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class BDEVOL

    Partial Public Structure M_ODOMETER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ODOMETER
            Try
                'set the result to the default/current structure value, then unmarshall the fields that vary due to version changes
                Dim result As M_ODOMETER = Me
                ' Case and surrounding spaces are ignored. Any value other than QDBI, including
                ' HP, NONE and empty, takes the HP branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        result.OdoName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OdoName)) 'make oracle char field into vb string
                        result.OdoNumber = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.OdoNumber), 0) 'SERLTERR11.DOC FIM Vol I TERR query spec - currently in DBILINK
                        result.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId)) 'make oracle char field into vb string
                        result.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        result.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0) 'SERLTERR11.DOC FIM Vol I TERR query spec - currently in DBILINK

                    Case Else
                        'HP is default, change NONE to HP
                        sHPInt = sHPInt.FromString(str)
                        result.OdoName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.OdoName)) 'make HP string into vb string
                        ' HP holds OdoNumber, AuditDate and AuditTime in 4 characters each, where
                        ' QDBI uses 8. That is why each branch calls its own conversion routines.
                        result.OdoNumber = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.OdoNumber), 0) 'SERLTERR11.DOC FIM Vol I TERR query spec - not in DBILINK
                        result.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId)) 'make HP string into vb string
                        result.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        result.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0) 'SERLTERR11.DOC FIM Vol I TERR query spec - not in DBILINK

                End Select
                Return result
            Catch ex As Exception
                ' The MsgBox blocks until it is dismissed. The error is then rethrown as an
                ' ApplicationException whose text carries the original message and stack trace;
                ' the original exception is not attached as InnerException.
                MsgBox("Error in Public FromString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' A failure inside the inner FromString has already shown its own dialog and been
                ' wrapped once. It reaches here as a second dialog and a doubly wrapped message.
                Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' obj is ignored; the text always comes from this instance's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Boxing the returned structure into the interface copies it, so later changes through
            ' the interface do not touch this instance.
            Return FromString(str, DataFormatString)
        End Function

        <StructLayout(LayoutKind.Sequential)> _
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OdoName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OdoNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            Friend Function AsString() As String
                'make a byte array the size of this structure
                'build the byte array from the serialized data received in the string
                Try
                    Dim Size As Integer
                    Size = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim mystring As String
                    Dim p As IntPtr
                    p = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, b, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    ' Each byte becomes one character through Chr, so the returned string has
                    ' exactly Size characters: 24 for this layout.
                    mystring = ByteArrayToString(b)
                    Return mystring
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As BDEVOL.M_ODOMETER.HPStruct
                'Pass the raw byte array to the unmanaged code, marshal does the rest of the work
                Try
                    Dim Size As Integer
                    Size = Marshal.SizeOf(Me)
                    Dim StringIntPtr As IntPtr 'This is actually a "C" type char* (ptr to array of c chars, i.e., a zero ending string)
                    ' The ANSI copy holds Len(str) + 1 bytes, including the terminating zero, in
                    ' unmanaged memory that has to be released with FreeHGlobal.
                    StringIntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim o As Object
                    ' PtrToStructure reads Marshal.SizeOf bytes from the ANSI copy. For this
                    ' layout that is 24: 8 + 4×4, one byte per Char under the default Ansi char
                    ' set. A shorter str is first padded with spaces to 24 characters.
                    o = Marshal.PtrToStructure(StringIntPtr, Me.GetType)

                    FromString = CType(o, BDEVOL.M_ODOMETER.HPStruct)
                    'Free the string pointer as the marshal class has allocated memory we don't need anymore (we have copied it to the output structure instance)
                    Marshal.FreeHGlobal(StringIntPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                '*** Writes out the raw memory of the class rather than instance level data members to byterarray
                Try
                    'Use this in place of the statement below to handle the case where you want to create a default structure
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    'write out memory in blob byte format to string
                    If byteArray Is Nothing Then
                        ' Space(1) is a single space, so this returns a blank record of 24 spaces.
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'retreive dta from unicode string to byte array
                Try
                    ' UnicodeEncoding yields two bytes per character, so a 24-character record
                    ' gives 48 bytes, twice the marshaled layout.
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OdoName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OdoNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            Friend Function AsString() As String
                'make a byte array the size of this structure
                'build the byte array from the serialized data received in the string
                Try
                    Dim Size As Integer
                    Size = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim mystring As String
                    Dim p As IntPtr
                    p = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, b, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    ' Each byte becomes one character, so the returned string has exactly 40
                    ' characters.
                    mystring = ByteArrayToString(b)
                    Return mystring
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As BDEVOL.M_ODOMETER.QDBIStruct
                'Pass the raw byte array to the unmanaged code, marshal does the rest of the work
                Try
                    Dim Size As Integer
                    Size = Marshal.SizeOf(Me)
                    Dim StringIntPtr As IntPtr 'This is actually a "C" type char* (ptr to array of c chars, i.e., a zero ending string)
                    StringIntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim o As Object
                    ' The same read applies to this layout: five 8-byte fields make 40 bytes, so a
                    ' shorter str is first padded with spaces to 40 characters.
                    o = Marshal.PtrToStructure(StringIntPtr, Me.GetType)

                    FromString = CType(o, BDEVOL.M_ODOMETER.QDBIStruct)
                    'Free the string pointer as the marshal class has allocated memory we don't need anymore (we have copied it to the output structure instance)
                    Marshal.FreeHGlobal(StringIntPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                '*** Writes out the raw memory of the class rather than instance level data members to byterarray
                Try
                    'Use this in place of the statement below to handle the case where you want to create a default structure
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    'write out memory in blob byte format to string
                    If byteArray Is Nothing Then
                        ' Space(1) is a single space, so this returns a blank record of 40 spaces.
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'retreive dta from unicode string to byte array
                Try
                    ' UnicodeEncoding yields two bytes per character, so a 40-character record
                    ' gives 80 bytes, twice the marshaled layout.
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
