' Converts a password-log record between its public fields and a fixed-width string in one of two
' layouts, chosen by a format name: "QDBI" (trimmed, any case) picks the QDBI layout and any other
' name picks the HP layout. AsString copies each field into a shared scratch layout value, padding
' strings with spaces and encoding dates and times through QSSHPNET, then marshals that value to
' bytes and turns each byte into one char. FromString runs the reverse and fills a fresh record.
' ObjectToString and StringToObject forward to these two. The scratch values sHPInt and sQDBIInt
' are Shared, so every conversion overwrites the same storage that GetSize measures, and each
' method reports a failure in a message box before rethrowing it as an ApplicationException.
Option Explicit On
Option Strict Off

#Region "Imports statements"

Imports LorroZo.TELTANORNetBase

#End Region

#Region "Comment block"

#End Region

Partial Public Class SYSCTL
    Partial Public Structure D_OP_PROFILE_PRM
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per char, so "AB" gives four bytes; a
            ''' Nothing argument makes GetBytes throw, and that is reported and rethrown like any
            ''' other failure.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch e As Exception
                    ' The message box is shown before the throw, so the user sees the text even
                    ' when a caller catches the exception; the original exception is not attached
                    ' as InnerException, only its message and stack trace are copied into the new
                    ' message.
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
#Region "D_PASSWORD_LOG"

    Partial Public Structure D_PASSWORD_LOG
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Shared scratch value for the HP layout: AsString fills it field by field and FromString
        ''' replaces it, so it holds whichever record was converted last; GetSize only measures it.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Same role for the QDBI layout, shared by every D_PASSWORD_LOG value.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct
#Region "Declare variables and constants used in the structure"
        ''' <summary>
        ''' Tag and ExtraData are never serialized; FromString gives each new record a fresh Object
        ''' and an empty Dictionary instead of copying them from anywhere.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No conversion in this structure sets or clears this flag.
        ''' </summary>
        Public IsDirty As Boolean
        Public UserId As String
        Public UsUserUser As String
        Public UsUserAcct As String
        Public AuditId As String
        Public AuditDate As Date
        ''' <summary>
        ''' Kept as an Integer here and written into a 4-char HP field or a QDBI numeric field;
        ''' FromString reads it back with CInt.
        ''' </summary>
        Public AuditTime As Integer
        Public DateChanged As Date
        Public TimeChanged As Integer
        Public Password As String
        Public Salt As String
        Public Key1 As String
        Public Key2 As String
        ''' <summary>
        ''' Only the HP layout carries Rfu: a QDBI AsString ignores it and a QDBI FromString leaves
        ''' it Nothing.
        ''' </summary>
        Public Rfu As String
#End Region

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this overload exists to run the
        ''' initialisers; dummy is not read, and a record made with New D_PASSWORD_LOG() keeps Tag
        ''' and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub
#Region "GetSize"
        ''' <summary>
        ''' Returns the marshaled byte size of the chosen layout; SizeOf depends only on the layout
        ''' type, so the current contents of the shared scratch value do not change the result.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, this comparison is trimmed and upper-cased, so
            ' " qdbi" also selects the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region

        ''' <summary>
        ''' Both branches write this record's fields into the shared scratch value of the chosen
        ''' layout and then return that value's own AsString, so the result length is fixed by the
        ''' layout, not by the field values.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sTmp As String = Trim(UCase(DataFormatString))
            If sTmp = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A Nothing field is written as its full width of spaces, the same as a
                        ' blank value, so the encoded string cannot tell Nothing from empty.
                        ' PadRight only lengthens: "JSMITH" becomes "JSMITH" plus 24 spaces, while
                        ' a value over 30 chars reaches VBStrToHPStr unchanged with 30 as the
                        ' width.
                        If Not UserId Is Nothing Then
                            .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                        Else
                            .UserId = QSSHPNET.VBStrToHPStr(StrDup(30, " "c), 30)
                        End If
                        If Not UsUserUser Is Nothing Then
                            .UsUserUser = QSSHPNET.VBStrToHPStr(UsUserUser.PadRight(16), 16)
                        Else
                            .UsUserUser = QSSHPNET.VBStrToHPStr(StrDup(16, " "c), 16)
                        End If
                        If Not UsUserAcct Is Nothing Then
                            .UsUserAcct = QSSHPNET.VBStrToHPStr(UsUserAcct.PadRight(16), 16)
                        Else
                            .UsUserAcct = QSSHPNET.VBStrToHPStr(StrDup(16, " "c), 16)
                        End If
                        If Not AuditId Is Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(StrDup(8, " "c), 8)
                        End If
                        ' This layout uses QSSHPNET's unsigned-number encoders for dates and
                        ' times, whereas the HP branch uses the COMP encoders; FromString must
                        ' decode each layout with the matching pair.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                        .TimeChanged = QSSHPNET.VarToHPUnsignedNum(TimeChanged, 8, 0)
                        If Not Password Is Nothing Then
                            .Password = QSSHPNET.VBStrToHPStr(Password.PadRight(60), 60)
                        Else
                            .Password = QSSHPNET.VBStrToHPStr(StrDup(60, " "c), 60)
                        End If
                        If Not Salt Is Nothing Then
                            .Salt = QSSHPNET.VBStrToHPStr(Salt.PadRight(16), 16)
                        Else
                            .Salt = QSSHPNET.VBStrToHPStr(StrDup(16, " "c), 16)
                        End If
                        If Not Key1 Is Nothing Then
                            .Key1 = QSSHPNET.VBStrToHPStr(Key1.PadRight(16), 16)
                        Else
                            .Key1 = QSSHPNET.VBStrToHPStr(StrDup(16, " "c), 16)
                        End If
                        If Not Key2 Is Nothing Then
                            .Key2 = QSSHPNET.VBStrToHPStr(Key2.PadRight(16), 16)
                        Else
                            .Key2 = QSSHPNET.VBStrToHPStr(StrDup(16, " "c), 16)
                        End If
                        ' Inside the With block sQDBIInt is the Shared field itself, not a copy,
                        ' so the assignments above are exactly what this call serializes.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Apart from UserId, every HP string width is half its QDBI width: 8 instead
                    ' of 16 for the user, account, salt and keys, 4 instead of 8 for AuditId, and
                    ' 30 instead of 60 for Password.
                    With sHPInt
                        If Not UserId Is Nothing Then
                            .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                        Else
                            .UserId = QSSHPNET.VBStrToHPStr(StrDup(30, " "c), 30)
                        End If
                        If Not UsUserUser Is Nothing Then
                            .UsUserUser = QSSHPNET.VBStrToHPStr(UsUserUser.PadRight(8), 8)
                        Else
                            .UsUserUser = QSSHPNET.VBStrToHPStr(StrDup(8, " "c), 8)
                        End If
                        If Not UsUserAcct Is Nothing Then
                            .UsUserAcct = QSSHPNET.VBStrToHPStr(UsUserAcct.PadRight(8), 8)
                        Else
                            .UsUserAcct = QSSHPNET.VBStrToHPStr(StrDup(8, " "c), 8)
                        End If
                        If Not AuditId Is Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(StrDup(4, " "c), 4)
                        End If
                        ' The COMP encoders fill the 4-char date and time fields of HPStruct; the
                        ' time values get the same 8 and 0 arguments as in the QDBI branch.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        .DateChanged = QSSHPNET.VBDateToCOMP(DateChanged)
                        .TimeChanged = QSSHPNET.VarToCOMP(TimeChanged, 8, 0)
                        If Not Password Is Nothing Then
                            .Password = QSSHPNET.VBStrToHPStr(Password.PadRight(30), 30)
                        Else
                            .Password = QSSHPNET.VBStrToHPStr(StrDup(30, " "c), 30)
                        End If
                        If Not Salt Is Nothing Then
                            .Salt = QSSHPNET.VBStrToHPStr(Salt.PadRight(8), 8)
                        Else
                            .Salt = QSSHPNET.VBStrToHPStr(StrDup(8, " "c), 8)
                        End If
                        If Not Key1 Is Nothing Then
                            .Key1 = QSSHPNET.VBStrToHPStr(Key1.PadRight(8), 8)
                        Else
                            .Key1 = QSSHPNET.VBStrToHPStr(StrDup(8, " "c), 8)
                        End If
                        If Not Key2 Is Nothing Then
                            .Key2 = QSSHPNET.VBStrToHPStr(Key2.PadRight(8), 8)
                        Else
                            .Key2 = QSSHPNET.VBStrToHPStr(StrDup(8, " "c), 8)
                        End If
                        ' Rfu is written only in this branch, so the HP string is the one place
                        ' its value is kept.
                        If Not Rfu Is Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(50), 50)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(StrDup(50, " "c), 50)
                        End If
                        ' All thirteen HPStruct fields have been assigned above before the value
                        ' is marshaled.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Decodes str into a new record and neither reads nor changes the fields of the instance
        ''' it is called on; only the shared scratch value of the chosen layout is overwritten.
        ''' Fields absent from the layout keep their defaults, for example Rfu stays Nothing after a
        ''' QDBI read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PASSWORD_LOG
            Try
                ' Passing Nothing selects the one-parameter constructor, so Tag and ExtraData are
                ' created for the result.
                Dim retVal As New D_PASSWORD_LOG(Nothing)
                Dim sTmp As String = Trim(UCase(DataFormatString))
                If sTmp = "QDBI" Then
                    ' The parsed layout replaces the shared field, and the fields below are read
                    ' back from it in the same order AsString wrote them.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With retVal
                        .UserId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UserId))
                        .UsUserUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UsUserUser))
                        .UsUserAcct = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UsUserAcct))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' CInt fails on a decoded value outside the Integer range, and that
                        ' failure is reported and rethrown by the handler below.
                        .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        .DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChanged))
                        .TimeChanged = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeChanged), 0))
                        .Password = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Password))
                        .Salt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Salt))
                        .Key1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Key1))
                        .Key2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Key2))
                    End With
                Else
                    ' Mirrors the HP branch of AsString, using the COMP decoders for dates and
                    ' times and also restoring Rfu.
                    sHPInt = sHPInt.FromString(str)
                    With retVal
                        .UserId = QSSHPNET.HPStrToVBStr(New String(sHPInt.UserId))
                        .UsUserUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.UsUserUser))
                        .UsUserAcct = QSSHPNET.HPStrToVBStr(New String(sHPInt.UsUserAcct))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        .DateChanged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChanged))
                        .TimeChanged = CInt(QSSHPNET.COMPToVar(New String(sHPInt.TimeChanged), 0))
                        .Password = QSSHPNET.HPStrToVBStr(New String(sHPInt.Password))
                        .Salt = QSSHPNET.HPStrToVBStr(New String(sHPInt.Salt))
                        .Key1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Key1))
                        .Key2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Key2))
                        .Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                    End With
                End If
                Return retVal
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not read; the value this method is called on is serialized with the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly decoded record boxed as the interface, so it is independent of the
        ''' instance this is called on.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function

        ''' <summary>
        ''' Fixed HP layout: each field is a char array marshaled inline at its SizeConst width in
        ''' declaration order, and the widths add up to 170 chars (30+8+8+4+4+4+4+4+30+8+8+8+50).
        ''' </summary>
        Private Structure HPStruct
            ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend UsUserUser() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend UsUserAcct() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChanged() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeChanged() As Char
            ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Password() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Salt() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Key1() As Char
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Key2() As Char
            ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu() As Char

            Friend Function AsString() As String
                Try
                    ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB array bounds are upper bounds, so size - 1 gives exactly size bytes, for
                    ' example indices 0 to 169 for 170 bytes, matching the count Copy moves below.
                    Dim bufferToRet(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bufferToRet, 0, size)
                    Finally
                        ' FreeHGlobal sits in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bufferToRet)
                    ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
                Catch e As Exception
                    ' A failure here is shown once by this handler and again by the public
                    ' AsString, which catches the rethrown ApplicationException and wraps it a
                    ' second time.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to a full HP record. PtrToStructure reads
            ''' the whole structure size from the ANSI copy of str.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' size is the marshaled layout length, e.g. 170, so a 100-char str is padded
                    ' with 70 spaces before the ANSI copy is made.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim localObj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.[GetType]())
                    ' If PtrToStructure yields Nothing, a default HPStruct whose arrays are
                    ' Nothing is returned instead of failing on the cast.
                    Dim retStruct As HPStruct = If(localObj Is Nothing, New HPStruct(), DirectCast(localObj, HPStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retStruct
                    ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte b to Chr(b), so the result has exactly one char per byte; bytes 0 to
            ''' 127 give the matching ASCII char and higher bytes go through the current ANSI code
            ''' page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
                    Dim len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a string of spaces as long as the HP layout, 170 for
                    ' the widths above, rather than an empty string.
                    If byteArray Is Nothing Then
                        Return New [String](CChar(StrDup(1, " "c)), len)
                    End If

                    Dim builder As New System.Text.StringBuilder
                    For Each obj As Byte In byteArray
                        builder.Append(Chr(obj))
                    Next

                    Return builder.ToString
                    ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ' Encoding is changed for Arabic language support 5.9.2011 9:00PM
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' GetBytes writes no byte-order mark, so the result is exactly twice
                    ' str.Length bytes long.
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ' Encoding is changed for Arabic language support 5.9.2011 9:00PM

        End Structure
    End Structure
#End Region

End Class

#Region "Revision History"
#End Region
