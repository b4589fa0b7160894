Partial Public Class PERPAY

    Partial Public Structure D_REQ_PRESET : Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Returns the structure from a string containing the data
        ''' </summary>
        ''' <param name="str">The string containing the data exactly as the record is stored</param>
        ''' <param name="DataFormatString">The format of the stored data, QDBI or HP</param>
        ''' <returns>The structure containing the data</returns>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_PRESET

            Try

                ' Every field below is assigned in both branches, so no field keeps a default from
                ' this constructor's result.
                Dim l As New D_REQ_PRESET(Nothing)
                ' The format name is trimmed and upper-cased, so " qdbi" also selects QDBI. Any
                ' other value, including an empty string, takes the HP branch.
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    l.PatRpDi = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PatRpDi), 2, "0", True)
                    l.PatRpCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpCode))
                    l.PatRpReq1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq1))
                    l.PatRpReqType1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType1))
                    l.PatRpReq2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq2))
                    l.PatRpReqType2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType2))
                    l.PatRpReq3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq3))
                    l.PatRpReqType3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType3))
                    l.PatRpReq4 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq4))
                    l.PatRpReqType4 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType4))
                    l.PatRpReq5 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq5))
                    l.PatRpReqType5 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType5))
                    l.PatRpReq6 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq6))
                    l.PatRpReqType6 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType6))
                    l.PatRpReq7 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq7))
                    l.PatRpReqType7 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType7))
                    l.PatRpReq8 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq8))
                    l.PatRpReqType8 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType8))
                    l.PatRpReq9 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq9))
                    l.PatRpReqType9 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType9))
                    l.PatRpReq10 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReq10))
                    l.PatRpReqType10 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpReqType10))
                    l.PatRpAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatRpAuditId))
                    l.PatRpAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PatRpAuditDate))
                    l.PatRpAuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PatRpAuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    ' HP stores the division field at its two-character width, so no deflation
                    ' step is applied here as it is in the QDBI branch.
                    l.PatRpDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpDi))
                    l.PatRpCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpCode))
                    l.PatRpReq1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq1))
                    l.PatRpReqType1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType1))
                    l.PatRpReq2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq2))
                    l.PatRpReqType2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType2))
                    l.PatRpReq3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq3))
                    l.PatRpReqType3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType3))
                    l.PatRpReq4 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq4))
                    l.PatRpReqType4 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType4))
                    l.PatRpReq5 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq5))
                    l.PatRpReqType5 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType5))
                    l.PatRpReq6 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq6))
                    l.PatRpReqType6 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType6))
                    l.PatRpReq7 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq7))
                    l.PatRpReqType7 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType7))
                    l.PatRpReq8 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq8))
                    l.PatRpReqType8 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType8))
                    l.PatRpReq9 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq9))
                    l.PatRpReqType9 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType9))
                    l.PatRpReq10 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReq10))
                    l.PatRpReqType10 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpReqType10))
                    l.PatRpAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PatRpAuditId))
                    ' The date is a four-character COMP field in HP, read with the COMP converter,
                    ' not the unsigned-number one used for QDBI.
                    l.PatRpAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PatRpAuditDate))
                    l.PatRpAuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PatRpAuditTime), 0))
                End If
                'return the populated structure
                Return l
                '
            Catch ex As Exception
                ' The box is modal, so the exception is raised only after the user closes it. The
                ' new ApplicationException carries the original message and stack trace as text,
                ' not as an inner exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Callers receive an ApplicationException whatever the original exception type
                ' was, so they cannot catch by the specific cause.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read. The text always comes from this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is this structure boxed as the interface, so changes made through it do not
        ''' reach the original variable.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' This is the HP storage layout. Field order and SizeConst widths must match the stored
        ''' record exactly, because marshalling maps bytes to fields purely by position.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Fields are marshalled in declaration order, one byte per Char under the default ANSI
            ''' marshalling. Widths here sum to 2+8+10*(8+2)+4+4+4 = 122 bytes, which is the HP
            ''' record length. Reordering or resizing any field shifts every field after it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpDi() As Char         '001#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpCode() As Char       '003#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq1() As Char        '008#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType1() As Char    '010#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq2() As Char        '014#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType2() As Char    '016#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq3() As Char        '020#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType3() As Char    '022#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq4() As Char        '026#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType4() As Char    '028#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq5() As Char        '032#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType5() As Char    '034#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq6() As Char        '038#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType6() As Char    '040#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq7() As Char        '044#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType7() As Char    '046#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq8() As Char        '050#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType8() As Char    '052#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq9() As Char        '056#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType9() As Char    '058#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq10() As Char       '062#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType10() As Char   '064#0
            ''' <summary>
            ''' Audit id, date and time are four characters each in HP but eight each in QDBI, which
            ''' is where most of the 13-byte difference between the records comes from.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PatRpAuditId() As Char     '065#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PatRpAuditDate() As Char   '069#0,date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PatRpAuditTime() As Char   '073#0,time
            '
            ''' <summary>
            ''' Returns this structure as a string 
            ''' </summary>
            ''' <returns>The string form of this structure</returns>
            ''' <remarks>This function can raise known and unknown exceptions.  The known exceptions include:
            ''' </remarks>
            Friend Function AsString() As String

                ' The record is marshalled into unmanaged memory, copied back as bytes and turned
                ' into a string one character per byte. The result is the stored fixed-width form.
                Try

                    'create output byte array
                    Dim bAryOut() As Byte
                    'get size of passed in record
                    Dim lRecordSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    'size output array and input array - NOTE, also structure variable 
                    ReDim bAryOut(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    'get the pointer to some unmanaged memory
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lRecordSize)
                    'copy the structure to the unmanaged memory, and this will also do something about the byte ordering.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuf, True)
                        'copy the unmanaged memory to the managed memory byte aray
                        Runtime.InteropServices.Marshal.Copy(ptrBuf, bAryOut, 0, lRecordSize)
                        'release unmanaged memory
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                    End Try
                    'get string from byte arrayate out array 
                    '
                    Return ByteArrayToString(bAryOut)
                    '
                Catch ex As Exception
                    ' This shows the error and then raises it again as an ApplicationException
                    ' with the original text. The original exception is not attached as an inner
                    ' exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            '
            ''' <summary>
            ''' Returns the structure from a string containing the data
            ''' </summary>
            ''' <param name="str">The string containing the data exactly as a structure 
            ''' would be laid out in memory, in the same byte order</param>
            ''' <returns>The structure containing the data</returns>
            ''' <remarks>This function can raise known and unknown exceptions.  The known exceptions include:
            ''' </remarks>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    ' The size is computed here but the read below does not use it. The record
                    ' width comes from the structure type passed to PtrToStructure.
                    Dim lRecordSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    'get a pointer to unmanaged memory
                    Dim sPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lRecordSize)))
                    'copy the data in the unmanaged memory pointer to this structure.
                    Dim l As New HPStruct
                    ' PtrToStructure reads a full record width from the buffer, 122 bytes for HP.
                    ' So str is expected to be laid out exactly as stored, and a shorter one is
                    ' first padded with spaces to that length.
                    ' StringToHGlobalAnsi first converts each character through the system ANSI
                    ' code page.
                    l = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(sPtr, Me.GetType), HPStruct)
                    'free the memory
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(sPtr)
                    'return the populated structure
                    Return l
                    '
                Catch ex As Exception
                    ' Errors while reading the buffer are shown to the user and raised again as
                    ' ApplicationException.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Does a byte to character conversion (returns a string represenation of the 
            ''' passed in byte array
            ''' </summary>
            ''' <param name="byteArray">The arrary of bytes to convert</param>
            ''' <returns>The sring from the passed in byte array</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                ' The length computed below is used only when no array is passed. Otherwise the
                ' string is exactly as long as the array.
                Try
                    'get length of variable, NOTE - assumes byte array length is the correct size!
                    Dim lVarLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    'just in case we'll guard against a null array being passed in!
                    If byteArray Is Nothing Then Return New String(Space(1), lVarLen)
                    'build the string
                    Dim sReturn As New System.Text.StringBuilder
                    ' The loop keeps every byte, including zeros, so trailing padding stays in the
                    ' string and the length matches the record.
                    For Each bt As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page. Bytes 0 to 127
                        ' come back unchanged, and higher bytes depend on that code page, so round
                        ' trips hold only when both directions use the same one.
                        sReturn.Append(Chr(bt))
                    Next bt
                    'return the string we just built!
                    Return sReturn.ToString
                Catch eX As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Converts a string to a byte array
            ''' </summary>
            ''' <param name="str">The string to convert to a byte array</param>
            ''' <returns>The byte array from the passed in string</returns>
            ''' <remarks>Uses the UnicodeEncoding object to convert the str to a byte array
            ''' </remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding writes two bytes per character, little-endian. A
                    ' 122-character HP record becomes 244 bytes, which is not the
                    ' one-byte-per-character form that ByteArrayToString reads back.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch eX As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                End Try

            End Function
            '
        End Structure
        '
        Private Structure QDBIStruct

            ''' <summary>
            ''' This is the same field order as HPStruct but with wider division and audit fields.
            ''' The total is 3+8+10*(8+2)+8+8+8 = 135 bytes, which is the QDBI record length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PatRpDi() As Char         '001#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpCode() As Char       '003#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq1() As Char        '008#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType1() As Char    '010#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq2() As Char        '014#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType2() As Char    '016#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq3() As Char        '020#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType3() As Char    '022#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq4() As Char        '026#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType4() As Char    '028#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq5() As Char        '032#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType5() As Char    '034#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq6() As Char        '038#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType6() As Char    '040#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq7() As Char        '044#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType7() As Char    '046#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq8() As Char        '050#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType8() As Char    '052#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq9() As Char        '056#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType9() As Char    '058#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpReq10() As Char       '062#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatRpReqType10() As Char   '064#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpAuditId() As Char     '065#0
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpAuditDate() As Char   '069#0,date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatRpAuditTime() As Char   '073#0,time
            '
            ''' <summary>
            ''' Returns this structure as a string 
            ''' </summary>
            ''' <returns>The string form of this structure</returns>
            ''' <remarks>This function can raise known and unknown exceptions.  The known exceptions include:
            ''' </remarks>
            Friend Function AsString() As String

                ' This packs the QDBI record the same way as HPStruct.AsString, giving 135
                ' characters.
                Try

                    'create output byte array
                    Dim bAryOut() As Byte
                    'get size of passed in record
                    Dim lRecordSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    'size output array and input array - NOTE, also structure variable 
                    ReDim bAryOut(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    'get the pointer to some unmanaged memory
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lRecordSize)
                    'copy the structure to the unmanaged memory, and this will also do something about the byte ordering.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuf, True)
                        'copy the unmanaged memory to the managed memory byte aray
                        Runtime.InteropServices.Marshal.Copy(ptrBuf, bAryOut, 0, lRecordSize)
                        'release unmanaged memory
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                    End Try
                    'get string from byte arrayate out array 
                    '
                    Return ByteArrayToString(bAryOut)
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            '
            ''' <summary>
            ''' Returns the structure from a string containing the data
            ''' </summary>
            ''' <param name="str">The string containing the data exactly as a structure 
            ''' would be laid out in memory, in the same byte order</param>
            ''' <returns>The structure containing the data</returns>
            ''' <remarks>This function can raise known and unknown exceptions.  The known exceptions include:
            ''' </remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    ' As in HPStruct, the read width comes from the structure type, not from this
                    ' value.
                    Dim lRecordSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    'get a pointer to unmanaged memory
                    Dim sPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lRecordSize)))
                    'copy the data in the unmanaged memory pointer to this structure.
                    Dim l As New QDBIStruct
                    ' The same rule applies here with a 135-byte QDBI record: str is expected in
                    ' stored layout, and a shorter one is padded with spaces to that length.
                    l = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(sPtr, Me.GetType), QDBIStruct)
                    'free the memory
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(sPtr)
                    'return the populated structure
                    Return l
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Does a byte to character conversion (returns a string represenation of the 
            ''' passed in byte array
            ''' </summary>
            ''' <param name="byteArray">The arrary of bytes to convert</param>
            ''' <returns>The sring from the passed in byte array</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    'get length of variable, NOTE - assumes byte array length is the correct size!
                    Dim lVarLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    'just in case we'll guard against a null array being passed in!
                    If byteArray Is Nothing Then Return New String(Space(1), lVarLen)
                    'build the string
                    Dim sReturn As New System.Text.StringBuilder
                    For Each bt As Byte In byteArray
                        ' Each byte becomes one character through Chr, so a 135-byte record yields
                        ' a 135-character string. Values above 127 depend on the current ANSI code
                        ' page.
                        sReturn.Append(Chr(bt))
                    Next bt
                    'return the string we just built!
                    Return sReturn.ToString
                Catch eX As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Converts a string to a byte array
            ''' </summary>
            ''' <param name="str">The string to convert to a byte array</param>
            ''' <returns>The byte array from the passed in string</returns>
            ''' <remarks>Uses the UnicodeEncoding object to convert the str to a byte array
            ''' </remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' This gives two bytes per character, so a 135-character QDBI record becomes
                    ' 270 bytes. That is twice the width ByteArrayToString expects.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch eX As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_REQ_PRESET.  message>" & eX.Message.ToString & "<stacktrace>" & eX.StackTrace.ToString)
                End Try

            End Function
        End Structure
    End Structure

    Partial Public Structure D_RULE_DETAIL : Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' This is not part of the stored record and is not marshalled by either storage layout. It
        ''' holds data only while the structure is in memory.
        ''' </summary>
        Public Tag As Object                                               'For storing indices on the way to sorting for load into a TreeView of application-defined structures, used with caution.
        Public ExtraData As Dictionary(Of String, Object)                  'For storing extra data on the way to sorting for load into a TreeView of application-defined structures, used with caution.
        ''' <summary>
        ''' Nothing in the shown code sets or clears this flag. The owner of the instance is
        ''' expected to maintain it.
        ''' </summary>
        Public IsDirty As Boolean                                          ' Flag to mark modifications.
        ''' <summary>
        ''' The stored field order begins here. The trailing comments give each field's offset and
        ''' encoding, and date and time fields are decoded per storage format.
        ''' </summary>
        Public RdtDiNo As String    '001#0,dash2   
        Public RdtRuleType As String    '003#0   
        Public RdtRuleId As String      '005#0   
        Public RdtRuleField As String   '011#0   
        Public RdtQualifier As String   '015#0   
        Public RdtOperator As String    '018#0   
        Public RdtLoValue As String     '020#0   
        Public RdtHiValue As String     '024#0   
        Public RdtParmData50 As String      '028#0   
        Public RdtAuditId As String     '078#0   
        Public RdtAuditDate As Date     '082#0,date   
        Public RdtAuditTime As Integer  '086#0,time   
        '
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These are shared across all D_RULE_DETAIL values, one scratch record per storage format.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        '
        Public Sub New(ByVal dummy As String)

            ' Structures cannot declare a parameterless Sub New, so this one takes an argument it
            ' never reads. Tag and ExtraData are Nothing on any instance made without this
            ' constructor, for example through a default value.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        '
    End Structure
End Class
