' Converts the nested HPStruct to and from a fixed-length string by overlaying its unmanaged
' memory layout. AsString marshals the structure into a temporary unmanaged buffer, copies those
' bytes into a managed array and passes them to ByteArrayToString, which maps each byte to one
' character. FromString goes the other way: it pads the text to the structure's marshaled size,
' writes it to unmanaged memory as ANSI bytes and reads a new structure from that buffer. Each
' method shows failures in a message box and then rethrows them as ApplicationException carrying
' the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class PERPAY

#Region "Structures"

    Partial Public Structure M_ABT_AC_RULES
        Implements QSSNETBase.IMasterfileRetriever

#Region "Structures"

        Partial Private Structure HPStruct
            ''' <summary>
            ''' The returned string has one character per marshaled byte, so its length equals
            ''' Marshal.SizeOf of the structure.
            ''' </summary>
            Friend Function AsString() As String
                '* this function returns us a string representation based on the struct provided
                '* similar to C++ (in-memory overlay)
                Dim s As String
                Try
                    Dim cbSize As Integer
                    cbSize = Marshal.SizeOf(Me)
                    ' Both the buffer and the array use the marshaled size, not the managed size;
                    ' for example, a marshaled size of 40 gives an array with indices 0 through
                    ' 39.
                    Dim bytarr(Marshal.SizeOf(Me) - 1) As Byte     '-1 since default is 0 so this is cb-1, 0 based
                    Dim nIntPtr As IntPtr = Marshal.AllocHGlobal(cbSize)
                    Try
                        Marshal.StructureToPtr(Me, nIntPtr, True)
                        '* bring to internal .net byte array
                        Marshal.Copy(nIntPtr, bytarr, 0, cbSize)
                        '* free internal resource
                    Finally
                        ' Freed in Finally so the unmanaged buffer is released even if
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(nIntPtr)
                    End Try
                    ' The conversion runs only on the managed copy, after the unmanaged buffer has
                    ' already been freed.
                    s = ByteArrayToString(bytarr)
                Catch ex As Exception
                    ' After the message box is dismissed, the caller still receives the failure,
                    ' wrapped as ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return s
            End Function

            ''' <summary>
            ''' Builds and returns a new structure from str and leaves the instance it is called on
            ''' unchanged, since Me supplies only the size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                '* this function takes a string representation, and overlays (in-memory) it upon the structure
                '* allows us to have fixed length strings
                '* reverse of AsString()
                Dim retStruct As HPStruct
                Try
                    Dim cbSize As Integer
                    cbSize = Marshal.SizeOf(Me)
                    ' PadRight fills short input with spaces up to the marshaled size, so 25
                    ' characters for a size of 40 gain 15 trailing spaces. Longer input is not
                    ' cut, and PtrToStructure reads only its first cbSize bytes.
                    Dim nIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(cbSize)))
                    Dim obj As Object
                    obj = Marshal.PtrToStructure(nIntPtr, Me.GetType)
                    ' CType unboxes the Object returned by PtrToStructure into the structure type.
                    retStruct = CType(obj, M_ABT_AC_RULES.HPStruct)
                    Marshal.FreeHGlobal(nIntPtr)
                    '* read back into original structure
                    FromString = retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, so 40 bytes give a 40-character string;
            ''' for example, bytes 65 and 66 give "AB".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim str As String
                Try
                    Dim nLen As Integer = Marshal.SizeOf(sHPInt)
                    ' A null array yields a string of spaces as long as the marshaled size of
                    ' sHPInt, not an empty string.
                    If byteArray Is Nothing Then
                        str = New String(CChar(Space(1)), nLen)
                        Return str
                    End If

                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next

                    str = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so "AB" becomes four bytes,
                    ' unlike ByteArrayToString, which maps one byte to one character.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure
    'M_ABT_AC_RULES

#End Region

End Class
'PERPAY
