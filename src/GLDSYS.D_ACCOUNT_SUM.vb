Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "D_ACCOUNT_SUM Interface"

#Region "D_ACCOUNT_SUM Structure"
    Partial Public Structure D_ACCOUNT_SUM
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Fixed-width record layout for the HP3000 database. The field order sets the byte
        ''' offsets, so fields must not be reordered or resized without changing the stored record
        ''' to match. Each Char marshals as one byte under the default ANSI setting, so the record
        ''' is 2+2+40+2+2 = 48 bytes of keys, then 7 × 8 = 56 bytes of amounts, then 50 + 4 + 4 + 4.
        ''' That makes 166 bytes in all, and AcsApp starts at offset 48.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DISTRIBUTION CODE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcsDist() As Char
            ''' <summary>
            ''' YEAR
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcsYear() As Char
            ''' <summary>
            ''' ACCOUNT CLASS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> _
            Friend AcsAcctclass() As Char
            ''' <summary>
            ''' DISTRIBUTION CODE NUMBER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcsDiNo() As Char
            ''' <summary>
            ''' YEAR CODE NUMBER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend AcsYrNo() As Char
            ''' <summary>
            ''' APPROPRIATION AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsApp() As Char
            ''' <summary>
            ''' REV AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsRev() As Char
            ''' <summary>
            ''' WORKING BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsWork() As Char
            ''' <summary>
            ''' EXPENDED BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsExp() As Char
            ''' <summary>
            ''' PENDING BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsPend() As Char
            ''' <summary>
            ''' ENCUMBERED BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsEnc() As Char
            ''' <summary>
            ''' PRE ENCUMBERED AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsPreEnc() As Char
            ''' <summary>
            ''' RESERVED FOR USER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
             Friend AcsRfu() As Char
            ''' <summary>
            ''' AUDIT ID
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcsAuditId() As Char
            ''' <summary>
            ''' AUDIT DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcsAuditDate() As Char
            ''' <summary>
            ''' AUDIT TIME
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcsAuditTime() As Char

            ''' <summary>
            ''' Builds the outgoing record text one character per marshalled byte, so the string
            ''' length always equals Marshal.SizeOf(Me), which is 166 here.
            ''' </summary>
            Friend Function AsString() As String
                '***************************************************************
                'Purpose: for HP3000, redimension all the arrays of this structure
                '         to their maximum number of elements and return the
                '         values in a string for READ and WRITE operations
                '
                '   Parms:
                '
                ' Returns: element values formatted in string
                'Comments:
                ' History: 8/27/93     Created routine
                '***************************************************************
                Dim size As Int32
                Dim bteBuf() As Byte
                Dim ptr As IntPtr

                Try
                    size = Marshal.SizeOf(Me)
                    ' The upper bound is the size minus one, so the buffer holds exactly SizeOf
                    ' bytes, indexes 0 to 165.
                    ReDim bteBuf(Marshal.SizeOf(Me) - 1)
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    ' Each Char array is written as single ANSI bytes into the unmanaged block at
                    ' its layout offset. Copy then moves the whole block into the managed buffer
                    ' before the block is freed.
                    System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, bteBuf, 0, size)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    ptr = IntPtr.Zero

                    ' The bytes are widened to characters here, not decoded as text, so the layout
                    ' offsets carry over unchanged into string positions.
                    AsString = ByteArrayToString(bteBuf)
                Catch exc As Exception
                    If ptr <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    ' MsgBox blocks the calling thread until the dialog is closed, and only then
                    ' is the exception thrown. The caller gets an ApplicationException whose text
                    ' holds the original message and stack trace, but the original exception is
                    ' not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' Reverse of AsString. The ANSI bytes of str are laid over the structure, and each
            ''' field takes its slice by position. A shorter str is first padded with spaces to
            ''' the record width (166 characters here) so that PtrToStructure reads SizeOf bytes
            ''' from inside the copied buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                '***************************************************************
                'Purpose: For HP3000, REDIMension all the arrays of the structure
                '   to their maximum number of elements and fill the structure
                '   with the values from the string 'str' from a READ operation.
                '
                'Parms: str - String containing a received database record
                '
                'Returns: A HPSTRUCT will all elements set to values from 'str'
                'Comments;
                'History: 8/27/93   Created
                '       09/14/2006 - Change New to an Interop call.  For some
                '                   reason multithreading makes the New allocations
                '                   of the byte arrays get corrupted.
                '***************************************************************
                Dim size As Int32
                Dim ptr As IntPtr
                Dim retValue As HPStruct
                Try
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Converts str to ANSI bytes with a trailing null in unmanaged memory. This
                    ' matches the one-byte-per-character layout that AsString produces.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' [GetType]() is the type of Me, so the block is read back as the same
                    ' structure type and cast to it.
                    retValue = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr,
                                                                                           [GetType]()), 
                                     HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    FromString = retValue

                Catch exc As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
                Return FromString

            End Function
            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so the output has exactly one
            ''' character per input byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                '***************************************************************
                'Purpose: Given a byte array, convert the bytes to characters
                '            and get a string returned to the caller.
                '
                'Parms:
                '   byteArray() - Array of bytes to convert to a string.
                '
                'Returns: Byte array converted to a string
                'Comments: Converted from Unicode to ANSI on both sides for HP
                'History: 8/27/93
                '***************************************************************

                Try
                    Dim ndx As Byte
                    Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' A missing buffer yields a record of blanks that is the width of the shared
                    ' sHPInt instance, not an empty string.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), size)
                    Else
                        Dim result As New Text.StringBuilder
                        For Each ndx In byteArray
                            ' Chr maps bytes above 127 through the system ANSI code page. This
                            ' keeps the round trip with StringToHGlobalAnsi in FromString
                            ' consistent on a single-byte code page.
                            result.Append(Chr(ndx))
                        Next ndx
                        Return result.ToString

                    End If


                Catch exc As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Uses UTF-16, two bytes per character, so "AB" gives 4 bytes. This is not the
            ''' one-byte-per-character layout used by AsString and FromString. A Nothing str makes
            ''' GetBytes throw, which is rethrown as ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '***************************************************************
                'Purpose: Convert the given String to byte array

                '
                'Parms:
                '  str - String to convert to byte array
                'Returns: Byte array containing the data from the string
                '***************************************************************

                Try
                    Dim encoding As New Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch exc As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)


                End Try
            End Function


        End Structure

        ''' <summary>
        ''' Fixed-width record layout for the Unisys database. It is wider than the HP3000 layout
        ''' and has no AcsDiNo or AcsYrNo fields. It totals 3+4+50 = 57, then 7 × 16 = 112 bytes of
        ''' amounts, then 50 + 8 + 8 + 8, for 243 bytes in all, and AcsApp starts at offset 57. The
        ''' field order sets the byte offsets.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' DISTRIBUTION CODE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend AcsDist() As Char
            ''' <summary>
            ''' YEAR
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AcsYear() As Char
            ''' <summary>
            ''' ACCOUNT CLASS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend AcsAcctclass() As Char
            ''' <summary>
            ''' APPROPRIATION AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsApp() As Char
            ''' <summary>
            ''' REV AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsRev() As Char
            ''' <summary>
            ''' WORKING BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsWork() As Char
            ''' <summary>
            ''' EXPENDED BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsExp() As Char
            ''' <summary>
            ''' PENDING BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsPend() As Char

            ''' <summary>
            ''' ENCUMBERED BALANCE AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsEnc() As Char
            ''' <summary>
            ''' PRE ENCUMBERED AMOUNT.
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend AcsPreEnc() As Char
            ''' <summary>
            ''' RESERVED FOR USER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
             Friend AcsRfu() As Char
            ''' <summary>
            ''' AUDIT ID
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsAuditId() As Char
            ''' <summary>
            ''' AUDIT DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsAuditDate() As Char
            ''' <summary>
            ''' AUDIT TIME
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AcsAuditTime() As Char

            ''' <summary>
            ''' Same conversion as the HP3000 AsString: the string length always equals
            ''' Marshal.SizeOf(Me), which is 243 here.
            ''' </summary>
            Friend Function AsString() As String
                '***************************************************************
                'Purpose: for Unisys, convert class into a string
                '         values in a string for READ and WRITE operations
                '
                '   Parms: none
                '
                ' Returns: element values formatted in string
                'Comments:
                ' History: 8/27/93     Created routine
                '	05/06/99	don't need "VAR" prefix on arrays since only one occurence
                '***************************************************************
                Dim size As Integer
                Dim bteBuf() As Byte
                Dim ptr As IntPtr

                Try
                    size = Marshal.SizeOf(Me)
                    ReDim bteBuf(Marshal.SizeOf(Me) - 1)
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bteBuf, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(bteBuf)
                Catch exc As Exception
                    ' The error text names D_ACCOUNT_SUM, the enclosing structure, for both
                    ' layouts, so it does not tell the HP3000 path from the Unisys path.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' Lays the ANSI bytes of str over this layout by position. A shorter str is first
            ''' padded with spaces to 243 characters so the read stays inside the copied buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                '***************************************************************
                'Purpose: For Unisys, convert input string to class
                '
                'Parms: str - String containing a received database record
                '
                'Returns: A QDBISTRUCT will all elements set to values from 'str'
                'Comments;
                'History: 8/27/93   Created
                '       09/14/2006 - Change New to an Interop call.  For some
                '                   reason multithreading makes the New allocations
                '                   of the byte arrays get corrupted.
                '***************************************************************
                Dim size As Integer
                Dim ptr As IntPtr
                Dim retValue As QDBIStruct
                Try
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The one-byte ANSI conversion here is what lets a string from AsString come
                    ' back with the same field offsets.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    retValue = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr,
                                                                                           [GetType]()), 
                                     QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    FromString = retValue

                Catch exc As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
                Return FromString

            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                '***************************************************************
                'Purpose: Given a byte array, convert the bytes to characters
                '            and get a string returned to the caller
                'Parms:
                '   byteArray() - Array of bytes to convert to a string.
                'Returns: Byte array converted to a string
                'Comments:
                'History: 8/27/93

                '***************************************************************

                Try
                    Dim ndx As Byte
                    Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A missing buffer yields blanks that are the width of sQDBIInt, which is
                        ' 243 characters if that is this layout.
                        ByteArrayToString = New String(Space(1), size)
                    Else
                        Dim result As New Text.StringBuilder
                        For Each ndx In byteArray
                            result.Append(Chr(ndx))

                        Next ndx
                        Return result.ToString

                    End If


                Catch exc As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try

            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '***************************************************************
                'Purpose: Convert the given String to byte array

                '
                'Parms:
                '  str - String to convert to byte array
                'Returns: Byte array containing the data from the string
                '***************************************************************

                Try
                    ' Two bytes per character, so the output length is twice str.Length and does
                    ' not match the record width.
                    Dim encoding As New Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch exc As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)


                End Try
            End Function


        End Structure

    End Structure
#End Region

#End Region


End Class
