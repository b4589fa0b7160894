Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Databases.SecurityCodes

Partial Public Class SYSCTL

#Region " D_TASK - structure"

    Partial Public Structure D_TASK

#Region " HPStructure "

        ''' <summary>
        ''' Fixed-width layout for the HP form of the task record. Fields marshal in declared order,
        ''' one byte per Char under the default ANSI character set, so offsets depend on this order.
        ''' The SizeConst values sum to 306, which is the record length.
        ''' </summary>
        Private Structure HPStruct

#Enable Warning IDE1006 ' Naming Styles

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiAppId() As Char '13,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiModId() As Char '14,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiTaskId() As Char '15,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend AppId() As Char '13,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiAppId() As Char '13,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiModId() As Char '14,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char '4,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char '11,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Abbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend TaskOption() As Char '11,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Pic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50() As Char

#Enable Warning IDE1006 ' Naming Styles

            ''' <summary>
            ''' This will return this structure in a string format that was constructed to be used in applications such as HP3000.  Hense, the HP.
            ''' </summary>
            ''' <returns>A string that represents the structure of variables.</returns>
            Friend Function AsString() As String
                ' The steps are allocate, marshal, copy and free, in that order; the byte array
                ' must be filled before FreeHGlobal releases the buffer.
                Try

                    ' Each Char array must hold exactly its SizeConst elements for StructureToPtr
                    ' to write a fixed-width record. With the HP layout this comes to 306 bytes.
                    Dim size As Integer = Marshal.SizeOf(Me) '  get size of structure
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte    ' allocate byte array to hold structure data
                    ' allocate unmanaged memory to hold structure data
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' copy structure to unmanaged memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy from unmanaged memory to byte array
                        Marshal.Copy(ptr, a, 0, size)
                        ' free unmanaged memory allocated above
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' convert byte array to string
                    Return ByteArrayToString(a)

                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in Internal AsString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Only the text of the original message and stack trace is kept, not the
                    ' exception itself, so callers must catch ApplicationException. The message
                    ' box appears before the throw and blocks until it is closed.
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Will create this structure from a string value
            ''' </summary>
            ''' <param name="str">A specially constructed string that is formatted as this structure expects</param>
            ''' <returns>This structure</returns>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' The string holds the fields in order; a shorter one is first padded with
                ' spaces to SizeOf(Me) characters. PtrToStructure reads that many bytes from the
                ' ANSI copy no matter how long the string is.
                Try
                    ' Get the size of the corresponding Io structure
                    Dim mySize As Integer = Marshal.SizeOf(Me)

                    ' HP passed it as a file so it's all characters
                    ' some structures were defined as bytes instead of char
                    ' allocate unmanaged memory to hold byte array
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))

                    ' Copy the unmanaged memory to the HPIntrinsic Structure
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' A Nothing string gives a zero pointer and no object, so the result is a
                    ' default structure whose Char arrays are all Nothing.
                    Dim ret As HPStruct = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))

                    ' free unmanaged memory allocated above
                    Marshal.FreeHGlobal(ptr)

                    ' PtrToStructure builds its own arrays, so freeing the buffer first leaves the
                    ' returned structure intact.
                    Return ret
                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in Internal FromString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Will un-marshall this class based upon a byte array.
            ''' </summary>
            ''' <param name="byteArray">A byte array</param>
            ''' <returns>A string that represents a byte array of values.</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This is only used to build a blank record of full length when no bytes are
                    ' given: 306 spaces for the HP layout.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)
                    Dim r As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the string length equals the
                        ' byte count. Bytes above 127 pass through Chr and so through the ANSI
                        ' code page.
                        r.Append(Chr(b))
                    Next
                    Return r.ToString

                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in ByteArrayToString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Will convert a string to a byte array
            ''' </summary>
            ''' <param name="str">The string to convert to a byte array.</param>
            ''' <returns>A byte array</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This gives UTF-16, two bytes per character, so a 306-character record
                    ' becomes 612 bytes. It does not match the one-byte-per-character form that
                    ' AsString produces and FromString reads.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in StringToByteArray.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

