' Turns fixed-width text records into LOG_CHANGE values and back, and declares the fields of the
' TEN99_MISC_ADDTL record. StringToObject hands the text to FromString, which chooses the QDBI
' layout or the default HP layout. The matching nested structure marshals the text into fixed-size
' char arrays, and QSSHPNET helpers then convert each array into a typed field of a new
' LOG_CHANGE. ObjectToString goes the other way through AsString. The parsed layout record is kept
' in a shared field, so each call replaces what the previous call left there, and every failure
' shows a message box before it is rethrown as an ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports VB = Microsoft.VisualBasic

Partial Public Class GLDSYS

    Partial Structure LOG_CHANGE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new LOG_CHANGE from str; the fields of the instance it is called on are not
        ''' read. Only the shared layout record is touched. DataFormatString is trimmed and
        ''' upper-cased before the comparison, so " qdbi " also selects the QDBI layout, and every
        ''' other value takes the HP branch.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As LOG_CHANGE
            Try
                ' The result starts from a newly constructed record, so it holds only what the
                ' chosen branch assigns on top of what that constructor sets.
                Dim Tmp As New LOG_CHANGE(Nothing)

                Select Case VB.Trim(VB.UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record goes into the shared sQDBIInt rather than a local, so
                        ' it replaces whatever record any earlier call stored there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo is three characters wide in the QDBI layout and two in HP; here
                        ' DeflateString is given a width of 2 and the fill character "0", so both
                        ' branches produce the field from their own widths.
                        Tmp.LgchDiNo = QSSHPNET.DeflateString(sQDBIInt.LgchDiNo, 2, "0", True)
                        ' YrNo is four characters in the QDBI layout against two in HP; it goes
                        ' through QDBIYearToVBStr with "XX" as the second argument, while the HP
                        ' branch copies its two characters as plain text.
                        Tmp.LgchYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.LgchYrNo, "XX")
                        ' From here on the fields use the same helpers in both branches. Of these
                        ' fields, only AuditId differs in width between the layouts, with 8
                        ' characters in QDBI against 4 in HP.
                        Tmp.LgchLogType = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchLogType)
                        Tmp.LgchLogValue = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchLogValue)
                        Tmp.LgchLogNo = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchLogNo)
                        Tmp.LgchLogSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchLogSeqNo)
                        Tmp.LgchFieldName = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchFieldName)
                        Tmp.LgchFromVal = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchFromVal)
                        Tmp.LgchToVal = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchToVal)
                        Tmp.LgchMiscFlag1 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag1)
                        Tmp.LgchMiscFlag2 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag2)
                        Tmp.LgchMiscFlag3 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag3)
                        Tmp.LgchMiscFlag4 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag4)
                        Tmp.LgchMiscFlag5 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag5)
                        Tmp.LgchMiscFlag6 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag6)
                        Tmp.LgchMiscFlag7 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag7)
                        Tmp.LgchMiscFlag8 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag8)
                        Tmp.LgchMiscFlag9 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag9)
                        Tmp.LgchMiscFlag10 = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchMiscFlag10)
                        ' Both dates are eight characters in each layout and go through
                        ' HPUnsignedNumToVBDate, not through the string helper.
                        Tmp.LgchMiscDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.LgchMiscDate)
                        Tmp.LgchComment = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchComment)
                        Tmp.LgchAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.LgchAuditId)
                        Tmp.LgchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.LgchAuditDate)
                        ' AuditTime is also eight characters wide and is converted by
                        ' HPUnsignedNumToVar with 0 as the second argument.
                        Tmp.LgchAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LgchAuditTime, 0)

                    Case Else
                        ' HP layout: the record is parsed into the shared sHPInt. Unlike the QDBI
                        ' branch, DiNo and YrNo are copied as text without a width change or a
                        ' year conversion.
                        sHPInt = sHPInt.FromString(str)
                        Tmp.LgchDiNo = QSSHPNET.HPStrToVBStr(sHPInt.LgchDiNo)
                        Tmp.LgchYrNo = QSSHPNET.HPStrToVBStr(sHPInt.LgchYrNo)
                        Tmp.LgchLogType = QSSHPNET.HPStrToVBStr(sHPInt.LgchLogType)
                        Tmp.LgchLogValue = QSSHPNET.HPStrToVBStr(sHPInt.LgchLogValue)
                        Tmp.LgchLogNo = QSSHPNET.HPStrToVBStr(sHPInt.LgchLogNo)
                        Tmp.LgchLogSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.LgchLogSeqNo)
                        Tmp.LgchFieldName = QSSHPNET.HPStrToVBStr(sHPInt.LgchFieldName)
                        Tmp.LgchFromVal = QSSHPNET.HPStrToVBStr(sHPInt.LgchFromVal)
                        Tmp.LgchToVal = QSSHPNET.HPStrToVBStr(sHPInt.LgchToVal)
                        Tmp.LgchMiscFlag1 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag1)
                        Tmp.LgchMiscFlag2 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag2)
                        Tmp.LgchMiscFlag3 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag3)
                        Tmp.LgchMiscFlag4 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag4)
                        Tmp.LgchMiscFlag5 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag5)
                        Tmp.LgchMiscFlag6 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag6)
                        Tmp.LgchMiscFlag7 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag7)
                        Tmp.LgchMiscFlag8 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag8)
                        Tmp.LgchMiscFlag9 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag9)
                        Tmp.LgchMiscFlag10 = QSSHPNET.HPStrToVBStr(sHPInt.LgchMiscFlag10)
                        Tmp.LgchMiscDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.LgchMiscDate)
                        Tmp.LgchComment = QSSHPNET.HPStrToVBStr(sHPInt.LgchComment)
                        Tmp.LgchAuditId = QSSHPNET.HPStrToVBStr(sHPInt.LgchAuditId)
                        Tmp.LgchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.LgchAuditDate)
                        Tmp.LgchAuditTime = QSSHPNET.HPUnsignedNumToVar(sHPInt.LgchAuditTime, 0)

                End Select

                Return Tmp
            Catch e As Exception
                ' The user sees a dialog first, and then the error is raised again. The new
                ' exception carries the original message and stack trace only as text inside its
                ' own message.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes the instance this is called on. The obj argument is never read, so callers
        ''' must invoke it on the record they want written, and DataFormatString is passed on to
        ''' AsString unchanged.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record parsed from str, boxed as the interface; the receiver's own fields
        ''' stay as they were.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP record layout: each field is a fixed-size char array, and its SizeConst is the
        ''' field's width in the text record. Fields are marshalled in declaration order, and their
        ''' widths add up to 354. Reordering or resizing any field therefore shifts every later
        ''' field in the record.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LgchDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LgchYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchLogType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend LgchLogValue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LgchLogNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LgchLogSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend LgchFieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend LgchFromVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend LgchToVal() As Char
            ''' <summary>
            ''' Ten one-character flag fields follow, each taking exactly one position in the
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchMiscDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend LgchComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LgchAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchAuditTime() As Char
            ''' <summary>
            ''' Marshals the structure into unmanaged memory and copies it back as bytes. The
            ''' returned string has one character per marshalled byte, Marshal.SizeOf(Me) characters
            ''' in all.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    size = Marshal.SizeOf(Me)
                    Dim TmpArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer is released in the Finally block, so it is freed even
                    ' when StructureToPtr or Copy throws.
                    Dim pTmp As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, pTmp, True)
                        Marshal.Copy(pTmp, TmpArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(pTmp)
                    End Try
                    ' ByteArrayToString maps each byte to one character, so the string length
                    ' equals the byte count.
                    AsString = ByteArrayToString(TmpArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str. Me supplies only the marshalled size and the
            ''' runtime type, and none of its values.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Each character becomes one ANSI byte, followed by a terminator.
                    ' PtrToStructure then reads the struct's full marshalled size from this
                    ' buffer, so str is padded with spaces to at least a whole record.
                    Dim TmpPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim Tmp As Object
                    Dim ReturnStruct As HPStruct
                    ' PtrToStructure reads exactly Marshal.SizeOf bytes. A str longer than the
                    ' record is not cut by PadRight, but its characters past that point are never
                    ' read.
                    Tmp = Marshal.PtrToStructure(TmpPtr, Me.GetType)
                    ' For a Nothing str, StringToHGlobalAnsi returns IntPtr.Zero and
                    ' PtrToStructure returns Nothing. The result is then a default HPStruct whose
                    ' arrays are all Nothing.
                    If Tmp Is Nothing Then
                        Dim TmpCopy As New HPStruct()
                        ReturnStruct = TmpCopy
                    Else
                        ' This assigns an Object to the structure type, which unboxes it through
                        ' an implicit narrowing conversion.
                        ReturnStruct = Tmp
                    End If
                    ' In the Nothing case TmpPtr is IntPtr.Zero, which FreeHGlobal accepts and
                    ' ignores.
                    Marshal.FreeHGlobal(TmpPtr)
                    Return ReturnStruct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The size taken from the shared sHPInt is used only when byteArray is Nothing;
            ''' otherwise the output is exactly as long as the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string converted to the Char argument, so
                        ' this returns size spaces, 354 for this layout.
                        Return New String(Space(1), size)
                    End If
                    Dim str As String = ""
                    For Each oneByte As Byte In byteArray
                        ' Chr maps each byte value to one character, with values 128 to 255
                        ' resolved through the current ANSI code page.
                        str = str + Chr(oneByte).ToString
                    Next
                    Return str
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character. Its output is twice the
            ''' string's length and does not follow the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout, built on the same scheme as HPStruct. It differs only in DiNo (3
        ''' wide), YrNo (4) and AuditId (8), so its widths add up to 361 instead of 354.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Three characters here against two in HPStruct; the outer FromString narrows it with
            ''' DeflateString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend LgchDiNo() As Char
            ''' <summary>
            ''' Four-character year, which the outer FromString passes to QDBIYearToVBStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LgchYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchLogType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend LgchLogValue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LgchLogNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LgchLogSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend LgchFieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend LgchFromVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend LgchToVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LgchMiscFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchMiscDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend LgchComment() As Char
            ''' <summary>
            ''' Twice the HP width, yet converted by the same HPStrToVBStr call as in the HP branch.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LgchAuditTime() As Char
            ''' <summary>
            ''' Same marshal-and-copy path as HPStruct.AsString; the returned text is 361 characters
            ''' long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    size = Marshal.SizeOf(Me)
                    Dim TmpArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pTmp As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, pTmp, True)
                        Marshal.Copy(pTmp, TmpArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(pTmp)
                    End Try
                    AsString = ByteArrayToString(TmpArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses QDBI text with the same padding and Nothing handling as HPStruct.FromString.
            ''' Here str is padded to 361 characters, and a Nothing str gives a default QDBIStruct.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim TmpPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim Tmp As Object
                    Dim ReturnStruct As QDBIStruct
                    Tmp = Marshal.PtrToStructure(TmpPtr, Me.GetType)
                    If Tmp Is Nothing Then
                        Dim TmpCopy As New QDBIStruct()
                        ReturnStruct = TmpCopy
                    Else
                        ReturnStruct = Tmp
                    End If
                    Marshal.FreeHGlobal(TmpPtr)
                    Return ReturnStruct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The shared sQDBIInt supplies the size, so a Nothing array yields 361 spaces
                    ' here.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    End If
                    Dim str As String = ""
                    For Each oneByte As Byte In byteArray
                        str = str + Chr(oneByte).ToString
                    Next
                    Return str
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding as the HPStruct version, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure


    End Structure


    Partial Structure TEN99_MISC_ADDTL
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The constructor sets this to a new Object; a default-initialized structure leaves it
        ''' Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' The constructor creates this empty, while New TEN99_MISC_ADDTL() without an argument
        ''' leaves it Nothing, so callers must check before adding entries.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TnmaTaxYr As String
        Public TnmaDiNo As String
        Public TnmaVeNo As String
        Public TnmaAuditId As String
        Public TnmaAuditDate As Date
        Public TnmaAuditTime As Integer
        ''' <summary>
        ''' VBFixedArray(19) sets an upper bound of 19, so the array has 20 slots at indices 0 to
        ''' 19, matching the ReDim in the constructor.
        ''' </summary>
        <ArraySize(19), VBFixedArray(19)>
        Public TnmaDesc() As String
        ''' <summary>
        ''' Same bounds as TnmaDesc: 20 amounts at indices 0 to 19.
        ''' </summary>
        <ArraySize(19), VBFixedArray(19)>
        Public TnmaAmount() As Double
        Public TnmaStateCode As String
        Public Tnma2ndTinNotice As String
        Public TnmaMiscFlagsRfu As String
        Public TnmaRfu As String

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so a dummy argument
        ''' is needed to run this setup, and its value is never read. A value created any other way
        ''' has Tag, ExtraData and both arrays set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with 19 allocates 20 elements. The descriptions start as Nothing and the
            ' amounts start as 0.
            ReDim TnmaDesc(19)
            ReDim TnmaAmount(19)
        End Sub


        ''' <summary>
        ''' Shared scratch records for the HP and QDBI layouts, with one copy serving every
        ''' TEN99_MISC_ADDTL value. Assigning Nothing to a structure gives its default value, not a
        ''' null reference.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing


    End Structure

End Class
