' Converts D_RCA_COMMENT records between fixed-width text and the structure's members, in two
' layouts: native HP (HPStruct, 94 characters) and the QDBI database layout (QDBIStruct, 100
' characters). A nested struct reads text by padding it to its marshalled size, copying it to
' unmanaged memory as ANSI bytes and marshalling it back into char arrays. It writes text by the
' reverse path, one character per byte. The public FromString picks the layout from the format
' name, parses into the shared sHPInt or sQDBIInt, and converts each raw field with a QSSHPNET
' helper into a new D_RCA_COMMENT. Every level reports errors in a message box and rethrows them
' as ApplicationException, so a failure in a nested method is shown and wrapped more than once.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class RETSYS

    Partial Structure D_RCA_COMMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Native HP layout: thirteen char arrays whose SizeConst values sum to 94 characters, laid
        ''' out in declaration order, so each field's position in the record text follows from the
        ''' widths above it.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' The SSN group appears twice: characters 1-12 hold DrcDiSsn, DrcSsn0 and DrcSsn
            ''' (2+1+9), and characters 13-24 repeat the same widths for the second group.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrcDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DrcSsn0() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrcSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrcDiSsn2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DrcSsn02() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrcSsn2() As Char
            ''' <summary>
            ''' Offsets continue with the comment type at 25-26 and the comment at 27-76. Four
            ''' 4-character date, id and time fields fill 77-92, and the sequence number takes
            ''' 93-94.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrcCommentType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend DrcComment() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrcComDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrcAuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrcAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrcAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrcSeqNo() As Char

            ''' <summary>
            ''' Marshal.SizeOf gives the unmanaged size, and StructureToPtr writes the fields into a
            ''' temporary HGlobal buffer. Marshal.Copy pulls those bytes into a managed array, and
            ''' ByteArrayToString makes one character per byte, so the result is exactly as long as
            ''' the marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StructureSize As Integer
                    StructureSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    'both managed and unmanaged buffers required
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructureSize)
                    ' copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy from the unmanaged memory to the managed byte array
                        Marshal.Copy(ptr, byteArray, 0, StructureSize)
                        ' free the unmanaged memory.
                    Finally
                        ' Freed in Finally so the buffer is released even when StructureToPtr or
                        ' Copy throws; the outer Catch then reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and the new
                    ' ApplicationException carries only the text, not the caught exception as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct; Me supplies only the size and type and is not changed, so
            ''' the caller must keep the result, as the public FromString does with sHPInt. Padding
            ''' means an empty string gives 94 spaces, and text past the struct size is never read,
            ''' because PtrToStructure copies only SizeOf bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_RCA_COMMENT.HPStruct
                Try
                    Dim StructureSize As Integer
                    StructureSize = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts through the system ANSI code page, one byte per
                    ' character on single-byte code pages, so input "12" becomes DrcDiSsn "12" and
                    ' every later field blank.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(StructureSize))
                    ' PtrToStructure fills each char array with exactly SizeConst characters taken
                    ' from consecutive bytes.
                    Dim tmpssn As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' free the unmanaged memory.
                    Marshal.FreeHGlobal(ptr)
                    FromString = tmpssn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte through the current ANSI code page, so byte 65 becomes "A", while
            ''' bytes above 127 depend on the system code page. A Nothing array instead yields
            ''' spaces as wide as the HP record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Taken from the shared sHPInt, so the blank fallback always matches the HP
                    ' record width.
                    Dim StructSize As Integer = Marshal.SizeOf(sHPInt)
                    ' Covert to string.  Otherwise will receive stream of integers.
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), StructSize)
                    Else
                        Dim myReturnString As String = ""
                        For Each b As Byte In byteArray
                            myReturnString &= Chr(b).ToString
                        Next
                        ByteArrayToString = myReturnString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is little-endian UTF-16, two bytes per character ("AB" gives 41 00
            ''' 42 00), so its output is not the inverse of ByteArrayToString, which maps one byte
            ''' to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' Covert to byte array.  Otherwise will receive stream 
                    ' of integers.
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout, nine fields summing to 100 characters: DrcDiSsn and DrcSsn at 1-12 and the
        ''' comment type at 13-14. The comment fills 15-64, four 8-character fields take 65-96, and
        ''' the sequence number is 97-100. It holds a single SSN group.
        ''' </summary>
        Private Structure QDBIStruct

            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DrcDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrcSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrcCommentType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend DrcComment() As Char
            ''' <summary>
            ''' Dates, audit id and time are twice as wide as in HPStruct and are decoded with the
            ''' HPUnsignedNum helpers rather than the COMP ones.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrcComDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrcAuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrcAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrcAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrcSeqNo() As Char

            ''' <summary>
            ''' Same marshalling path as HPStruct.AsString; the result is as long as the QDBI
            ''' marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StructureSize As Integer
                    StructureSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    'both managed and unmanaged buffers required
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructureSize)
                    ' copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' copy from the unmanaged memory to the managed byte array
                        Marshal.Copy(ptr, byteArray, 0, StructureSize)
                        ' free the unmanaged memory.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Padded to the QDBI size and cut at it, so text in the HP layout parsed here is split
            ''' at QDBI offsets; the format name must match the text.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_RCA_COMMENT.QDBIStruct
                Try
                    Dim StructureSize As Integer
                    StructureSize = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(StructureSize))
                    Dim tmpssn As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' free the unmanaged memory.
                    Marshal.FreeHGlobal(ptr)
                    FromString = tmpssn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Blank fallback width comes from sQDBIInt, so it matches the QDBI record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim StructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' Covert to string.  Otherwise will receive stream of integers.
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), StructSize)
                    Else
                        Dim myReturnString As String = ""
                        For Each b As Byte In byteArray
                            myReturnString &= Chr(b).ToString
                        Next
                        ByteArrayToString = myReturnString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' Covert to byte array.  Otherwise will receive stream 
                    ' of integers.
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        '---------------------------------------------------------

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RCA_COMMENT
            ' The format name is trimmed and upper-cased, so "qdbi" or " QDBI" selects the
            ' database layout. Any other name, including Nothing or an empty string, falls back to
            ' HP. Each call overwrites the shared parse buffer for its layout, then builds the
            ' returned value in ss.
            Try
                Dim ss As New D_RCA_COMMENT(Nothing)
                Dim param As String = Trim(UCase(DataFormatString))
                If param = "QDBI" Then    'db format
                    ' After this line, sQDBIInt holds the last QDBI record parsed, until the next
                    ' call.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Only this field goes through DeflateString, called with 2 and "0": the QDBI
                    ' DrcDiSsn is 3 characters wide, against 2 in the HP layout.
                    ss.DrcDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DrcDiSsn), 2, "0", True)
                    ss.DrcSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.DrcSsn)
                    ' QDBIStruct has one SSN group, so the second pair is read from the same QDBI
                    ' fields as the first, and DrcSsn0 and DrcSsn02 are not assigned on this path.
                    ss.DrcDiSsn2 = QSSHPNET.HPStrToVBStr(sQDBIInt.DrcDiSsn)
                    ss.DrcSsn2 = QSSHPNET.HPStrToVBStr(sQDBIInt.DrcSsn)
                    ss.DrcCommentType = QSSHPNET.HPStrToVBStr(sQDBIInt.DrcCommentType)
                    ss.DrcComment = QSSHPNET.HPStrToVBStr(sQDBIInt.DrcComment)
                    ' The 8-character QDBI date and number fields use HPUnsignedNumToVBDate and
                    ' HPUnsignedNumToVar, where the HP branch applies the COMP helpers to
                    ' 4-character fields.
                    ss.DrcComDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DrcComDate)
                    ss.DrcAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DrcAuditId)
                    ss.DrcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DrcAuditDate)
                    ' CType throws if the helper's result cannot become an Integer, and the Catch
                    ' below reports it.
                    ss.DrcAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DrcAuditTime, 0), Integer)
                    ss.DrcSeqNo = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DrcSeqNo, 0), Integer)
                Else    'default to native hp
                    ' HP branch: each of the thirteen HPStruct fields maps one-to-one to the
                    ' member of the same name.
                    sHPInt = sHPInt.FromString(str)
                    ss.DrcDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.DrcDiSsn)
                    ss.DrcSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.DrcSsn0)
                    ss.DrcSsn = QSSHPNET.HPStrToVBStr(sHPInt.DrcSsn)
                    ss.DrcDiSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.DrcDiSsn2)
                    ss.DrcSsn02 = QSSHPNET.HPStrToVBStr(sHPInt.DrcSsn02)
                    ss.DrcSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.DrcSsn2)
                    ss.DrcCommentType = QSSHPNET.HPStrToVBStr(sHPInt.DrcCommentType)
                    ss.DrcComment = QSSHPNET.HPStrToVBStr(sHPInt.DrcComment)
                    ss.DrcComDate = QSSHPNET.COMPToVBDate(sHPInt.DrcComDate)
                    ss.DrcAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DrcAuditId)
                    ss.DrcAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DrcAuditDate)
                    ss.DrcAuditTime = CType(QSSHPNET.COMPToVar(sHPInt.DrcAuditTime, 0), Integer)
                    ss.DrcSeqNo = CType(QSSHPNET.COMPToVar(sHPInt.DrcSeqNo, 0), Integer)
                End If
                Return ss
            Catch ex As Exception
                ' A parse error from the nested FromString has already shown one box, so the user
                ' sees two, and this message embeds the first ApplicationException's text and
                ' stack trace.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        '-------------------------------------------------------

        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            ' Serialization is delegated to AsString with the same format name.
            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the new value built by FromString, boxed as IMasterfileRetriever; Me is left
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return Me.FromString(str, DataFormatString)

        End Function

    End Structure

End Class
