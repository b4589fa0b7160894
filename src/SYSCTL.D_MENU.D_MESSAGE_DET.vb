' Converts fixed-width text records to and from D_MENU values in two layouts: QDBI, and MPE, which
' any other format string selects. D_MENU.FromString parses str into a private marshalling
' structure held in a shared field, then copies each field through the base library's converters
' into a new D_MENU. StringToObject and ObjectToString expose this conversion through
' IMasterfileRetriever. Each private structure moves through unmanaged memory: FromString reads
' ANSI bytes into fixed-width char arrays, and AsString writes them back out one char per byte.
' D_MESSAGE_DET holds message fields, and its GetSize reports the record length for a format; most
' methods show errors in a message box and then rethrow them.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class SYSCTL

    Partial Structure D_MENU
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new D_MENU and leaves the current instance's own fields untouched, although
        ''' the shared parse structure is overwritten on each call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_MENU
            Try
                ' Fields that the chosen branch does not assign keep whatever New D_MENU(Nothing)
                ' gives them: Pic in the QDBI branch and Filler in the MPE branch.
                Dim retval As New D_MENU(Nothing)
                ' Case and surrounding spaces are ignored, so "qdbi " selects QDBI. An empty or
                ' unknown format string falls through to the MPE layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in the shared sQDBIInt before its fields are
                        ' read, so that field always holds the last QDBI record parsed by any
                        ' D_MENU.
                        sQDBIInt = sQDBIInt.FromString(str)

                        retval.UserId = HPStrToVBStr(sQDBIInt.UserId)
                        retval.GroupId = HPStrToVBStr(sQDBIInt.GroupId)
                        ' The QDBI record carries a single user and group, so
                        ' UserGroupUser/UgmUser and UserGroupGroup/UgmGroup are copies of UserId
                        ' and GroupId rather than separate fields.
                        retval.UserGroupUser = HPStrToVBStr(sQDBIInt.UserId)
                        retval.UserGroupGroup = HPStrToVBStr(sQDBIInt.GroupId)
                        retval.UgmUser = HPStrToVBStr(sQDBIInt.UserId)
                        retval.UgmGroup = HPStrToVBStr(sQDBIInt.GroupId)
                        ' UgmMenuId and MenuId both come from the one QDBI MenuId field.
                        retval.UgmMenuId = HPStrToVBStr(sQDBIInt.MenuId)
                        retval.MenuId = HPStrToVBStr(sQDBIInt.MenuId)
                        retval.Desc = HPStrToVBStr(sQDBIInt.Desc)
                        retval.AbbrDesc = HPStrToVBStr(sQDBIInt.AbbrDesc)
                        retval.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ' The QDBI audit date, time and Seq are 8-character fields that go through
                        ' the HPUnsignedNum converters. The MPE branch instead uses the COMP
                        ' converters on 4-character fields.
                        retval.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' The CType narrowing to Integer throws when the converted value lies
                        ' outside Integer range. That exception lands in the Catch below like any
                        ' parse failure.
                        retval.AuditTime = CType(HPUnsignedNumToVar(sQDBIInt.AuditTime, 0), Integer)
                        retval.RecType = HPStrToVBStr(sQDBIInt.RecType)
                        retval.MenuType = HPStrToVBStr(sQDBIInt.MenuType)
                        retval.Level = HPStrToVBStr(sQDBIInt.Level)
                        retval.EnabledFlag = HPStrToVBStr(sQDBIInt.EnabledFlag)
                        ' Filler exists only in the QDBI layout. It occupies the 16 characters
                        ' that Pic fills in the MPE layout.
                        retval.Rfu50 = HPStrToVBStr(sQDBIInt.Rfu50)
                        retval.Seq = CType(HPUnsignedNumToVar(sQDBIInt.Seq, 0), Integer)
                        retval.Filler = HPStrToVBStr(sQDBIInt.Filler)

                    Case Else
                        'MPE

                        sHPInt = sHPInt.FromString(str)

                        ' In the MPE layout every identifier has its own field, so the UserGroup*
                        ' and Ugm* values can differ from UserId, GroupId and MenuId.
                        retval.UserId = HPStrToVBStr(sHPInt.UserId)
                        retval.GroupId = HPStrToVBStr(sHPInt.GroupId)
                        retval.UserGroupUser = HPStrToVBStr(sHPInt.UserGroupUser)
                        retval.UserGroupGroup = HPStrToVBStr(sHPInt.UserGroupGroup)
                        retval.UgmUser = HPStrToVBStr(sHPInt.UgmUser)
                        retval.UgmGroup = HPStrToVBStr(sHPInt.UgmGroup)
                        retval.UgmMenuId = HPStrToVBStr(sHPInt.UgmMenuId)
                        retval.MenuId = HPStrToVBStr(sHPInt.MenuId)
                        retval.Desc = HPStrToVBStr(sHPInt.Desc)
                        retval.AbbrDesc = HPStrToVBStr(sHPInt.AbbrDesc)
                        retval.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        ' AuditDate, AuditTime and Seq are 4-character fields here. They are
                        ' decoded with COMPToVBDate and COMPToVar rather than the unsigned-number
                        ' converters.
                        retval.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        retval.AuditTime = CType(COMPToVar(sHPInt.AuditTime, 0), Integer)
                        retval.RecType = HPStrToVBStr(sHPInt.RecType)
                        retval.MenuType = HPStrToVBStr(sHPInt.MenuType)
                        retval.Level = HPStrToVBStr(sHPInt.Level)
                        retval.EnabledFlag = HPStrToVBStr(sHPInt.EnabledFlag)
                        ' Pic is only filled from MPE records.
                        retval.Pic = HPStrToVBStr(sHPInt.Pic)
                        retval.Rfu50 = HPStrToVBStr(sHPInt.Rfu50)
                        retval.Seq = CType(COMPToVar(sHPInt.Seq, 0), Integer)

                End Select

                Return retval

            Catch ex As System.Exception
                ' The message box is shown before the rethrow, so a failing parse blocks on the
                ' dialog. The new ApplicationException carries the original message and stack
                ' trace as text, not as InnerException.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function


        ''' <summary>
        ''' The result comes from this instance's AsString for the given format; the obj argument
        ''' does not take part.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str into a new D_MENU, whose type implements IMasterfileRetriever, so it can be
        ''' returned directly.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Holds the MPE record layout. The field order here is the byte order of the record, and
        ''' the SizeConst values add up to 488 characters.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Each field is a fixed-width char array of its SizeConst length, so widening or
            ''' reordering a field shifts every later field in the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend UserId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend GroupId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend UserGroupUser As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend UserGroupGroup As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend UgmUser As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend UgmGroup As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend UgmMenuId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend MenuId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=60)> _
            Friend Desc As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend AbbrDesc As Char()
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 4 characters each here, compared with 8 in
            ''' QDBIStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RecType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend MenuType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend Level As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend EnabledFlag As Char()
            ''' <summary>
            ''' Pic sits at the same position and width, 16 characters, as Filler in QDBIStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend Pic As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend Rfu50 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Seq As Char()

            ''' <summary>
            ''' Serialises this structure by marshalling it into unmanaged memory, copying the bytes
            ''' out, and turning each byte into one character through ByteArrayToString.
            ''' </summary>
            Friend Overloads Function AsString() As String
                Try
                    Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf - 1, so the array holds exactly bufferSize bytes.
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr
                    buffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(bufferSize)
                    ' The buffer is freed after the bytes are copied out. Freeing it earlier
                    ' would leave nothing to copy. The Finally also frees it if marshalling throws.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, bufferSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    ' The result has one character per marshalled byte, so its length equals the
                    ' record size that FromString expects.
                    Return ByteArrayToString(byteArray)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' The string is converted to ANSI, and the structure is read from the start of that
            ''' buffer at its full marshalled size. str is therefore expected in this field order, and
            ''' a shorter str is first padded with spaces to one whole record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    ' bufferSize is the marshalled record length and serves as the pad width for
                    ' str.
                    Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim buffer As IntPtr
                    ' A Nothing str is passed on unpadded. A str longer than the record is copied
                    ' whole, but only its first bufferSize bytes are read. For example, a
                    ' 500-character str yields the first 488 characters as fields.
                    buffer = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bufferSize)))

                    Dim retvalAsObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType)
                    ' When PtrToStructure yields Nothing, a default HPStruct with Nothing arrays
                    ' is returned instead of failing the cast.
                    Dim retval As HPStruct = If(retvalAsObject Is Nothing, New HPStruct, CType(retvalAsObject, HPStruct))

                    ' The buffer can be freed here because PtrToStructure has already copied the
                    ' bytes into the managed retval.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)

                    Return retval
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps a byte array to a string of the same length, one Char per byte, as the inverse
            ''' of the ANSI read in FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim nSize As Integer
                    nSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' For a Nothing array it returns a string of spaces as long as the
                        ' marshalled size of the shared sHPInt.
                        Return New String(CType(Space(1), Char), nSize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            ' Chr maps bytes 0 to 127 to the same code points. Bytes above 127
                            ' depend on the ANSI code page in effect, so a round trip relies on a
                            ' matching code page.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Holds the QDBI record layout, which has no UserGroup* or Ugm* fields. Its SizeConst
        ''' values add up to 300 characters.
        ''' </summary>
        Private Structure QDBIStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend UserId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend GroupId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=48)> _
            Friend MenuId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=60)> _
            Friend Desc As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend AbbrDesc As Char()
            ''' <summary>
            ''' AuditId, AuditDate, AuditTime and Seq are 8 characters each in this layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RecType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend MenuType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend Level As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend EnabledFlag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend Filler As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend Rfu50 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend Seq As Char()

            ''' <summary>
            ''' Serialises this structure the same way as the MPE AsString, giving a string as long
            ''' as the 300-character QDBI record.
            ''' </summary>
            Friend Overloads Function AsString() As String
                Try
                    Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr
                    buffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(bufferSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, bufferSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Parses one QDBI record from the start of str into a new QDBIStruct. The instance it
            ''' is called on only supplies its type and size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim buffer As IntPtr
                    ' A Nothing str is passed on unpadded, and a longer str is read only up to the
                    ' record size.
                    buffer = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bufferSize)))

                    ' As with MPE, a shorter str is padded with spaces to the full record, because the
                    ' structure is read from the start of the ANSI buffer at its full size.
                    Dim retvalAsObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType)
                    ' A Nothing result from PtrToStructure becomes a default QDBIStruct whose
                    ' arrays are Nothing.
                    Dim retval As QDBIStruct = If(retvalAsObject Is Nothing, New QDBIStruct, CType(retvalAsObject, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)

                    Return retval

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Matches the MPE version, except that the space string returned for Nothing uses the
            ''' marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim nSize As Integer
                    nSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' CType(Space(1), Char) is a single space, repeated nSize times.
                        Return New String(CType(Space(1), Char), nSize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MENU.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


End Class

Partial Public Class SYSCTL

    Partial Structure D_MESSAGE_DET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' ExtraData and Tag are Nothing unless the value was built through New(dummy), because a
        ''' structure's default value leaves reference fields empty.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MessageIdType As String
        Public MessageIdTo As String
        Public MessageIdOdo As Integer
        Public MessageIdSpace As String
        Public Seq As Integer
        Public Message As String

        ''' <summary>
        ''' One shared instance of each layout serves every D_MESSAGE_DET. GetSize passes them to
        ''' Marshal.SizeOf, whose result depends on their type and not on their contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is ignored. A parameter is needed because a structure cannot declare
        ''' its own parameterless constructor, and this is the way to get Tag and ExtraData created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled record length for QDBI, or for the MPE layout for any other
        ''' value, which callers can use to size or split fixed-width records.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This test trims and upper-cases first, so "qdbi" or " QDBI" returns the QDBI size,
            ' and D_MENU.FromString would also accept them as QDBI.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                ' A sizing failure is shown in a message box and rethrown, with the branch named
                ' GetSizeQDBI or GetSizeMPE in the message.
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

    End Structure

End Class
