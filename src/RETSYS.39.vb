' Converts D_UT_RET_DETAIL records between fixed-width text and typed field values, for two stored
' layouts picked by a format string. Public FromString chooses the layout and marshals the text
' onto HPStruct or QDBIStruct through unmanaged memory, so each character lands in the matching
' fixed-size char array. It then turns each array into a string, number or date with QSSHPNET
' converters. The parsed struct is kept in sHPInt or sQDBIInt, which each call overwrites, and the
' IMasterfileRetriever members only forward to AsString and FromString. Any failure shows a
' message box and is rethrown as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

    Partial Public Structure D_UT_RET_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "D_UT_RET_DETAIL for HP3000"
        ''' <summary>
        ''' Field order and SizeConst widths set the position of every field in the record text:
        ''' UtrdSsn0 takes character 0, UtrdSsn characters 1 to 9, UtrdSsn02 character 10, and so
        ''' on, so reordering or resizing one field shifts every later field. Amounts here are 4
        ''' characters wide, against 8 in QDBIStruct, and are decoded with COMP3ToVar rather than as
        ''' text.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend UtrdSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdSsn02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend UtrdSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRepMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetAcctCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdServMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdServYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetPayCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdPayGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdAdjGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdTaxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetContCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdRetContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdBoContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdRetTsAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdVdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdFund() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdExemptFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdOther401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdUsrsType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdEeTs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdAuditTime() As Char

            ''' <summary>
            ''' Produces the record text by marshalling this structure into an unmanaged buffer of
            ''' Marshal.SizeOf(Me) bytes, copying that buffer into a byte array and mapping each
            ''' byte to one character; it is the reverse of FromString below.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StrLen As Integer = Marshal.SizeOf(Me)
                    ' An upper bound of SizeOf - 1 gives an array of exactly SizeOf bytes, the
                    ' count Marshal.Copy fills.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(StrLen)
                    Try
                        ' Each char array is written at its fixed offset, so every array that is
                        ' set must hold exactly its SizeConst length, since ByValArray marshalling
                        ' throws when an embedded array's length does not match the declared size.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, StrLen)
                        ' Memory from AllocHGlobal is freed after the bytes have been copied into arr,
                        ' or when either call throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box appears before rethrowing, so a failure shows one box here
                    ' and another in any caller that catches in the same way, such as public
                    ' FromString; the new ApplicationException carries only the text, not the
                    ' original exception as InnerException.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses record text into a new HPStruct without changing Me, which supplies only the
            ''' size and type. The ANSI copy gives one byte per character, so the nth character of
            ''' str fills the nth byte of the layout; characters beyond the record length are copied
            ''' but never read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim StrLen As Integer = Marshal.SizeOf(Me)
                    ' When str is Nothing it is passed on unpadded, since PadRight cannot be
                    ' called on Nothing.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrLen)))
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes, 104, from the ANSI copy of
                    ' str, so a shorter str is first padded with spaces to the whole record.
                    FromString = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' The unmanaged copy is released only after PtrToStructure returns, because
                    ' the structure is read from it.
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to Chr(b), one character per byte, so the string length always equals
            ''' the byte count; a Nothing array instead yields a run of spaces as long as the
            ''' HPStruct layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' sHPInt is read from a Shared method, so it is shared storage; its marshalled
                    ' size sets the blank length whichever structure made the call.
                    Dim intNum As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), intNum)
                    Else
                        ByteArrayToString = ""
                        Dim b As Byte
                        For Each b In byteArray
                            ' Repeated concatenation builds a new string for every byte, so the
                            ' work grows with the square of the record length.
                            ByteArrayToString = ByteArrayToString & Chr(b).ToString
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, two bytes per character, so the output is twice the
            ''' string length and does not follow the one-byte-per-character layout used by AsString
            ''' and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim st As New UnicodeEncoding
                    StringToByteArray = st.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

        ''' <summary>
        ''' Builds a new D_UT_RET_DETAIL from record text. The format string, trimmed and
        ''' upper-cased, selects the QDBI layout only when it equals QDBI (so " qdbi " also
        ''' matches); every other value, including an unrecognised one, uses the HP layout. Both
        ''' branches fill the same public fields but with different widths and decoders. The result
        ''' is a fresh value; Me changes only through the sQDBIInt or sHPInt field it reassigns.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_UT_RET_DETAIL
            Try
                Dim RetDetail As New D_UT_RET_DETAIL(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt keeps this parsed record until the next QDBI call overwrites
                        ' it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Ssn is read as an unsigned number with 0 decimal places and turned back
                        ' into text, whereas the HP branch keeps it as text; this branch never
                        ' sets UtrdSsn0, UtrdSsn02 or UtrdSsn2, so those keep whatever New
                        ' D_UT_RET_DETAIL(Nothing) gave them.
                        RetDetail.UtrdSsn = CStr(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.UtrdSsn), 0))
                        RetDetail.UtrdRepYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.UtrdRepYear), "XX")
                        RetDetail.UtrdRepMonth = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdRepMonth))
                        RetDetail.UtrdWrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdWrNo))
                        ' UtrdDiNo is 3 characters in this layout and goes through DeflateString
                        ' with 2 and "0", while the HP branch reads 2 characters as plain text.
                        RetDetail.UtrdDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.UtrdDiNo), 2, "0", True)
                        RetDetail.UtrdSeqNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.UtrdSeqNo), 0))
                        RetDetail.UtrdRetAcctCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdRetAcctCode))
                        RetDetail.UtrdServMonth = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdServMonth))
                        RetDetail.UtrdServYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.UtrdServYear), "XX")
                        RetDetail.UtrdRetPayCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdRetPayCode))
                        RetDetail.UtrdPayGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdPayGross), 2))
                        RetDetail.UtrdAdjGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdAdjGross), 2))
                        RetDetail.UtrdTaxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdTaxGross), 2))
                        RetDetail.UtrdRetContCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdRetContCode))
                        RetDetail.UtrdRetContAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdRetContAmt), 2))
                        RetDetail.UtrdBoContAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdBoContAmt), 2))
                        RetDetail.UtrdRetTsAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdRetTsAmt), 2))
                        RetDetail.UtrdRate = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdRate), 2))
                        RetDetail.UtrdUnits = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UtrdUnits), 2))
                        RetDetail.UtrdRetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdRetSystem))
                        RetDetail.UtrdVdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdVdNo))
                        RetDetail.UtrdFund = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdFund))
                        RetDetail.UtrdExemptFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdExemptFlag))
                        RetDetail.UtrdOther401k = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdOther401k))
                        RetDetail.UtrdUsrsType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdUsrsType))
                        RetDetail.UtrdEeTs = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdEeTs))
                        RetDetail.UtrdAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtrdAuditId))
                        ' Audit date and time are decoded as unsigned numbers in this layout,
                        ' against COMPToVBDate and COMPToVar in the HP branch.
                        RetDetail.UtrdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.UtrdAuditDate))
                        RetDetail.UtrdAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.UtrdAuditTime), 0))
                    Case Else
                        ' sHPInt, shared storage as noted in ByteArrayToString, is overwritten by
                        ' each parsed HP record, so all callers share one copy.
                        sHPInt = sHPInt.FromString(str)
                        RetDetail.UtrdSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdSsn0))
                        RetDetail.UtrdSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdSsn))
                        RetDetail.UtrdSsn02 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdSsn02))
                        RetDetail.UtrdSsn2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdSsn2))
                        RetDetail.UtrdRepYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdRepYear))
                        RetDetail.UtrdRepMonth = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdRepMonth))
                        RetDetail.UtrdWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdWrNo))
                        RetDetail.UtrdDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdDiNo))
                        ' UtrdSeqNo's 2 characters are decoded by COMPToVar with 0 decimals and
                        ' narrowed with CInt, rather than read as text as in most other fields.
                        RetDetail.UtrdSeqNo = CInt(QSSHPNET.COMPToVar(New String(sHPInt.UtrdSeqNo), 0))
                        RetDetail.UtrdRetAcctCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdRetAcctCode))
                        RetDetail.UtrdServMonth = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdServMonth))
                        RetDetail.UtrdServYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdServYear))
                        RetDetail.UtrdRetPayCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdRetPayCode))
                        ' Each 4-character amount goes through COMP3ToVar with arguments 5 and 2
                        ' and then CDbl; the QDBI branch reads the same fields from 8 characters.
                        RetDetail.UtrdPayGross = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdPayGross), 5, 2))
                        RetDetail.UtrdAdjGross = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdAdjGross), 5, 2))
                        RetDetail.UtrdTaxGross = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdTaxGross), 5, 2))
                        RetDetail.UtrdRetContCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdRetContCode))
                        RetDetail.UtrdRetContAmt = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdRetContAmt), 5, 2))
                        RetDetail.UtrdBoContAmt = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdBoContAmt), 5, 2))
                        RetDetail.UtrdRetTsAmt = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdRetTsAmt), 5, 2))
                        RetDetail.UtrdRate = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdRate), 5, 2))
                        RetDetail.UtrdUnits = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.UtrdUnits), 5, 2))
                        RetDetail.UtrdRetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdRetSystem))
                        RetDetail.UtrdVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdVdNo))
                        RetDetail.UtrdFund = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdFund))
                        RetDetail.UtrdExemptFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdExemptFlag))
                        RetDetail.UtrdOther401k = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdOther401k))
                        RetDetail.UtrdUsrsType = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdUsrsType))
                        RetDetail.UtrdEeTs = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdEeTs))
                        RetDetail.UtrdAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtrdAuditId))
                        RetDetail.UtrdAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.UtrdAuditDate))
                        RetDetail.UtrdAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.UtrdAuditTime), 0))
                End Select
                FromString = RetDetail
            Catch ex As Exception
                ' A failure raised inside HPStruct.FromString or a QDBI parse has already shown
                ' its own box, so the user sees a second one here and the rethrown message nests
                ' the first one's text.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises this instance through AsString(DataFormatString); the obj argument is not
        ''' read, so it must be called on the value that is to be written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new D_UT_RET_DETAIL boxed as IMasterfileRetriever; the instance it is called
        ''' on supplies no field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "D_UT_RET_DETAIL for Quantum"
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Quantum layout: field order and widths fix each character's position, and the widths
            ''' declared here add up to 144 characters; there is no Ssn0, Ssn02 or Ssn2 slot, and
            ''' numeric fields take wider text forms than in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend UtrdSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRepMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend UtrdDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetAcctCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdServMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdServYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetPayCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdPayGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdAdjGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdTaxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetContCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdRetContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdBoContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdRetTsAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UtrdRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdVdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UtrdFund() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdExemptFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdOther401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdUsrsType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtrdEeTs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtrdAuditTime() As Char

            ''' <summary>
            ''' Uses the same unmanaged round trip as HPStruct.AsString, giving one character per
            ''' marshalled byte of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StrLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(StrLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, StrLen)
                    Finally
                        ' Freed in Finally so the buffer is released even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure

End Class
