' Turns the payroll master record structure into a string and back by marshaling it through
' unmanaged memory. AsString lays the structure out as bytes and maps each byte to one character,
' and FromString copies that text back to unmanaged memory as ANSI bytes and reads the structure
' from it. Both directions rely on one character per byte, so a string from AsString is meant to
' be the input to FromString. Any failure shows a message box, then is rethrown as an
' ApplicationException carrying the original message and stack trace text.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY



#Region "PayrollMaster Operations"

    Partial Public Structure M_PAYROLL_MASTER
        Implements TELTANORNetBase.IMasterfileRetriever


#Region "internal functions"

        Partial Private Structure HPStruct ''This is the structure to read\write to the database
            Friend Function AsString() As String ''this makes a string from the structure
                Dim sreturn As String
                Try
                    ' The marshaled size sets the buffer length and therefore the string length,
                    ' so a structure of 100 bytes yields a 100-character string.
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    Dim sBArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied into a managed array before the Finally block frees
                        ' the unmanaged buffer.
                        Marshal.Copy(ptr, sBArray, 0, sz)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The result holds exactly one character per byte of the structure.
                    sreturn = ByteArrayToString(sBArray)
                Catch ex As Exception
                    ' The box appears before the throw, so the caller catches an
                    ' ApplicationException rather than the original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return sreturn
            End Function

            Friend Function FromString(str As String) As HPStruct ''This goes from a string to the structure
                Dim sNewHP As HPStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a trailing null. The
                    ' text must come from AsString; a shorter one is first padded with spaces to sz
                    ' characters, because PtrToStructure reads exactly sz bytes from it.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' PtrToStructure reads sz bytes from the ANSI copy and builds a new structure;
                    ' Me is used only for its size and type.
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    sNewHP = DirectCast(o, HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return sNewHP
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes Chr(b), which goes through the system ANSI code page, the same
            ''' page StringToHGlobalAnsi uses when converting back.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim sRtn As String
                Try
                    Dim nLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array gives a string of spaces as long as the marshaled size
                        ' of sHPInt.
                        sRtn = New String(CChar(Space(1)), nLen)
                        Return sRtn
                    End If
                    Dim str As String = ""
                    ' Characters are appended one at a time, so the loop runs once per byte.
                    For Each b As Byte In byteArray
                        str += Chr(b).ToString
                    Next
                    sRtn = str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return sRtn ''return the string encoded
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 10-character string gives 20
            ''' bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure



#End Region

    End Class
