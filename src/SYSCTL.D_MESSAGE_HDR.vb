' Converts a message header between its field values and a fixed-width text record in one of two
' layouts. A format name picks the layout: "QDBI" selects QDBIStruct and any other name selects
' the HPStruct declared here. AsString copies and encodes the fields into a layout buffer, which
' marshals itself to bytes and then text; FromString runs that path backwards into a new instance.
' The buffers sQDBIInt and sHPInt are shared fields, since the Shared GetSize reads them, so each
' conversion overwrites the previous one. Every failure shows a message box, then throws an
' ApplicationException.
#Region "Imports"
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
#End Region

Partial Public Class SYSCTL

#Region "Structures"

    Partial Public Structure D_MESSAGE_HDR
        Implements IMasterfileRetriever

        ' Structure attributes

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_MESSAGE_HDR
            ' Builds and returns a new header from one record string and leaves this instance's
            ' own fields untouched. The string is first parsed into the shared layout buffer, and
            ' then each fixed-width field is decoded into the new instance.
            Try
                Dim obj As D_MESSAGE_HDR
                obj = New D_MESSAGE_HDR

                ' Because of Trim and UCase, " qdbi" also selects the QDBI layout. Any other name,
                ' an empty one included, falls through to the HPStruct layout.
                Dim strDataFormatString As String = Trim(UCase(DataFormatString))
                Select Case strDataFormatString
                    Case "QDBI"
                        ' The parsed record stays in the shared sQDBIInt only until the next QDBI
                        ' FromString or AsString call replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Each raw Char array is turned into a String before decoding. The text
                        ' fields go through HPStrToVBStr, RecType and the times go through
                        ' HPUnsignedNumToVar, and the dates go through HPUnsignedNumToVBDate.
                        obj.RecType = HPUnsignedNumToVar(New String(sQDBIInt.RecType), 0)
                        obj.MsgTo = HPStrToVBStr(New String(sQDBIInt.MsgTo))
                        obj.KeyRfu = HPStrToVBStr(New String(sQDBIInt.KeyRfu))
                        obj.Sender = HPStrToVBStr(New String(sQDBIInt.Sender))
                        obj.MessageId = HPStrToVBStr(New String(sQDBIInt.MessageId))
                        obj.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' QDBI dates and times use the unsigned-number decoders, which mirror
                        ' VBDateToHPUnsignedNum and VarToHPUnsignedNum in the QDBI branch of
                        ' AsString.
                        obj.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        obj.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        obj.StartDate = HPUnsignedNumToVBDate(New String(sQDBIInt.StartDate))
                        obj.StartTime = HPUnsignedNumToVar(New String(sQDBIInt.StartTime), 0)
                        obj.EndDate = HPUnsignedNumToVBDate(New String(sQDBIInt.EndDate))
                        obj.EndTime = HPUnsignedNumToVar(New String(sQDBIInt.EndTime), 0)
                        obj.EnabledFlag = HPStrToVBStr(New String(sQDBIInt.EnabledFlag))
                        obj.ForceReadFlag = HPStrToVBStr(New String(sQDBIInt.ForceReadFlag))
                        obj.UrgentFlag = HPStrToVBStr(New String(sQDBIInt.UrgentFlag))
                        obj.ReadByUserFlag = HPStrToVBStr(New String(sQDBIInt.ReadByUserFlag))
                        obj.Flags16 = HPStrToVBStr(New String(sQDBIInt.Flags16))
                        obj.Subject = HPStrToVBStr(New String(sQDBIInt.Subject))

                    Case Else
                        ' The record is parsed into the shared sHPInt, so it is read with the
                        ' HPStruct field widths.
                        sHPInt = sHPInt.FromString(str)

                        obj.RecType = HPUnsignedNumToVar(New String(sHPInt.RecType), 0)
                        obj.MsgTo = HPStrToVBStr(New String(sHPInt.MsgTo))
                        obj.KeyRfu = HPStrToVBStr(New String(sHPInt.KeyRfu))
                        obj.Sender = HPStrToVBStr(New String(sHPInt.Sender))
                        obj.MessageId = HPStrToVBStr(New String(sHPInt.MessageId))
                        obj.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        ' The date and time fields here go through the COMP decoders, which mirror
                        ' VBDateToCOMP and VarToCOMP in the Else branch of AsString.
                        obj.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        obj.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                        obj.StartDate = COMPToVBDate(New String(sHPInt.StartDate))
                        obj.StartTime = COMPToVar(New String(sHPInt.StartTime), 0)
                        obj.EndDate = COMPToVBDate(New String(sHPInt.EndDate))
                        obj.EndTime = COMPToVar(New String(sHPInt.EndTime), 0)
                        obj.EnabledFlag = HPStrToVBStr(New String(sHPInt.EnabledFlag))
                        obj.ForceReadFlag = HPStrToVBStr(New String(sHPInt.ForceReadFlag))
                        obj.UrgentFlag = HPStrToVBStr(New String(sHPInt.UrgentFlag))
                        obj.ReadByUserFlag = HPStrToVBStr(New String(sHPInt.ReadByUserFlag))
                        obj.Flags16 = HPStrToVBStr(New String(sHPInt.Flags16))
                        obj.Subject = HPStrToVBStr(New String(sHPInt.Subject))

                End Select
                ' The structure is returned by value, so the caller holds its own copy, apart from
                ' both the shared buffer and this instance.
                Return obj

            Catch ex As Exception
                ' A message box with the error text and stack trace appears before the exception
                ' reaches the caller, so a failed conversion waits for a user to close it.
                MsgBox("Error in Public FromString.  Class>SYSCTL" &
                            " and structure>D_MESSAGE_HDR.  message>" &
                            ex.Message.ToString &
                            "<stacktrace>" &
                            ex.StackTrace.ToString)

                ' The new exception carries the original message and stack trace only as text; the
                ' original exception is not attached as its inner exception.
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL" &
                            " and structure>D_MESSAGE_HDR.  message>" &
                            ex.Message.ToString &
                            "<stacktrace>" &
                            ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' The text comes from this instance's fields through AsString, using the same format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, _
                                       ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString

            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' The result is a new header built by FromString and returned through the interface; this
        ''' instance keeps its own field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, _
                                       ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct

            ''' <summary>
            ''' The widths add up to 188 characters in declaration order, and that order sets each
            ''' field's position. For example, Sender begins after RecType (2), MsgTo (30) and
            ''' KeyRfu (8), at character 40. Changing a width or the order shifts every later field
            ''' and changes GetSize.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RecType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend MsgTo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend KeyRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Sender() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
            Friend MessageId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            ''' <summary>
            ''' The three dates and three times take 4 characters each, 24 in all, between AuditId
            ''' and the flags.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend StartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend StartTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EndTime() As Char
            ''' <summary>
            ''' The four flags that follow are one character each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend ForceReadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend UrgentFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend ReadByUserFlag() As Char
            ''' <summary>
            ''' This field is 18 characters wide in this layout, and the Else branch of AsString
            ''' pads it to 18 to match.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
            Friend Flags16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Subject() As Char

            ''' <summary>
            ''' Marshals this layout into unmanaged memory, copies that memory into a byte array of
            ''' the same length and turns the bytes into the record text. The length is
            ''' Marshal.SizeOf(Me), the same value GetSize returns for any format name other than
            ''' QDBI.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objSize As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' The unmanaged block is released in the Finally, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(objSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, objSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns the marshalled byte image into the string that
                    ' callers store or pass back to FromString.
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    ' The "Internal" label tells this failure apart from one raised in the public
                    ' AsString.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Returns the marshalled size of the layout the format name selects, using the same name
        ''' rule as FromString and AsString. It is Shared, so it can be called without an instance.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The format name is trimmed and upper-cased here before it is compared.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The size depends only on the QDBIStruct type, never on what the shared
                        ' buffer currently holds.
                        GetSize = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    Catch ex As Exception
                        ' Each layout has its own label, GetSizeQDBI or GetSizeMPE, which shows in
                        ' the message which branch failed.
                        MsgBox("Error in GetSizeQDBI.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)

                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' For every name except QDBI this returns the size of HPStruct, whose
                        ' fields declare 188 characters.
                        GetSize = Marshal.SizeOf(Of HPStruct)(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)

                        Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)
                    End Try

            End Select

        End Function


        ''' <summary>
        ''' Copies every field of this instance into the shared buffer for the chosen layout and
        ''' then serializes that buffer. The buffer keeps whatever the last call left in it, so each
        ''' field must be assigned before the buffer's AsString runs. In the HPStruct branch, all 18
        ''' layout fields are assigned.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim strDataFormatString As String
            strDataFormatString = Trim(UCase(DataFormatString))
            Select Case strDataFormatString
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' RecType is encoded at width 2, the same width HPStruct gives it.
                            .RecType = VarToHPUnsignedNum(RecType, 2)

                            ' A text field that is Nothing becomes blanks of the full width. A
                            ' shorter value is padded on the right, so "ADMIN" becomes "ADMIN"
                            ' plus 25 spaces. PadRight never shortens, so a longer value reaches
                            ' VBStrToHPStr at its full length.
                            If MsgTo IsNot Nothing Then
                                .MsgTo = VBStrToHPStr(MsgTo.PadRight(30), 30)
                            Else
                                .MsgTo = VBStrToHPStr(Space(30), 30)
                            End If

                            If KeyRfu IsNot Nothing Then
                                .KeyRfu = VBStrToHPStr(KeyRfu.PadRight(8), 8)
                            Else
                                .KeyRfu = VBStrToHPStr(Space(8), 8)
                            End If

                            If Sender IsNot Nothing Then
                                .Sender = VBStrToHPStr(Sender.PadRight(30), 30)
                            Else
                                .Sender = VBStrToHPStr(Space(30), 30)
                            End If

                            If MessageId IsNot Nothing Then
                                .MessageId = VBStrToHPStr(MessageId.PadRight(18), 18)
                            Else
                                .MessageId = VBStrToHPStr(Space(18), 18)
                            End If

                            If AuditId IsNot Nothing Then
                                ' AuditId is padded to 8 characters in this layout, while the
                                ' HPStruct branch uses 4.
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If

                            ' Dates and times are written as unsigned numbers here, with the times
                            ' at width 8. FromString reads them back with HPUnsignedNumToVBDate
                            ' and HPUnsignedNumToVar.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8)
                            .StartDate = VBDateToHPUnsignedNum(StartDate)
                            .StartTime = VarToHPUnsignedNum(StartTime, 8)
                            .EndDate = VBDateToHPUnsignedNum(EndDate)
                            .EndTime = VarToHPUnsignedNum(EndTime, 8)


                            ' Each flag is one character: "Y" stays "Y", while an empty or Nothing
                            ' flag becomes a single space.
                            If EnabledFlag IsNot Nothing Then
                                .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                            Else
                                .EnabledFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If ForceReadFlag IsNot Nothing Then
                                .ForceReadFlag = VBStrToHPStr(ForceReadFlag.PadRight(1), 1)
                            Else
                                .ForceReadFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If UrgentFlag IsNot Nothing Then
                                .UrgentFlag = VBStrToHPStr(UrgentFlag.PadRight(1), 1)
                            Else
                                .UrgentFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If ReadByUserFlag IsNot Nothing Then
                                .ReadByUserFlag = VBStrToHPStr(ReadByUserFlag.PadRight(1), 1)
                            Else
                                .ReadByUserFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If Flags16 IsNot Nothing Then
                                ' Flags16 is padded to 16 characters in this layout but to 18 in
                                ' the HPStruct branch.
                                .Flags16 = VBStrToHPStr(Flags16.PadRight(16), 16)
                            Else
                                .Flags16 = VBStrToHPStr(Space(16), 16)
                            End If

                            If Subject IsNot Nothing Then
                                .Subject = VBStrToHPStr(Subject.PadRight(50), 50)
                            Else
                                .Subject = VBStrToHPStr(Space(50), 50)
                            End If
                        End With
                        ' The record text comes from QDBIStruct's own AsString, and
                        ' GetSize("QDBI") reports the size of that same type.
                        AsString = sQDBIInt.AsString
                    Catch ex As Exception
                        ' Each layout has its own Try, but both report under the same "public
                        ' AsString" label.
                        MsgBox("Error in public AsString.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
            ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)

                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
            ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)
                    End Try
                ' Any format name other than QDBI, an empty one included, serializes through
                ' HPStruct.
                Case Else
                    Try
                        With sHPInt
                            .RecType = VarToHPUnsignedNum(RecType, 2)

                            If MsgTo IsNot Nothing Then
                                .MsgTo = VBStrToHPStr(MsgTo.PadRight(30), 30)
                            Else
                                .MsgTo = VBStrToHPStr(Space(30), 30)
                            End If

                            If KeyRfu IsNot Nothing Then
                                .KeyRfu = VBStrToHPStr(KeyRfu.PadRight(8), 8)
                            Else
                                .KeyRfu = VBStrToHPStr(Space(8), 8)
                            End If

                            If Sender IsNot Nothing Then
                                .Sender = VBStrToHPStr(Sender.PadRight(30), 30)
                            Else
                                .Sender = VBStrToHPStr(Space(30), 30)
                            End If

                            If MessageId IsNot Nothing Then
                                .MessageId = VBStrToHPStr(MessageId.PadRight(18), 18)
                            Else
                                .MessageId = VBStrToHPStr(Space(18), 18)
                            End If

                            If AuditId IsNot Nothing Then
                                ' AuditId is padded to 4 characters here, matching the HPStruct
                                ' AuditId width.
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If

                            ' Dates and times are encoded with the COMP routines, and FromString's
                            ' Else branch reverses them with COMPToVBDate and COMPToVar.
                            .AuditDate = VBDateToCOMP(AuditDate)
                            .AuditTime = VarToCOMP(AuditTime, 8)
                            .StartDate = VBDateToCOMP(StartDate)
                            .StartTime = VarToCOMP(StartTime, 8)
                            .EndDate = VBDateToCOMP(EndDate)
                            .EndTime = VarToCOMP(EndTime, 8)


                            If EnabledFlag IsNot Nothing Then
                                .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                            Else
                                .EnabledFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If ForceReadFlag IsNot Nothing Then
                                .ForceReadFlag = VBStrToHPStr(ForceReadFlag.PadRight(1), 1)
                            Else
                                .ForceReadFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If UrgentFlag IsNot Nothing Then
                                .UrgentFlag = VBStrToHPStr(UrgentFlag.PadRight(1), 1)
                            Else
                                .UrgentFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If ReadByUserFlag IsNot Nothing Then
                                .ReadByUserFlag = VBStrToHPStr(ReadByUserFlag.PadRight(1), 1)
                            Else
                                .ReadByUserFlag = VBStrToHPStr(Space(1), 1)
                            End If

                            If Flags16 IsNot Nothing Then
                                ' The width of 18 matches the HPStruct Flags16 declaration.
                                .Flags16 = VBStrToHPStr(Flags16.PadRight(18), 18)
                            Else
                                .Flags16 = VBStrToHPStr(Space(18), 18)
                            End If

                            If Subject IsNot Nothing Then
                                ' Subject is the last field and fills characters 138 through 187
                                ' of the 188-character layout.
                                .Subject = VBStrToHPStr(Subject.PadRight(50), 50)
                            Else
                                .Subject = VBStrToHPStr(Space(50), 50)
                            End If
                        End With
                        ' The text is as long as HPStruct marshals to. To read it back, pass it to
                        ' FromString with a format name other than QDBI.
                        AsString = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)

                        ' As in the other branch, only the text of the original error travels with
                        ' the ApplicationException.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL" &
                                " and structure>D_MESSAGE_HDR.  message>" &
                                ex.Message.ToString &
                                "<stacktrace>" &
                                ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

    End Structure


#End Region


End Class
