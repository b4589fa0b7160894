' Converts a message event record between its public .NET fields and a fixed-width character
' string in one of two layouts, chosen by a format name. "QDBI" selects the 90-character
' QDBIStruct layout, and any other name selects the 138-character HPStruct layout. The public
' AsString fills a shared layout instance through QSSHPNET helpers, marshals it into unmanaged
' memory, and turns each byte into one character. FromString runs the same path backwards,
' marshalling a padded ANSI string into a layout and converting each slot back into a field.
' ObjectToString and StringToObject expose both directions through IMasterfileRetriever, and
' D_MESSAGE_HDR declares the fields and constructor of a related header record.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Public Structure D_MESSAGE_EVENT
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " AsString "
        ''' <summary>
        ''' Builds the record string for the chosen layout. Each string field is right-padded with
        ''' spaces to its slot width, and Nothing becomes a blank slot, so no null array reaches the
        ''' marshaller. Every slot of the shared layout instance is overwritten before it is
        ''' marshalled, so the result depends only on this value's fields and not on an earlier
        ''' call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim tmpFmt As String

            ' Trimming and upper-casing let " qdbi " select the QDBI layout. Any other value,
            ' including an empty string or Nothing, falls through to the HP layout.
            tmpFmt = Trim(UCase(DataFormatString))
            If tmpFmt = "QDBI" Then
                'it's the QDBI version
                Try
                    With sQDBIInt
                        ' MessageId and User take the same widths, 18 and 30, in both layouts. For
                        ' example, "A1" is padded to "A1" plus 16 spaces before conversion.
                        If Not MessageId Is Nothing Then .MessageId = QSSHPNET.VBStrToHPStr(MessageId.PadRight(18), 18) Else .MessageId = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If Not User Is Nothing Then .User = QSSHPNET.VBStrToHPStr(User.PadRight(30), 30) Else .User = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' AuditId gets an 8-character slot here but only 4 in the HP branch,
                        ' matching the SizeConst of each structure's AuditId array.
                        If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' Dates and times go through the unsigned-number helpers into QDBIStruct's
                        ' 8-character slots. The HP branch uses the COMP helpers for its
                        ' 4-character slots instead.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        .EventDate = QSSHPNET.VBDateToHPUnsignedNum(EventDate)
                        .EventTime = QSSHPNET.VarToHPUnsignedNum(EventTime, 8, 0)
                        If Not EventType Is Nothing Then .EventType = QSSHPNET.VBStrToHPStr(EventType.PadRight(2), 2) Else .EventType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End With
                    ' Marshals the filled shared instance and returns one character per byte, 90
                    ' in all for this layout.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    ' The user first sees a message box with the failure text. The caller then
                    ' receives an ApplicationException whose message repeats the original message
                    ' and stack trace.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'it's default which I'll say is HP
                Try
                    With sHPInt
                        ' The HP layout carries UserId and Message as separate slots besides
                        ' MessageId and User, and ends with the 20-character Rfu slot. QDBI has
                        ' none of these three.
                        If Not MessageId Is Nothing Then .MessageId = QSSHPNET.VBStrToHPStr(MessageId.PadRight(18), 18) Else .MessageId = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If Not UserId Is Nothing Then .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30) Else .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not Message Is Nothing Then .Message = QSSHPNET.VBStrToHPStr(Message.PadRight(18), 18) Else .Message = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If Not User Is Nothing Then .User = QSSHPNET.VBStrToHPStr(User.PadRight(30), 30) Else .User = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' COMP conversions fill the 4-character date and time slots of HPStruct,
                        ' in the same field order as the QDBI branch.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        .EventDate = QSSHPNET.VBDateToCOMP(EventDate)
                        .EventTime = QSSHPNET.VarToCOMP(EventTime, 8, 0)
                        If Not EventType Is Nothing Then .EventType = QSSHPNET.VBStrToHPStr(EventType.PadRight(2), 2) Else .EventType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Rfu Is Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(20), 20) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(20), 20)
                    End With
                    ' Returns 138 characters, one per marshalled byte of HPStruct.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If


        End Function

        ''' <summary>
        ''' Parses a record string in the named layout into a new D_MESSAGE_EVENT. The fields of the
        ''' instance it is called on are not read. The shared layout instance is replaced by the
        ''' parsed one, so it holds the last parsed record afterwards.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_MESSAGE_EVENT
            Try
                ' Fields the chosen layout has no slot for, such as Rfu in the QDBI branch, keep
                ' whatever this construction gives them.
                Dim retObject As New D_MESSAGE_EVENT(Nothing)
                Dim tmpFmt As String

                ' Applies the same format rule as AsString, so a string written under a format
                ' name is read back correctly under the same name.
                tmpFmt = Trim(UCase(DataFormatString))
                If tmpFmt = "QDBI" Then
                    'it's the QDBI version
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        retObject.MessageId = QSSHPNET.HPStrToVBStr(New String(.MessageId))
                        ' QDBIStruct has no UserId or Message slot, so these two are filled from
                        ' User and MessageId. After a QDBI read, UserId equals User and Message
                        ' equals MessageId.
                        retObject.UserId = QSSHPNET.HPStrToVBStr(New String(.User))
                        retObject.Message = QSSHPNET.HPStrToVBStr(New String(.MessageId))
                        retObject.User = QSSHPNET.HPStrToVBStr(New String(.User))
                        retObject.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        ' Each char array becomes a String first, and the unsigned-number helpers
                        ' then reverse what AsString wrote for the QDBI layout.
                        retObject.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                        retObject.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0)
                        retObject.EventDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.EventDate))
                        retObject.EventTime = QSSHPNET.HPUnsignedNumToVar(New String(.EventTime), 0)
                        retObject.EventType = QSSHPNET.HPStrToVBStr(New String(.EventType))
                    End With
                Else
                    'it's default which I'll say is HP
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        retObject.MessageId = QSSHPNET.HPStrToVBStr(New String(.MessageId))
                        retObject.UserId = QSSHPNET.HPStrToVBStr(New String(.UserId))
                        retObject.Message = QSSHPNET.HPStrToVBStr(New String(.Message))
                        retObject.User = QSSHPNET.HPStrToVBStr(New String(.User))
                        retObject.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        ' The COMP helpers reverse the 4-character date and time slots written by
                        ' the HP branch of AsString.
                        retObject.AuditDate = QSSHPNET.COMPToVBDate(New String(.AuditDate))
                        retObject.AuditTime = QSSHPNET.COMPToVar(New String(.AuditTime), 0)
                        retObject.EventDate = QSSHPNET.COMPToVBDate(New String(.EventDate))
                        retObject.EventTime = QSSHPNET.COMPToVar(New String(.EventTime), 0)
                        retObject.EventType = QSSHPNET.HPStrToVBStr(New String(.EventType))
                        retObject.Rfu = QSSHPNET.HPStrToVBStr(New String(.Rfu))
                    End With
                End If

                ' The structure is returned by value, so the caller gets its own copy, independent
                ' of the shared layout instance.
                Return retObject

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function
        ''' <summary>
        ''' Fixed 138-character HP layout made of eleven char arrays marshalled in declaration
        ''' order. The field order here is the slot order in the record string, and each SizeConst
        ''' is that slot's width.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend MessageId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UserId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend Message() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend User() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EventDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EventTime() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend EventType() As Char
            ''' <summary>
            ''' Rfu fills the last 20 characters, offsets 118 to 137, after EventType at offsets 116
            ''' and 117.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend Rfu() As Char

            ''' <summary>
            ''' Serializes through unmanaged memory. The buffer is freed after Marshal.Copy has
            ''' taken the bytes, or when either marshalling call throws, so moving FreeHGlobal
            ''' earlier would copy from released memory.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim inStr As String
                    ' Both Size and the byte array length come from Marshal.SizeOf, so
                    ' Marshal.Copy fills byteArray exactly, 138 bytes for this layout.
                    Dim Size As Integer
                    Dim byteArray() As Byte
                    Dim ptr As IntPtr

                    'get the size of the structure
                    Size = Marshal.SizeOf(Me)
                    'create a byte array
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    'allocate global memory
                    ptr = Marshal.AllocHGlobal(Size)
                    'copy structure to pointer
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        'copy pointer to byte array
                        Marshal.Copy(ptr, byteArray, 0, Size)
                        'dele the global memory
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    'get the contents to return
                    inStr = ByteArrayToString(byteArray)
                    'return result
                    Return inStr
                Catch ex As Exception
                    ' A failure here first shows this message box, then a second one from the
                    ' public AsString, which wraps this exception's text again before throwing.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct read from str and leaves this instance unchanged. The public
            ''' FromString assigns the result back to the shared instance.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer
                    size = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, the same one-byte width the structure's char arrays use. Nothing is
                    ' passed on without padding.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' PtrToStructure reads Marshal.SizeOf bytes, 138 here, from a buffer that
                    ' holds only the ANSI bytes of the padded str plus a terminator. So a shorter
                    ' str is first padded with spaces to 138 characters, and characters past that
                    ' are ignored.
                    Dim rec As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)

                    ' The buffer is released only after PtrToStructure has copied its bytes into
                    ' the managed arrays of rec.
                    Marshal.FreeHGlobal(ptr)

                    Return rec

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string length equals the byte
            ''' count, 138 for a marshalled HPStruct. The size value is used only when byteArray is
            ''' Nothing, which yields 138 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer
                    Dim retStr As String

                    size = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    'Get a string with length size and filled with spaces.
                    If byteArray Is Nothing Then
                        ' CType(Space(1), Char) is a single space character, repeated size times.
                        Return New [String](CType(Space(1), Char), size)
                    End If

                    'Take the resulting byteArray and turn into a usable string.
                    Dim sB As New StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sB.Append(Chr(b))
                    Next b
                    retStr = sB.ToString
                    Return retStr

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding yields two bytes per character, so a 138-character string becomes
            ''' 276 bytes, unlike the one-byte ANSI path used by FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed 90-character QDBI layout with eight slots. It drops UserId, Message and Rfu, and
        ''' widens AuditId and the four date and time slots to 8 characters each.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend MessageId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend User() As Char               'QDBI
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EventDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EventTime() As Char
            ''' <summary>
            ''' EventType ends the record at offsets 88 and 89, after MessageId 0 to 17, User 18 to
            ''' 47 and five 8-character slots from 48 to 87.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend EventType() As Char

            ''' <summary>
            ''' Follows the same marshalling path as HPStruct.AsString and produces 90 bytes, then
            ''' 90 characters. The buffer is freed in Finally only after Marshal.Copy has taken the
            ''' bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim inStr As String
                    Dim Size As Integer
                    Dim byteArray() As Byte
                    Dim ptr As IntPtr

                    'get the size of the structure
                    Size = Marshal.SizeOf(Me)
                    'create a byte array
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    'allocate global memory
                    ptr = Marshal.AllocHGlobal(Size)
                    'copy structure to pointer
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        'copy pointer to byte array
                        Marshal.Copy(ptr, byteArray, 0, Size)
                        'dele the global memory
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    'get the contents to return
                    inStr = ByteArrayToString(byteArray)
                    'return result
                    Return inStr
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct read from str and leaves this instance unchanged. The
            ''' public FromString stores the result in the shared instance.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer
                    size = Marshal.SizeOf(Me)

                    ' The ANSI buffer holds one byte per character plus a terminator, and the
                    ' padding makes it at least as long as the 90 bytes PtrToStructure reads.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Reads 90 bytes, so a shorter str is first padded with spaces to 90
                    ' characters. Characters past that are ignored.
                    Dim rec As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)

                    Return rec

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts bytes to characters the same way as the HP version. A Nothing array yields
            ''' 90 spaces, the marshalled size of the shared QDBI instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer
                    Dim retStr As String

                    size = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    'Get a string with length size and filled with spaces.
                    If byteArray Is Nothing Then
                        Return New [String](CType(Space(1), Char), size)
                    End If

                    'Take the resulting byteArray and turn into a usable string.
                    Dim sB As New StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sB.Append(Chr(b))
                    Next b
                    retStr = sB.ToString
                    Return retStr

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces two bytes per character, so a 90-character string becomes 180 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

#Region " ObjectToString and StringToObject "
        ''' <summary>
        ''' The obj argument is not used: the structure serializes itself, so the result is this
        ''' instance's string whatever object is passed.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Boxes the parsed D_MESSAGE_EVENT as the interface. A caller must unbox it to use it as
        ''' the structure, and changes made through the box do not reach any other copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region

    End Structure

    Partial Public Structure D_MESSAGE_HDR
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' These are reference fields, so copying a D_MESSAGE_HDR value copies the references, and
        ''' the copies share one Tag object and one ExtraData dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' The remaining fields start as False, zero, Nothing or DateTime.MinValue until assigned,
        ''' because the constructor sets only Tag and ExtraData.
        ''' </summary>
        Public IsDirty As Boolean
        Public RecType As Integer
        Public MsgTo As String
        Public KeyRfu As String
        Public Sender As String
        Public MessageId As String
        Public AuditId As String
        Public AuditDate As DateTime
        ''' <summary>
        ''' Each date has a separate Integer time field, as AuditDate and AuditTime, StartDate and
        ''' StartTime, and EndDate and EndTime show.
        ''' </summary>
        Public AuditTime As Integer
        Public StartDate As DateTime
        Public StartTime As Integer
        Public EndDate As DateTime
        Public EndTime As Integer
        Public EnabledFlag As String
        Public ForceReadFlag As String
        Public UrgentFlag As String
        Public ReadByUserFlag As String
        Public Flags16 As String
        Public Subject As String

        ''' <summary>
        ''' One shared copy per layout serves every value of this structure, so each conversion that
        ''' writes into one of them overwrites what an earlier call left there.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Creates both reference fields so ExtraData can be used at once. A D_MESSAGE_HDR declared
        ''' without calling this constructor leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            ' I need the paramater here... not sure why, 
            '  given it is a struct, seems like an empty operator should be default, but it isn't, 
            '  so I "gave" it a paramter that I never use
            'the CLR initializes all value type variables to zero before the call :-)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure

End Class
