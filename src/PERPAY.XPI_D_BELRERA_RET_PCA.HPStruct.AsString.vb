' Converts the two nested record layouts to and from fixed-length strings by passing them through
' unmanaged memory. AsString marshals the structure into an HGlobal block, copies the bytes into a
' managed array and turns each byte into one character through ByteArrayToString. FromString goes
' the other way: it writes the string as ANSI into an HGlobal block and reads a new structure back
' from it. HPStruct and QDBIStruct repeat the same steps, and the shared instances sHPInt and
' sQDBIInt supply the length used when no bytes are given. Every failure shows a message box and
' then throws an ApplicationException, so callers get a modal dialog before they can handle the
' error.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure XPI_D_BELRERA_RET_PCA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Advanced Read/Write Mechanism"

        ''' <summary>
        ''' Read/Write for Hairy Pascal Files filtering using File Layout
        ''' </summary>
        Partial Private Structure HPStruct
            Friend Function AsString() As String
                Dim sret As String

                Try
                    ' The buffer length equals the marshaled size, so the copy below fills it
                    ' exactly and the result has one character per marshaled byte.
                    Dim size = Marshal.SizeOf(Me), buf = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr = Marshal.AllocHGlobal(size)
                    ' The inner Try/Finally frees the unmanaged block even when StructureToPtr or
                    ' Copy throws; the outer Catch still reports the error.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buf, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Because each byte becomes one character, the returned string's length equals
                    ' the marshaled size, which is also the length FromString pads to.
                    sret = ByteArrayToString(buf)
                Catch ex As Exception
                    ' The original exception reaches the caller only as text inside the new
                    ' message, not as InnerException, so callers catching a specific exception
                    ' type will not see it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY " & _
                                            "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sret
            End Function

            ''' <summary>
            ''' Builds a new layout from a raw record string. The string is converted to ANSI and
            ''' read back with PtrToStructure, which reads the full marshaled size from the buffer.
            ''' So a shorter string is first padded with spaces to that many characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim objT As HPStruct

                Try
                    ' Me is used only for its marshaled size and its runtime type; the returned
                    ' structure is a new value and Me is left unchanged.
                    Dim i As Integer = Marshal.SizeOf(Me)
                    ' PadRight only lengthens the string: if the size is 200, a 150-character
                    ' string gets 50 trailing spaces, while a 250-character string is passed
                    ' unchanged.
                    Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    ' PtrToStructure copies the data into a managed value, so the unmanaged string
                    ' can be released on the next line without affecting objT.
                    objT = CType(Marshal.PtrToStructure(pstr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(pstr)
                    FromString = objT
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY " & _
                                "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY " & _
                                            "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim sret As String

                Try
                    ' The HP layout size is needed only for Nothing input, which yields a string
                    ' of that many spaces instead of throwing.
                    Dim size = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        sret = New String(CChar(Space(1)), size)
                        Return sret
                    End If

                    ' create an empty string (since strings are immutable, you can't SetValue
                    ' on a string)

                    Dim er As String = ""

                    ' Chr maps each byte to one character using the current ANSI code page, so 4
                    ' bytes give a 4-character string; bytes above 127 depend on that code page.
                    For Each b In byteArray
                        ' Concatenating inside the loop builds a new string on every pass, so the
                        ' cost grows with the square of the record length.
                        er += Chr(b).ToString
                    Next

                    sret = er
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY " & _
                                                "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY " & _
                                                        "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sret
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' Each char element returned as two bytes
                Try
                    ' GetBytes returns UTF-16 little-endian bytes with no byte-order mark, so "AB"
                    ' gives 4 bytes.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY " & _
                                                "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY " & _
                                                        "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Read/Write for QDB Index Files using File Layout
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' As the only field, its marshaled form decides the size that SizeOf reports for this
            ''' layout, and so the size GetSize returns for "QDBI".
            ''' </summary>
            Private Dummy As String

            Friend Function AsString() As String
                Dim sret As String

                Try
                    ' The buffer length is the index layout's marshaled size, so its string form
                    ' is a different length from the HP layout's.
                    Dim size = Marshal.SizeOf(Me), buf = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' The marshaled bytes of Dummy are copied exactly as StructureToPtr writes
                        ' them, and the Finally below frees the block either way.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buf, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The index layout reuses the same byte-per-character conversion, so the
                    ' string length equals this structure's marshaled size.
                    sret = ByteArrayToString(buf)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY " & _
                                        "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sret
            End Function

            ''' <summary>
            ''' Works the same way as HPStruct.FromString, with input padded to this layout's
            ''' marshaled size before it is read back as a QDBIStruct.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim objT As QDBIStruct

                Try
                    Dim i As Integer = Marshal.SizeOf(Me)
                    ' Nothing skips the padding and is handed to StringToHGlobalAnsi unchanged.
                    Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    objT = CType(Marshal.PtrToStructure(pstr, Me.GetType), QDBIStruct)
                    ' The unmanaged copy is released only after PtrToStructure has built objT from
                    ' it.
                    Marshal.FreeHGlobal(pstr)
                    FromString = objT
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                     "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY " & _
                                        "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim sret As String

                Try
                    ' The size comes from the shared index instance, so Nothing input gives a
                    ' space-filled string as long as an index record.
                    Dim size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        sret = New String(CChar(Space(1)), size)
                        Return sret
                    End If

                    ' create an empty string (since strings are immutable, you can't SetValue
                    ' on a string)

                    Dim er As String = ""

                    ' Each byte becomes one character through Chr, keeping the string length equal
                    ' to the byte count.
                    For Each b In byteArray
                        er += Chr(b).ToString
                    Next

                    sret = er
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY " & _
                                        "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sret
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' Each char element returned as two bytes
                Try
                    ' The output has two bytes per character, so it is twice the string's length
                    ' and is not the one-byte-per-character form AsString produces.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                      "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY " & _
                                        "and structure>XPI_D_BELRERA_RET_PCA.  " & _
                                                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure
End Class
