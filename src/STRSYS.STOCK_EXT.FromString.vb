' Turns one fixed-width text record into a STOCK_EXT value, picking the layout by a format string.
' "QDBI" records are split by sQDBIInt and decoded with the QSSHPNET unsigned-number, year and
' deflate helpers. Any other format is split by the nested 306-byte HPStruct and decoded with the
' COMP helpers. HPStruct moves between a string and its fixed-size character fields by marshaling
' through unmanaged memory at one byte per character. The IMasterfileRetriever members send
' string-to-object calls to FromString and object-to-string calls to this structure's AsString,
' and every failure is shown in a message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class STRSYS

#Region "QOH & File ---------- STOCK-EXT Master file"
    'XTRACT-ITEM
    Partial Public Structure STOCK_EXT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        'FD  STOCK-EXT
        '    BLOCK CONTAINS 0 CHARACTERS
        '    RECORDING MODE IS F
        '    RECORD CONTAINS 256 CHARACTERS
        '    DATA RECORD IS STOCK-EXT-DATA.
        '01  STOCK-EXT-DATA.
        'Loc_Key
        'SEQ-AREA.

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STOCK_EXT
            ' Builds a fresh record instead of filling Me, so the instance FromString is called on
            ' keeps its fields; only the raw-layout field assigned by the chosen branch changes.
            Dim ne As New STOCK_EXT(Nothing)
            Try

                ' Trimming and upper-casing makes " qdbi " select the QDBI branch. Every other
                ' value, including an empty string (Trim(UCase("")) is ""), falls to Case Else and
                ' the HP layout.
                Dim FormatCommand As String = Trim(UCase(DataFormatString))
                Select Case FormatCommand
                    Case "QDBI"
                        ' The split record is stored back into sQDBIInt, so it holds the last QDBI
                        ' string parsed until the next QDBI call replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo is the only key field passed through DeflateString, with width 2
                        ' and fill "0"; the HP branch copies the same field as plain text.
                        ne.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        ne.WhNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WhNo)
                        ' YrNo goes through QDBIYearToVBStr with "XX" here, while the HP branch
                        ' copies it as plain text.
                        ne.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        ne.SkNo = QSSHPNET.HPStrToVBStr(sQDBIInt.SkNo)
                        ' SeqNo is read as an unsigned number here but as COMP in the HP branch;
                        ' both pass 0 as the second argument.
                        ne.SeqNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SeqNo, 0)
                        ' The thirty numbered source fields land at zero-based indexes, so
                        ' AddWlNo_1 goes to AddWlNo(0) and AddWlNo_30 to AddWlNo(29); AddWlNo must
                        ' therefore already hold at least 30 elements.
                        ne.AddWlNo(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_1)
                        ne.AddWlNo(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_2)
                        ne.AddWlNo(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_3)
                        ne.AddWlNo(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_4)
                        ne.AddWlNo(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_5)
                        ne.AddWlNo(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_6)
                        ne.AddWlNo(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_7)
                        ne.AddWlNo(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_8)
                        ne.AddWlNo(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_9)
                        ne.AddWlNo(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_10)
                        ne.AddWlNo(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_11)
                        ne.AddWlNo(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_12)
                        ne.AddWlNo(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_13)
                        ne.AddWlNo(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_14)
                        ne.AddWlNo(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_15)
                        ne.AddWlNo(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_16)
                        ne.AddWlNo(16) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_17)
                        ne.AddWlNo(17) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_18)
                        ne.AddWlNo(18) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_19)
                        ne.AddWlNo(19) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_20)
                        ne.AddWlNo(20) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_21)
                        ne.AddWlNo(21) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_22)
                        ne.AddWlNo(22) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_23)
                        ne.AddWlNo(23) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_24)
                        ne.AddWlNo(24) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_25)
                        ne.AddWlNo(25) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_26)
                        ne.AddWlNo(26) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_27)
                        ne.AddWlNo(27) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_28)
                        ne.AddWlNo(28) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_29)
                        ne.AddWlNo(29) = QSSHPNET.HPStrToVBStr(sQDBIInt.AddWlNo_30)
                        ' DateChged and TimeStamp use the unsigned-number converters in this
                        ' branch; the HP branch converts the same fields with the COMP converters.
                        ne.DateChged = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateChged)
                        ne.OprIdChg = QSSHPNET.HPStrToVBStr(sQDBIInt.OprIdChg)
                        ne.TimeStamp = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TimeStamp, 0)
                    Case Else
                        ' HPStruct.FromString uses only the type and marshaled size of sHPInt and
                        ' returns a new value. That value is stored back, so sHPInt keeps the last
                        ' HP record parsed.
                        sHPInt = sHPInt.FromString(str)
                        ne.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        ne.WhNo = QSSHPNET.HPStrToVBStr(sHPInt.WhNo)
                        ne.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        ne.SkNo = QSSHPNET.HPStrToVBStr(sHPInt.SkNo)
                        ne.SeqNo = QSSHPNET.COMPToVar(sHPInt.SeqNo, 0)
                        ne.AddWlNo(0) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_1)
                        ne.AddWlNo(1) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_2)
                        ne.AddWlNo(2) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_3)
                        ne.AddWlNo(3) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_4)
                        ne.AddWlNo(4) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_5)
                        ne.AddWlNo(5) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_6)
                        ne.AddWlNo(6) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_7)
                        ne.AddWlNo(7) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_8)
                        ne.AddWlNo(8) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_9)
                        ne.AddWlNo(9) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_10)
                        ne.AddWlNo(10) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_11)
                        ne.AddWlNo(11) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_12)
                        ne.AddWlNo(12) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_13)
                        ne.AddWlNo(13) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_14)
                        ne.AddWlNo(14) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_15)
                        ne.AddWlNo(15) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_16)
                        ne.AddWlNo(16) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_17)
                        ne.AddWlNo(17) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_18)
                        ne.AddWlNo(18) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_19)
                        ne.AddWlNo(19) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_20)
                        ne.AddWlNo(20) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_21)
                        ne.AddWlNo(21) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_22)
                        ne.AddWlNo(22) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_23)
                        ne.AddWlNo(23) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_24)
                        ne.AddWlNo(24) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_25)
                        ne.AddWlNo(25) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_26)
                        ne.AddWlNo(26) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_27)
                        ne.AddWlNo(27) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_28)
                        ne.AddWlNo(28) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_29)
                        ne.AddWlNo(29) = QSSHPNET.HPStrToVBStr(sHPInt.AddWlNo_30)
                        ne.DateChged = QSSHPNET.COMPToVBDate(sHPInt.DateChged)
                        ne.OprIdChg = QSSHPNET.HPStrToVBStr(sHPInt.OprIdChg)
                        ne.TimeStamp = QSSHPNET.COMPToVar(sHPInt.TimeStamp, 0)
                        ' Only this branch copies Rfu; after a QDBI parse, Rfu keeps whatever the
                        ' STOCK_EXT(Nothing) constructor gave it.
                        ne.Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)
                End Select
                ' Reached only when every conversion succeeded; any exception goes to the Catch
                ' and is rethrown, so a caller never receives a partly filled record.
                FromString = ne
            Catch ex As Exception
                ' The message box is modal, so the call blocks until the dialog is dismissed
                ' before the exception is rethrown.
                MsgBox("Error in Public FromString.  " & _
                "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text; the original exception is not attached as InnerException, so callers
                ' cannot see its type.
                Throw New ApplicationException("Error in Public FromString.  " & _
                "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        'FromString(ByVal str as string) as STOCK_EXT
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Delegates to this structure's AsString overload, passing the format string through
            ' unchanged.
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses with FromString; the STOCK_EXT result is boxed to fit the interface return type,
        ''' so callers must cast it back to STOCK_EXT to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP record: each field is a fixed-size char array marshaled at one byte per
        ''' character, in declaration order. The sizes add up to 306: 14 key bytes (2+2+2+6+2), 240
        ''' for thirty 8-byte AddWlNo fields, 12 for DateChged, OprIdChg and TimeStamp, and 40 for
        ''' Rfu.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Key offsets: DiNo is bytes 0–1, WhNo 2–3, YrNo 4–5, SkNo 6–11 and SeqNo 12–13.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char
            ''' <summary>
            ''' AddWlNo_1 starts at byte 14 and each later one 8 bytes further on, so AddWlNo_n
            ''' starts at 14 + 8·(n−1); AddWlNo_30 covers bytes 246–253.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_30() As Char 'WL-NAME-X.
            ''' <summary>
            ''' DateChged occupies bytes 254–257, OprIdChg 258–261 and TimeStamp 262–265.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdChg() As Char 'alpha-numeric!!!
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char
            ''' <summary>
            ''' Rfu fills the last 40 bytes, 266–305, ending the 306-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Rfu() As Char

            'Convert [this] to a String
            Friend Function AsString() As String
                ' Marshals the structure into unmanaged memory, copies those bytes into a managed
                ' array and maps each byte to one character. The result is a 306-character string
                ' whose positions match the field offsets above.
                Dim returnValue As String
                Try
                    ' SizeOf counts marshaled bytes (306), not the managed size, so the byte array
                    ' and the unmanaged block both match the layout exactly.
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    Dim bytebuffer() As Byte = New Byte(0 To Marshal.SizeOf(Me) - 1) {}
                    Dim ptrBuf As IntPtr = Marshal.AllocHGlobal(nStructSize)

                    'copy the structure contents to buffer.
                    Try
                        ' Each char array is written as ANSI bytes at its field offset.
                        Marshal.StructureToPtr(Me, ptrBuf, True)

                        'copy the contents of the unmanaged allocated heap memory to the managed memory byte array.
                        Marshal.Copy(ptrBuf, bytebuffer, 0, nStructSize)

                        'Free the unmanaged allocated heap memory.
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when marshaling
                        ' or copying throws.
                        Marshal.FreeHGlobal(ptrBuf)
                    End Try

                    'convert the byte array to a string, 
                    'each element having an iso-8859-1-like encoding (basic ASCII + Latin alpha)
                    returnValue = ByteArrayToString(bytebuffer)
                    AsString = returnValue
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'Convert the string to an HPStruct structure
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Works the other way: the string becomes ANSI bytes in unmanaged memory, and
                ' PtrToStructure cuts them into fields by offset. For example, a 20-character
                ' string is padded with 286 spaces, so AddWlNo_1 (bytes 14–21) receives characters
                ' 14–19 followed by two spaces.
                Dim HPReturnValue As HPStruct
                Try
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    ' Each character is converted to one byte in the ANSI code page, plus a
                    ' terminating zero. PtrToStructure then reads 306 bytes, so a shorter str is
                    ' first padded with spaces to 306 characters.
                    Dim ptrBuf As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nStructSize)))
                    ' Exactly 306 bytes are read from the start of the buffer, so the characters
                    ' after position 306 of a longer string are ignored.
                    HPReturnValue = CType(Marshal.PtrToStructure(ptrBuf, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptrBuf)
                    FromString = HPReturnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character through Chr, so N bytes give N characters and every
            ''' field offset is kept. A Nothing array instead yields a blank record as long as the
            ''' marshaled size of sHPInt, which is 306 when it holds an HPStruct.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim returnValue As String
                Try
                    'convert a byte array to an iso-8859-1-like-encoded array
                    Dim nBufferSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is the one-character string " ", which converts to the space
                        ' character for this String constructor, so the result is nBufferSize
                        ' spaces.
                        returnValue = New String(Space(1), nBufferSize)
                    Else
                        Dim strValue As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps bytes 0–127 to ASCII; bytes 128–255 are mapped through the
                            ' current ANSI code page.
                            strValue.Append(Chr(b))
                        Next
                        returnValue = strValue.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return returnValue
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian at two bytes per character, so a
            ''' 306-character record becomes 612 bytes. This is not the inverse of
            ''' ByteArrayToString's one byte per character, and a Nothing string raises
            ''' ArgumentNullException, which the Catch rewraps.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim returnValue() As Byte 'array of bytes
                Try
                    'convert a string into unicode-like-encoded array
                    returnValue = New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return returnValue
            End Function
        End Structure 'HPStruct

    End Structure
#End Region
End Class
