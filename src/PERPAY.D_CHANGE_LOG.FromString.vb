' Converts a change-log record between fixed-width text and the D_CHANGE_LOG structure, in a
' 194-character default layout and a 205-character "QDBI" layout. The public FromString picks the
' layout from the format string. The matching private structure then cuts the text into fixed-size
' character fields by marshaling it through unmanaged memory, and each field is copied into a new
' D_CHANGE_LOG through the QSSHPNET converters. The IMasterfileRetriever members route to
' FromString and AsString, so generic retrieval code can use this structure. Each private
' structure can also turn itself back into text by marshaling to bytes and mapping each byte to
' one character.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Structure D_CHANGE_LOG
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new record rather than changing this one. Field offsets come from
        ''' the chosen private structure, and the typed values come from QSSHPNET converters applied
        ''' field by field.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_CHANGE_LOG
            Try
                Dim hpb As New D_CHANGE_LOG(Nothing)  '10/19/2012
                ' Matching ignores case and surrounding spaces, so " qdbi " selects the QDBI
                ' layout. Any other value, including an empty one, falls through to the
                ' 194-character default layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed structure is kept in sQDBIInt before its fields are read. The
                        ' text is cut into 205 characters of fixed-width fields.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout stores this field in 3 characters, while the default
                        ' layout stores it in 2. DeflateString is called here with a length of 2
                        ' and a "0" argument, whereas the Case Else branch copies the field as
                        ' text.
                        hpb.PpchDiNo = QSSHPNET.DeflateString(sQDBIInt.PpchDiNo, 2, "0", True)
                        hpb.PpchLogType = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchLogType)
                        hpb.PpchLogValue = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchLogValue)
                        ' QDBIStruct has no second DiNo or LogType field, so both second fields
                        ' are filled from the first ones. In this layout PpchDiNo2 therefore
                        ' always equals PpchDiNo, and PpchLogType2 always equals PpchLogType.
                        hpb.PpchDiNo2 = QSSHPNET.DeflateString(sQDBIInt.PpchDiNo, 2, "0", True)
                        hpb.PpchLogType2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchLogType)
                        hpb.PpchSource = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchSource)
                        hpb.PpchEvent = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchEvent)
                        ' The four 2-character sequence fields fill indices 0 to 3 in order.
                        ' PpchChgSeq must already hold at least four elements here, or the
                        ' assignment throws and the Catch block reports it.
                        hpb.PpchChgSeq(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchChgSeq_1)
                        hpb.PpchChgSeq(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchChgSeq_2)
                        hpb.PpchChgSeq(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchChgSeq_3)
                        hpb.PpchChgSeq(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchChgSeq_4)
                        hpb.PpchFromVal = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchFromVal)
                        hpb.PpchToVal = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchToVal)
                        hpb.PpchMiscFlag1 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag1)
                        hpb.PpchMiscFlag2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag2)
                        hpb.PpchMiscFlag3 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag3)
                        hpb.PpchMiscFlag4 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag4)
                        hpb.PpchMiscFlag5 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag5)
                        hpb.PpchMiscFlag6 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag6)
                        hpb.PpchMiscFlag7 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag7)
                        hpb.PpchMiscFlag8 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag8)
                        hpb.PpchMiscFlag9 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag9)
                        hpb.PpchMiscFlag10 = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchMiscFlag10)
                        ' In this layout the date fields are 8 characters wide and go through
                        ' HPUnsignedNumToVBDate. The default layout uses 4-character fields and
                        ' COMPToVBDate.
                        hpb.PpchMiscDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PpchMiscDate)
                        hpb.PpchComment = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchComment)
                        hpb.PpchAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.PpchAuditId)
                        hpb.PpchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PpchAuditDate)
                        ' The audit time is 8 characters wide here and is converted with
                        ' HPUnsignedNumToVar, passing 0 as the second argument.
                        hpb.PpchAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PpchAuditTime, 0)
                    Case Else
                        ' The default layout is 194 characters, and its parsed structure is kept
                        ' in sHPInt. Unlike the QDBI branch, this one reads real PpchDiNo2 and
                        ' PpchLogType2 fields and copies PpchDiNo as text.
                        sHPInt = sHPInt.FromString(str)
                        hpb.PpchDiNo = QSSHPNET.HPStrToVBStr(sHPInt.PpchDiNo)
                        hpb.PpchLogType = QSSHPNET.HPStrToVBStr(sHPInt.PpchLogType)
                        hpb.PpchLogValue = QSSHPNET.HPStrToVBStr(sHPInt.PpchLogValue)
                        hpb.PpchDiNo2 = QSSHPNET.HPStrToVBStr(sHPInt.PpchDiNo2)
                        hpb.PpchLogType2 = QSSHPNET.HPStrToVBStr(sHPInt.PpchLogType2)
                        hpb.PpchSource = QSSHPNET.HPStrToVBStr(sHPInt.PpchSource)
                        hpb.PpchEvent = QSSHPNET.HPStrToVBStr(sHPInt.PpchEvent)
                        hpb.PpchChgSeq(0) = QSSHPNET.HPStrToVBStr(sHPInt.PpchChgSeq_1)
                        hpb.PpchChgSeq(1) = QSSHPNET.HPStrToVBStr(sHPInt.PpchChgSeq_2)
                        hpb.PpchChgSeq(2) = QSSHPNET.HPStrToVBStr(sHPInt.PpchChgSeq_3)
                        hpb.PpchChgSeq(3) = QSSHPNET.HPStrToVBStr(sHPInt.PpchChgSeq_4)
                        hpb.PpchFromVal = QSSHPNET.HPStrToVBStr(sHPInt.PpchFromVal)
                        hpb.PpchToVal = QSSHPNET.HPStrToVBStr(sHPInt.PpchToVal)
                        hpb.PpchMiscFlag1 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag1)
                        hpb.PpchMiscFlag2 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag2)
                        hpb.PpchMiscFlag3 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag3)
                        hpb.PpchMiscFlag4 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag4)
                        hpb.PpchMiscFlag5 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag5)
                        hpb.PpchMiscFlag6 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag6)
                        hpb.PpchMiscFlag7 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag7)
                        hpb.PpchMiscFlag8 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag8)
                        hpb.PpchMiscFlag9 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag9)
                        hpb.PpchMiscFlag10 = QSSHPNET.HPStrToVBStr(sHPInt.PpchMiscFlag10)
                        ' The 4-character date and time fields of this layout go through the COMP
                        ' converters. The other fields are copied as text with HPStrToVBStr.
                        hpb.PpchMiscDate = QSSHPNET.COMPToVBDate(sHPInt.PpchMiscDate)
                        hpb.PpchComment = QSSHPNET.HPStrToVBStr(sHPInt.PpchComment)
                        hpb.PpchAuditId = QSSHPNET.HPStrToVBStr(sHPInt.PpchAuditId)
                        hpb.PpchAuditDate = QSSHPNET.COMPToVBDate(sHPInt.PpchAuditDate)
                        hpb.PpchAuditTime = QSSHPNET.COMPToVar(sHPInt.PpchAuditTime, 0)
                End Select
                Return hpb
            Catch ex As Exception
                ' Any failure is first shown in a message box and then raised again as an
                ' ApplicationException. The new exception carries the original message and stack
                ' trace only as text, because the original exception is not attached as its
                ' InnerException.
                MsgBox("Error in Public FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The text always comes from this instance's AsString with
        ''' the same format string.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record from FromString, boxed as the interface. Errors surface as the
        ''' ApplicationException thrown there.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Fixed default layout, in which each field is a run of one-byte characters at a fixed
        ''' offset set by the field order and SizeConst. For example, PpchFromVal starts at offset
        ''' 58 (2+4+20+2+4+8+10+2+2+2+2) and occupies 40 bytes. The fields add up to 194 bytes, so
        ''' changing the order or a size moves every later field.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchLogType() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)>
            Friend PpchLogValue() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchDiNo2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchLogType2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PpchSource() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
            Friend PpchEvent() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
            Friend PpchFromVal() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
            Friend PpchToVal() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag1() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag3() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag4() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag5() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag6() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag7() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag8() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag9() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag10() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchMiscDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend PpchComment() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchAuditTime() As Char

            ''' <summary>
            ''' Produces exactly Marshal.SizeOf(Me) characters, 194 for this layout. The structure
            ''' is copied into an unmanaged buffer of that size, then into a byte array, and each
            ''' byte is mapped to one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim MyStrLength As New Integer
                    MyStrLength = Marshal.SizeOf(Me)
                    Dim MyByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim MyPtr As IntPtr = Marshal.AllocHGlobal(MyStrLength)
                    Try
                        ' Each character array is written as one byte per character. An array
                        ' whose length differs from its SizeConst makes StructureToPtr throw, and
                        ' that failure reaches the outer Catch.
                        Marshal.StructureToPtr(Me, MyPtr, True)
                        Marshal.Copy(MyPtr, MyByteArray, 0, MyStrLength)
                        ' The buffer is freed in the Finally block, on the success path and also
                        ' when an earlier step throws.
                    Finally
                        Marshal.FreeHGlobal(MyPtr)
                    End Try
                    ' Called only after the Finally block has freed the buffer. The managed byte
                    ' array already holds a full copy, so nothing still points into freed memory.
                    Return ByteArrayToString(MyByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads Marshal.SizeOf(Me) bytes from the start of str. A shorter str is first padded
            ''' with spaces to that length, 194 characters here. Each character must map to a single
            ''' ANSI byte, or the fields that follow shift.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim MyStrLength As New Integer
                    MyStrLength = Marshal.SizeOf(Me)

                    ' Padding makes the ANSI buffer at least 194 bytes plus its terminating null,
                    ' so the fixed-size read that follows stays inside the allocation. A longer
                    ' str is passed whole, and only its first 194 bytes are used.
                    Dim MyStrPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyStrLength)))
                    Dim MyStr As HPStruct
                    ' Me.GetType supplies only the layout, and the values already in this instance
                    ' are not read. Callers must use the returned value, as the public FromString
                    ' does when it assigns the result back.
                    MyStr = CType(Marshal.PtrToStructure(MyStrPtr, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' unmanaged buffer can be released before returning.
                    Marshal.FreeHGlobal(MyStrPtr)
                    Return MyStr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshaled bytes back into text with one character per byte, so 194 bytes give
            ''' a 194-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim hpb As String = ""
                Try
                    Dim MyStrLength As Integer
                    ' For a Nothing array, the length of the blank result comes from sHPInt's
                    ' layout size. That yields 194 spaces, regardless of any array.
                    MyStrLength = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), MyStrLength)
                    Dim temp As New System.Text.StringBuilder
                    For Each x As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page. Zero bytes become
                        ' NUL characters and are not trimmed.
                        temp.Append(Chr(x))
                    Next
                    hpb = temp.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return hpb
            End Function

            ''' <summary>
            ''' Unlike the one-byte-per-character conversions around it, this produces UTF-16
            ''' little-endian bytes, two per character. A 194-character string therefore gives 388
            ''' bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI layout. It has a 3-character PpchDiNo, no PpchDiNo2 or PpchLogType2, and
            ''' 8-character date, audit id and time fields. PpchFromVal starts at offset 53
            ''' (3+4+20+8+10+2+2+2+2), and the fields add up to 205 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend PpchDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PpchLogType() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)>
            Friend PpchLogValue() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PpchSource() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
            Friend PpchEvent() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PpchChgSeq_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
            Friend PpchFromVal() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
            Friend PpchToVal() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag1() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag3() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag4() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag5() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag6() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag7() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag8() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag9() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PpchMiscFlag10() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PpchMiscDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend PpchComment() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PpchAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PpchAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PpchAuditTime() As Char

            ''' <summary>
            ''' Same marshaling steps as the default layout's AsString, but it yields 205
            ''' characters. The unmanaged buffer is released in the Finally block whether or not the
            ''' copy succeeds.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim MyStrLength As New Integer
                    MyStrLength = Marshal.SizeOf(Me)
                    Dim MyByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim MyPtr As IntPtr = Marshal.AllocHGlobal(MyStrLength)
                    Try
                        Marshal.StructureToPtr(Me, MyPtr, True)
                        Marshal.Copy(MyPtr, MyByteArray, 0, MyStrLength)
                    Finally
                        Marshal.FreeHGlobal(MyPtr)
                    End Try
                    Return ByteArrayToString(MyByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same rules as the HP FromString, but a shorter str is padded to 205 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim MyStrLength As New Integer
                    MyStrLength = Marshal.SizeOf(Me)

                    ' Padding to 205 characters plus the terminating null keeps the 205-byte read
                    ' inside the buffer. A longer string is used only up to its first 205 bytes.
                    Dim MyStrPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyStrLength)))
                    Dim MyStr As QDBIStruct
                    ' Returns a new QDBIStruct built from the buffer, and this instance's own
                    ' fields are left untouched. The public FromString stores the result in
                    ' sQDBIInt.
                    MyStr = CType(Marshal.PtrToStructure(MyStrPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(MyStrPtr)
                    Return MyStr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim hpb As String = ""
                Try
                    Dim MyStrLength As Integer
                    ' A Nothing array yields a blank string sized from sQDBIInt's layout, 205
                    ' spaces. Otherwise the length follows the byte array, one character per byte.
                    MyStrLength = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), MyStrLength)
                    Dim temp As New System.Text.StringBuilder
                    For Each x As Byte In byteArray
                        temp.Append(Chr(x))
                    Next
                    hpb = temp.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_CHANGE_LOG).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return hpb
            End Function

        End Structure

    End Structure

End Class