#Region " QDBIStructure "

        ''' <summary>
        ''' Fixed-width layout for the QDBI form of the task record. The audit fields are 8 wide
        ''' here and 4 in the HP layout, and there are no application or menu fields, so the
        ''' SizeConst values sum to 220. Changing any SizeConst or the field order moves every later
        ''' field.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiAppId() As Char  '13,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiModId() As Char '14,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend TiTaskId() As Char '15,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char '11,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Abbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend TaskOption() As Char '11,
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Filler() As Char

#Enable Warning IDE1006 ' Naming Styles

            ''' <summary>
            ''' This will return this structure in a string format that was constructed to be used in applications such as HP3000.  Hense, the HP.
            ''' </summary>
            ''' <returns>A string that represents the structure of variables.</returns>
            Friend Function AsString() As String
                ' The same sequence as the HP layout: allocate, marshal, copy, then free. With
                ' every array at full length this yields 220 bytes.
                Try

                    Dim size As Integer = Marshal.SizeOf(Me) '  get size of structure
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte    ' allocate byte array to hold structure data
                    ' allocate unmanaged memory to hold structure data
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' copy structure to unmanaged memory
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy from unmanaged memory to byte array
                        Marshal.Copy(ptr, a, 0, size)
                        ' free unmanaged memory allocated above
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' convert byte array to string
                    Return ByteArrayToString(a)

                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in Internal AsString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Will create this structure from a string value
            ''' </summary>
            ''' <param name="str">A specially constructed string that is formatted as this structure expects</param>
            ''' <returns>This structure</returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' The same rule as the HP layout: fields in order, one byte each after the ANSI
                ' conversion, and a shorter string is first padded with spaces to 220 characters.
                Try
                    ' Get the size of the corresponding Io structure
                    Dim mySize As Integer = Marshal.SizeOf(Me)

                    ' HP passed it as a file so it's all characters
                    ' some structures were defined as bytes instead of char
                    ' allocate unmanaged memory to hold byte array
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))

                    ' Copy the unmanaged memory to the HPIntrinsic Structure
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' A Nothing input gives a zero pointer, and this falls back to an empty
                    ' structure instead of failing on the cast.
                    Dim ret As QDBIStruct = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))

                    ' free unmanaged memory allocated above
                    Marshal.FreeHGlobal(ptr)

                    Return ret
                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in Internal FromString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Will un-marshall this class based upon a byte array.
            ''' </summary>
            ''' <param name="byteArray">A byte array</param>
            ''' <returns>A string that represents a byte array of values.</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This sets the length of the all-space record returned for a Nothing array:
                    ' 220 for QDBI.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)
                    Dim r As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' There is one character per byte, so the string can be passed straight
                        ' back to FromString.
                        r.Append(Chr(b))
                    Next
                    Return r.ToString

                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in ByteArrayToString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Will convert a string to a byte array
            ''' </summary>
            ''' <param name="str">The string to convert to a byte array.</param>
            ''' <returns>A byte array</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This gives UTF-16 bytes, twice the character count, so the output is not a
                    ' record image for this layout.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in StringToByteArray.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_TASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

#End Region

#Region " D_USER - structure"

    Partial Public Structure D_USER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' These are the in-memory fields of the user record. Reference fields stay Nothing unless
        ''' the String constructor runs.
        ''' </summary>
        Public Tag As [Object]
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public UserId As String
        Public UsUserUser As String
        Public UsUserAcct As String
        Public Password As String
        Public ServerId As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public EnabledFlag As String
        Public LockedFlag As String
        Public AccessFlag As String
        Public EncryptFlag As String
        Public Pic As String
        Public CtlParms As String
        Public CtlParmsRfu As String
        Public PrintDirectory As String
        Public LastPassChgDate As Date
        Public NextPassChgDate As Date
        Public LastLoginDate As Date
        Public LastLoginTime As Integer
        Public StartLoginDate As Date
        Public StartLoginTime As Integer
        Public EndLoginDate As Date
        Public EndLoginTime As Integer
        ''' <summary>
        ''' The constructor sizes each of these arrays with an upper bound of 9, which gives ten
        ''' elements indexed 0 to 9.
        ''' </summary>
        <ArraySize(9), VBFixedArray(9)> Public AllowedDi() As String
        <ArraySize(9), VBFixedArray(9)> Public AllowedYr() As String
        <ArraySize(9), VBFixedArray(9)> Public AllowedSite() As String
        Public LoginCount As Integer
        Public LoginError As Integer
        Public PasswordSalt As String
        Public PasswordKey1 As String
        Public PasswordKey2 As String
        Public EmpNo As Integer
        Public Rfu1 As String
        Public UserDescription As String
        Public Email As String
        Public JobDescription As String
        Public Phone As String

        ''' <summary>
        ''' These shared instances are only measured. Marshal.SizeOf needs an instance or type, and
        ''' default contents do not change the size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare its own parameterless constructor, so the unused argument
        ''' makes it possible to initialise the reference fields. A plain New D_USER leaves Tag,
        ''' ExtraData and the arrays as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New [Object]
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 9 in Visual Basic allocates ten elements.
            AllowedDi = New String(9) {}
            AllowedYr = New String(9) {}
            AllowedSite = New String(9) {}
        End Sub

        ''' <summary>
        ''' Return the size of the structure.
        ''' </summary>
        ''' <param name="DataFormatString">A string value that is either QDBI or any other value that represents the MPE structure.</param>
        ''' <returns>Size in bytes</returns>
        Public Shared Shadows Function GetSize(DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased first, so "qdbi" also picks the QDBI layout.
            ' Any other value, including Nothing or an empty string, returns the HP size. For
            ' example, "QDBI" gives 220 and anything else gives 306.
            Dim Size As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Size = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in GetSizeQDBI.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_USER) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The exception text names QDBI so callers can tell which layout failed to
                    ' size.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_USER) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Size = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' Fireback at programmers as per their request.
                    MsgBox("Error in GetSizeMPE.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_USER) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' This branch covers every format except QDBI, so it reports a failure as MPE.
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & NameOf(SYSCTL) & " and structure>" & NameOf(D_USER) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' The result is the marshalled byte size, which is also the number of characters
            ' expected by FromString and produced by AsString.
            Return Size
        End Function

    End Structure

#End Region

End Class
