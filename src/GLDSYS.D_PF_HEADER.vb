' Packs a fixed-layout structure into a string, one character per byte, and rebuilds the structure
' from such a string, with unmanaged memory in between. AsString copies the structure into an
' unmanaged block, copies that block into a byte array and maps each byte to a character;
' FromString goes the other way through an ANSI copy of the string. ByteArrayToString measures its
' empty-input result against the shared sQDBIInt instance. Any failure is shown in a message box
' and rethrown as an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

#Region "D_PF_HEADER"
    Partial Public Structure D_PF_HEADER
        Implements TELTANORNetBase.IMasterfileRetriever
        '-------------------------------------------------------------------------------
        Partial Private Structure QDBIStruct
            Friend Function AsString() As String
                Try
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' Visual Basic array bounds are inclusive, so an upper bound of size minus one
                    ' gives exactly len bytes, matching the copy below.
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pMem As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, pMem, True)
                        Marshal.Copy(pMem, buffer, 0, len)
                    Finally
                        ' The Finally frees the block even when the copy throws, so the memory
                        ' this method allocates is released before the string is built.
                        Marshal.FreeHGlobal(pMem)
                    End Try
                    Return ByteArrayToString(buffer)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            '------------------------------------------------------------------------------
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Reads the structure back from the string's ANSI bytes, one byte per character,
                ' after a shorter string is padded with spaces to a full record's worth of
                ' characters.
                Try
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' A Nothing string is passed on as Nothing, so StringToHGlobalAnsi returns a
                    ' zero pointer instead of allocating.
                    Dim pMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    Dim tempStruct As Object = Marshal.PtrToStructure(pMem, Me.GetType)
                    Dim returnValue As QDBIStruct
                    ' PtrToStructure gives Nothing for a zero pointer, which is how a Nothing
                    ' input ends up as a default QDBIStruct.
                    If tempStruct Is Nothing Then
                        returnValue = New QDBIStruct
                    Else
                        returnValue = CType(tempStruct, QDBIStruct)
                    End If
                    ' Freeing a zero pointer does nothing, so the Nothing case needs no separate
                    ' path here.
                    Marshal.FreeHGlobal(pMem)
                    FromString = returnValue
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ' ''--------------------------------------------------------------------------
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim nLen As Integer = Marshal.SizeOf(sQDBIInt)
                    ' For Nothing, the result is a string of spaces as long as the shared
                    ' instance's size, for example 40 spaces for a 40-byte layout.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), nLen)
                    Dim sb As New StringBuilder
                    For Each [byte] As Byte In byteArray
                        ' Chr gives one character per byte, so bytes 65 and 66 become "AB". Values
                        ' above 127 follow the current ANSI code page, and the string length
                        ' always equals the byte count.
                        sb.Append(Chr([byte]))
                    Next
                    Return sb.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''-------------------------------------------------------------------------
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim Enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes two bytes per character in UTF-16 little-endian
                    ' order, so its output is twice the string's length. That is not the
                    ' one-byte-per-character form that ByteArrayToString and FromString use.
                    Return Enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_HEADER.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
#End Region

End Class
