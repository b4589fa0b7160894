Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL
#If 1 = 1 Then
    ' tested OK.
    Partial Public Structure D_ACC_USER_TASK
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ' this internal struct is used for marshaling in single read ops.
            ' I keep the alignment at 1 char because MPE wasn't nice about providing a uniform pad factor
            '   when defining the D_ACC_USER_TASK masterfile layouts. We could group max 
            '   things in a fancier layout thus improving performance, but I'm not going there...

            Friend Function AsString() As String
                Try
                    ' the System.Runtime.InteropServices.Marshal.SizeOf() DOES ADD PADDING to
                    ' the size of this structure!
                    Dim sizer As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' This is the same size as sizer, so Copy fills the array exactly.
                    Dim buf() As Byte = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}   ' We are creating a byte array on the spot 
                    Dim pStruct As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sizer) '  We then allocate some memory for the use of the pointer
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pStruct, True) ' Then we marshal (put in order in the memory) the information
                        System.Runtime.InteropServices.Marshal.Copy(pStruct, buf, 0, sizer) 'And we place it into the byte array (I beleive it is faster this way)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pStruct) ' We then free up the memory
                    End Try
                    AsString = ByteArrayToString(buf) ' And Return it as a string

                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and only then is the exception
                    ' thrown. The ApplicationException carries the original message and stack
                    ' trace as text only, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sizer As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to a full record, because
                    ' PtrToStructure reads a full record from this buffer. The buffer is freed
                    ' only after PtrToStructure has copied the fields into managed arrays.
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizer)))
                    Dim o As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType)
                    ' If PtrToStructure returns Nothing, this gives a default HPStruct.
                    Dim ss As HPStruct = If((o Is Nothing), Nothing, CType(o, HPStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    Return ss

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


#Region "supporting functions"

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim sizer As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A missing array yields a blank record of sizer spaces, the size of the
                    ' shared sHPInt, so callers still get a full-length string. sizer is used only
                    ' on this path.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), sizer)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        ' Each byte becomes exactly one character, so the string length equals the
                        ' marshaled size in bytes. That lets FromString read the string back one
                        ' byte per character.
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This encodes UTF-16 at two bytes per character ("AB" gives 4 bytes), so it
                    ' is not the inverse of ByteArrayToString.
                    Dim encoding As New System.Text.UnicodeEncoding
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region


        End Structure

        ''' <summary>
        ''' Field order and SizeConst values define the record layout, so changing either shifts
        ''' every later field. The fields shown add up to 182 characters
        ''' (30+16+16+16+8+8+8+60+1+1+18), which puts TaskOption at offset 102 and Pic at offset
        ''' 164.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend UtiUserId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend UtiAppId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend UtiModId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend UtiTaskId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend TaskOption() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend Pic() As Char


            Friend Function AsString() As String
                Try
                    Dim sizer As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim buf() As Byte = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim pStruct As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sizer)
                    ' This follows the same sequence as HPStruct.AsString: marshal into unmanaged
                    ' memory, copy sizer bytes out, free the memory, then turn each byte into one
                    ' character.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pStruct, True)
                        System.Runtime.InteropServices.Marshal.Copy(pStruct, buf, 0, sizer)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pStruct)
                    End Try
                    AsString = ByteArrayToString(buf)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sizer As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to a full record, because
                    ' PtrToStructure reads a full record from this buffer. The buffer is freed
                    ' only after PtrToStructure has copied the fields into managed arrays.
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizer)))
                    Dim o As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType)
                    ' If PtrToStructure returns Nothing, this gives a default QDBIStruct whose
                    ' array fields are all Nothing.
                    Dim ss As QDBIStruct = If((o Is Nothing), Nothing, CType(o, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    Return ss

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


#Region "supporting functions"

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim sizer As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' A missing array yields a blank record of sizer spaces, the size of the
                    ' shared sQDBIInt, so callers still get a full-length string. sizer is used
                    ' only on this path.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), sizer)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        ' Each byte becomes exactly one character, so the string length equals the
                        ' marshaled size in bytes. That lets FromString read the string back one
                        ' byte per character.
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This encodes UTF-16 at two bytes per character ("AB" gives 4 bytes), so it
                    ' is not the inverse of ByteArrayToString.
                    Dim encoding As New System.Text.UnicodeEncoding
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

    End Structure
#End If


#If 1 = 1 Then
    Partial Public Structure D_APPLICATION
        Implements IMasterfileRetriever

        Public Tag As Object   ' added for application's use; never touched by the "class"
        Public ExtraData As Dictionary(Of String, Object) ' extra set of data added to the structure; never touched by the "class"
        Public IsDirty As Boolean   ' added for application's use; never touched by the "class"

        Public AppId As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Integer
        Public Desc As String
        Public Abbr As String
        ' 20 flags. The first flag is the application's appid AS BOOLEAN!
        ' This enables us to run with future "blank appids" who the docs won't ever know about yet.
        ''' <summary>
        ''' The flag array must be allocated with at least 20 elements before AsString runs. If it
        ''' is Nothing or shorter, indexing it throws, and the Catch in AsString reports and rethrows that
        ''' as an ApplicationException.
        ''' </summary>
        <ArraySize(00019)> Public MiscFlags20() As String

        ''' <summary>
        ''' The argument is ignored. A value created with the parameterless default has Nothing in
        ''' Tag, ExtraData and MiscFlags20, and only this constructor creates them.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' This dummy arg is required because .Net doesn't lend itself well (?) to 
            '   overriding the default constructor in a structure.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 19 gives 20 elements, 0 to 19, matching ArraySize(00019). Each
            ' element starts as Nothing.
            ReDim MiscFlags20(19)
        End Sub

        ' make a new one if the binary layout changes! && check the size when overriding GetSize()
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Marshal.SizeOf depends only on the type's layout, so a default instance that is never
        ''' filled in is enough for sizing.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout.
            ' Any other value, including Nothing, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_APPLICATION." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_APPLICATION." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_APPLICATION." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_APPLICATION." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End If


End Class
