' Converts supplier records between fixed-length text and the D_ECOM_SUPPLIERS structure, and
' exposes that conversion through IMasterfileRetriever. The nested HPStruct holds the raw record
' layout as 34 fixed-width character fields totalling 1062 bytes. Its FromString lays a text
' string over that layout through unmanaged memory, and its AsString does the reverse. The public
' FromString picks a layout by format name and parses the text into the sHPInt or sQDBIInt field.
' It then decodes each raw field into the matching D_ECOM_SUPPLIERS member, and StringToObject and
' ObjectToString forward to this parsing and to AsString.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class ECOMRC

    Partial Public Structure D_ECOM_SUPPLIERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Field order and the sizeconst widths fix the byte offset of every field, so reordering
        ''' or resizing one field shifts all the fields after it. The widths sum to 1062, and each
        ''' Char array is marshalled inline as a fixed-size block rather than as a reference.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend EcsuId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend EcsuId2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend EcsuSupplier() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuAddr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuAddr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuCity() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend EcsuState() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EcsuZip() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend EcsuPhoneAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Friend EcsuPhoneNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend EcsuFaxAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Friend EcsuFaxNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EcsuTaxIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend EcsuEmail() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuRfirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuRlastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuRname() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuRaddr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuRaddr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend EcsuRcity() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend EcsuRstate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EcsuRzip() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend EcsuRphoneAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Friend EcsuRphoneNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend EcsuRfaxAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Friend EcsuRfaxNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EcsuRtaxIdNo() As Char
            ''' <summary>
            ''' At 500 characters this field covers almost half the record, occupying offsets 550
            ''' through 1049; the 550 is the sum of the 30 widths declared above it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=500)> Friend EcsuRfu() As Char
            ''' <summary>
            ''' The three audit fields are 4 bytes each and sit at offsets 1050, 1054 and 1058. The
            ''' public FromString decodes them as numbers or dates rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend EcsuAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend EcsuAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend EcsuAuditTime() As Char

            ''' <summary>
            ''' Produces the record as text by marshalling this structure into unmanaged memory,
            ''' copying those bytes back into a managed array and mapping each byte to one
            ''' character. The result is therefore as long as Marshal.SizeOf of the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim MySize As Integer = Marshal.SizeOf(Me)
                    Dim byteArrayString As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptrString As IntPtr = Marshal.AllocHGlobal(MySize)
                    Try
                        Marshal.StructureToPtr(Me, ptrString, True)
                        Marshal.Copy(ptrString, byteArrayString, 0, MySize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(ptrString)
                    End Try
                    ' The conversion works on the managed copy, so it is still valid after the
                    ' unmanaged block has been freed.
                    Return ByteArrayToString(byteArrayString)
                Catch ex As Exception
                    ' Errors are shown in a message box and then rethrown as an
                    ' ApplicationException whose message carries the original message and stack
                    ' trace as text. The original exception is not attached as an inner exception,
                    ' and the other methods here follow the same pattern.
                    MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct built from the text instead of changing this instance; Me
            ''' supplies only the size and the type for marshalling.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The text is copied as one ANSI byte per character, which matches the
                    ' one-byte-per-char layout. A shorter string is padded with blanks to the record
                    ' length (1062 characters for HP), because PtrToStructure reads that many bytes.
                    Dim zeroPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads exactly the layout size from the start of the buffer,
                    ' so characters past position 1062 in a longer string are ignored. For
                    ' example, a 1100-character string yields the same record as its first 1062
                    ' characters.
                    Dim tmp As HPStruct = CType(Marshal.PtrToStructure(zeroPtr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(zeroPtr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into a string with one character per byte, using Chr, which
            ''' maps each byte through the current ANSI code page. A Nothing array yields a string
            ''' of blanks as long as Marshal.SizeOf(sHPInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim StructSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), StructSize)
                    End If
                    Dim returnString As String = ""
                    For Each myByte As Byte In byteArray
                        ' Zero bytes become characters with code 0 rather than ending the string,
                        ' so the result length always equals the array length.
                        returnString = returnString & Chr(myByte).ToString
                    Next
                    Return returnString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, so a 1062-character string becomes
            ''' 2124 bytes rather than one byte per character as in the marshalled layout.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim Ue As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return Ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Decodes a record string into a new D_ECOM_SUPPLIERS according to DataFormatString. Text
        ''' fields go through HPStrToVBStr and phone and fax parts through HPUnsignedNumToVar, while
        ''' the audit date and time use decoders that differ between the two layouts. The raw parse
        ''' is kept in sQDBIInt or sHPInt, which keeps the last record parsed after the call
        ''' returns.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ECOM_SUPPLIERS
            Try
                Dim tmp As New D_ECOM_SUPPLIERS(Nothing)
                ' The match ignores case and surrounding blanks, so " qdbi " selects the QDBI
                ' layout. Any other value, including an empty or Nothing format, falls through to
                ' the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parsing replaces the whole sQDBIInt value, and each field below is read
                        ' from that freshly parsed copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        tmp.EcsuId = HPStrToVBStr(New String(sQDBIInt.EcsuId))
                        tmp.EcsuId2 = HPStrToVBStr(New String(sQDBIInt.EcsuId))
                        tmp.EcsuSupplier = HPStrToVBStr(New String(sQDBIInt.EcsuSupplier))
                        tmp.EcsuFirstName = HPStrToVBStr(New String(sQDBIInt.EcsuFirstName))
                        tmp.EcsuLastName = HPStrToVBStr(New String(sQDBIInt.EcsuLastName))
                        tmp.EcsuName = HPStrToVBStr(New String(sQDBIInt.EcsuName))
                        tmp.EcsuAddr1 = HPStrToVBStr(New String(sQDBIInt.EcsuAddr1))
                        tmp.EcsuAddr2 = HPStrToVBStr(New String(sQDBIInt.EcsuAddr2))
                        tmp.EcsuCity = HPStrToVBStr(New String(sQDBIInt.EcsuCity))
                        tmp.EcsuState = HPStrToVBStr(New String(sQDBIInt.EcsuState))
                        tmp.EcsuZip = HPStrToVBStr(New String(sQDBIInt.EcsuZip))
                        tmp.EcsuPhoneAc = HPUnsignedNumToVar(New String(sQDBIInt.EcsuPhoneAc), 0)
                        tmp.EcsuPhoneNo = HPUnsignedNumToVar(New String(sQDBIInt.EcsuPhoneNo), 0)
                        tmp.EcsuFaxAc = HPUnsignedNumToVar(New String(sQDBIInt.EcsuFaxAc), 0)
                        tmp.EcsuFaxNo = HPUnsignedNumToVar(New String(sQDBIInt.EcsuFaxNo), 0)
                        tmp.EcsuTaxIdNo = HPStrToVBStr(New String(sQDBIInt.EcsuTaxIdNo))
                        tmp.EcsuEmail = HPStrToVBStr(New String(sQDBIInt.EcsuEmail))
                        tmp.EcsuRfirstName = HPStrToVBStr(New String(sQDBIInt.EcsuRfirstName))
                        tmp.EcsuRlastName = HPStrToVBStr(New String(sQDBIInt.EcsuRlastName))
                        tmp.EcsuRname = HPStrToVBStr(New String(sQDBIInt.EcsuRname))
                        tmp.EcsuRaddr1 = HPStrToVBStr(New String(sQDBIInt.EcsuRaddr1))
                        tmp.EcsuRaddr2 = HPStrToVBStr(New String(sQDBIInt.EcsuRaddr2))
                        tmp.EcsuRcity = HPStrToVBStr(New String(sQDBIInt.EcsuRcity))
                        tmp.EcsuRstate = HPStrToVBStr(New String(sQDBIInt.EcsuRstate))
                        tmp.EcsuRzip = HPStrToVBStr(New String(sQDBIInt.EcsuRzip))
                        tmp.EcsuRphoneAc = HPUnsignedNumToVar(New String(sQDBIInt.EcsuRphoneAc), 0)
                        tmp.EcsuRphoneNo = HPUnsignedNumToVar(New String(sQDBIInt.EcsuRphoneNo), 0)
                        tmp.EcsuRfaxAc = HPUnsignedNumToVar(New String(sQDBIInt.EcsuRfaxAc), 0)
                        tmp.EcsuRfaxNo = HPUnsignedNumToVar(New String(sQDBIInt.EcsuRfaxNo), 0)
                        tmp.EcsuRtaxIdNo = HPStrToVBStr(New String(sQDBIInt.EcsuRtaxIdNo))
                        tmp.EcsuRfu = HPStrToVBStr(New String(sQDBIInt.EcsuRfu))
                        tmp.EcsuAuditId = HPStrToVBStr(New String(sQDBIInt.EcsuAuditId))
                        ' In the QDBI layout the audit date and time are decoded as unsigned
                        ' numbers, while the HP branch uses the COMP decoders for the same two
                        ' fields.
                        tmp.EcsuAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.EcsuAuditDate))
                        tmp.EcsuAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.EcsuAuditTime), 0)
                    Case Else
                        ' The HP branch parses through HPStruct.FromString, so a string longer
                        ' than the record loses its characters past position 1062.
                        sHPInt = sHPInt.FromString(str)
                        tmp.EcsuId = HPStrToVBStr(New String(sHPInt.EcsuId))
                        tmp.EcsuId2 = HPStrToVBStr(New String(sHPInt.EcsuId2))
                        tmp.EcsuSupplier = HPStrToVBStr(New String(sHPInt.EcsuSupplier))
                        tmp.EcsuFirstName = HPStrToVBStr(New String(sHPInt.EcsuFirstName))
                        tmp.EcsuLastName = HPStrToVBStr(New String(sHPInt.EcsuLastName))
                        tmp.EcsuName = HPStrToVBStr(New String(sHPInt.EcsuName))
                        tmp.EcsuAddr1 = HPStrToVBStr(New String(sHPInt.EcsuAddr1))
                        tmp.EcsuAddr2 = HPStrToVBStr(New String(sHPInt.EcsuAddr2))
                        tmp.EcsuCity = HPStrToVBStr(New String(sHPInt.EcsuCity))
                        tmp.EcsuState = HPStrToVBStr(New String(sHPInt.EcsuState))
                        tmp.EcsuZip = HPStrToVBStr(New String(sHPInt.EcsuZip))
                        tmp.EcsuPhoneAc = HPUnsignedNumToVar(New String(sHPInt.EcsuPhoneAc), 0)
                        tmp.EcsuPhoneNo = HPUnsignedNumToVar(New String(sHPInt.EcsuPhoneNo), 0)
                        tmp.EcsuFaxAc = HPUnsignedNumToVar(New String(sHPInt.EcsuFaxAc), 0)
                        tmp.EcsuFaxNo = HPUnsignedNumToVar(New String(sHPInt.EcsuFaxNo), 0)
                        tmp.EcsuTaxIdNo = HPStrToVBStr(New String(sHPInt.EcsuTaxIdNo))
                        tmp.EcsuEmail = HPStrToVBStr(New String(sHPInt.EcsuEmail))
                        tmp.EcsuRfirstName = HPStrToVBStr(New String(sHPInt.EcsuRfirstName))
                        tmp.EcsuRlastName = HPStrToVBStr(New String(sHPInt.EcsuRlastName))
                        tmp.EcsuRname = HPStrToVBStr(New String(sHPInt.EcsuRname))
                        tmp.EcsuRaddr1 = HPStrToVBStr(New String(sHPInt.EcsuRaddr1))
                        tmp.EcsuRaddr2 = HPStrToVBStr(New String(sHPInt.EcsuRaddr2))
                        tmp.EcsuRcity = HPStrToVBStr(New String(sHPInt.EcsuRcity))
                        tmp.EcsuRstate = HPStrToVBStr(New String(sHPInt.EcsuRstate))
                        tmp.EcsuRzip = HPStrToVBStr(New String(sHPInt.EcsuRzip))
                        tmp.EcsuRphoneAc = HPUnsignedNumToVar(New String(sHPInt.EcsuRphoneAc), 0)
                        tmp.EcsuRphoneNo = HPUnsignedNumToVar(New String(sHPInt.EcsuRphoneNo), 0)
                        tmp.EcsuRfaxAc = HPUnsignedNumToVar(New String(sHPInt.EcsuRfaxAc), 0)
                        tmp.EcsuRfaxNo = HPUnsignedNumToVar(New String(sHPInt.EcsuRfaxNo), 0)
                        tmp.EcsuRtaxIdNo = HPStrToVBStr(New String(sHPInt.EcsuRtaxIdNo))
                        tmp.EcsuRfu = HPStrToVBStr(New String(sHPInt.EcsuRfu))
                        tmp.EcsuAuditId = HPStrToVBStr(New String(sHPInt.EcsuAuditId))
                        ' Here the audit date and time go through COMPToVBDate and COMPToVar
                        ' rather than the unsigned-number decoders used by the QDBI branch.
                        tmp.EcsuAuditDate = COMPToVBDate(New String(sHPInt.EcsuAuditDate))
                        tmp.EcsuAuditTime = COMPToVar(New String(sHPInt.EcsuAuditTime), 0)
                End Select
                Return tmp
            Catch ex As Exception
                ' A failure in either layout parse or in any field decoder arrives here and is
                ' rethrown as an ApplicationException.
                MsgBox("Error in Public FromString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the text comes from this instance's AsString for the
        ''' requested format. Callers must therefore call this method on the record they want
        ''' serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record parsed by FromString, typed as IMasterfileRetriever. The raw layout
        ''' is left behind in sHPInt or sQDBIInt as a side effect.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
