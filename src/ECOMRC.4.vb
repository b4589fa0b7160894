' Defines the fixed-width QDBI layout of a supplier record and converts it to and from a flat
' string with one character per byte. AsString marshals the record into unmanaged memory, copies
' the bytes back out and maps each byte to a character. FromString pads a string to the record
' width, marshals it into an ANSI buffer and reads a new record back from that buffer. Both
' directions size their buffers with Marshal.SizeOf, so the string width always matches the record
' width. Every routine reports a failure in a message box and then rethrows it as
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Partial Public Class ECOMRC
    Partial Public Structure D_ECOM_SUPPLIERS
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Fields are laid out in declaration order, and each SizeConst fixes a field's width. For
        ''' example, EcsuId fills offsets 0 to 7 and EcsuSupplier fills 8 to 47. The widths add up
        ''' to 1066 characters. Reordering a field or changing a width shifts every later field and
        ''' changes the record width that both conversions depend on.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsuId As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend EcsuSupplier As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuFirstName As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuLastName As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuName As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuAddr1 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuAddr2 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuCity As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EcsuState As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EcsuZip As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EcsuPhoneAc As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EcsuPhoneNo As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EcsuFaxAc As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EcsuFaxNo As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EcsuTaxIdNo As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend EcsuEmail As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuRfirstName As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuRlastName As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuRname As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuRaddr1 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuRaddr2 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend EcsuRcity As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EcsuRstate As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EcsuRzip As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EcsuRphoneAc As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EcsuRphoneNo As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EcsuRfaxAc As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EcsuRfaxNo As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EcsuRtaxIdNo As Char()
            ''' <summary>
            ''' Preceding fields take 542 characters, so this 500-wide field spans offsets 542 to
            ''' 1041. The three 8-wide audit fields after it fill offsets 1042 to 1065.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=500)> Friend EcsuRfu As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsuAuditId As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsuAuditDate As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EcsuAuditTime As Char()

            ''' <summary>
            ''' Round trip out of managed memory: StructureToPtr writes the fixed-width image into
            ''' an unmanaged block of s bytes, Copy moves that image into b, and ByteArrayToString
            ''' turns each byte into one character. The result is always s characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim s As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim b(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(s)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, b, 0, s)
                    Finally
                        ' The unmanaged copy is released here on every path, so ptr must
                        ' not be used after this line.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Because b was sized from the same SizeOf as the block, the returned string
                    ' has exactly the record width that FromString expects.
                    Return ByteArrayToString(b)
                Catch ex As Exception
                    ' A message box is shown first and the error is then rethrown, so a caller
                    ' that catches it has already had the user interrupted.
                    MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new record from str and leaves Me unchanged. The marshaler reads SizeOf
            ''' bytes from the ANSI buffer, so a shorter str is first padded with spaces to the
            ''' full record width. Each character is one byte, as AsString produces it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim s As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding with PadRight(s) guarantees that at least s bytes exist for
                    ' PtrToStructure to read. A longer string is not cut here, but only its first
                    ' s bytes are read into the record. Nothing is passed through without padding.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(s)))
                    ' Me.GetType is QDBIStruct, so PtrToStructure builds a boxed copy of that
                    ' layout from the buffer, and the CType on the next line unboxes it.
                    Dim o As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim qs As QDBIStruct = CType(o, QDBIStruct)
                    ' PtrToStructure has already copied the data into qs, so the buffer can be
                    ' freed before qs is returned.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return qs
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns marshaled bytes back into a string with one character per byte. When given
            ''' Nothing, it returns a blank record: i spaces, one for each byte of the layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim i As Integer = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), i)
                    Else
                        Dim holdString As String = ""
                        For Each b As Byte In byteArray
                            ' Chr maps byte values 0 to 127 to the same ASCII characters, so the
                            ' bytes 65 and 32 give "A ". Higher values are mapped through the
                            ' current ANSI code page.
                            holdString = holdString & Chr(b).ToString
                        Next
                        Return holdString
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16, two bytes per character. For a 1066-character
            ''' record string, this returns 2132 bytes, which is not the one-byte-per-character form
            ''' used by AsString and FromString. A Nothing argument makes GetBytes throw, and that
            ''' error is rethrown here as ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure


End Class
