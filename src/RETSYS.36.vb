' Parses one fixed-width transaction record into a D_STRS_TRANS, using one of two raw byte layouts
' chosen by a format string. Each layout is a private structure of fixed-size character arrays,
' filled by marshaling a padded ANSI copy of the input string onto it. The public FromString then
' converts each raw field into the outer structure's values through QSSHPNET helpers. The raw
' layout is kept in sHPInt or sQDBIInt and overwritten on every parse. ObjectToString and
' StringToObject expose the text-to-record and record-to-text conversions through
' IMasterfileRetriever.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class RETSYS

    Partial Public Structure D_STRS_TRANS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Raw layout for the default format. The SizeConst values add up to 102 elements, and
        ''' AsString and FromString treat each element as one ANSI byte. So this is the record
        ''' width, and it is also the width FromString pads its input to.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Declaration order fixes each field's byte offset: DstSsn0 sits at 0, DstSsn at 1,
            ''' DstSsn02 at 10 and DstSsn2 at 11. Resizing or reordering any field shifts every
            ''' field after it and misreads the rest of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DstSsn0() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend DstSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DstSsn02() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend DstSsn2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRepYear() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRepMonth() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstWrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstDiNo() As Char

            ''' <summary>
            ''' This 2-byte field is read as binary by COMPToVar with no decimals, not as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstSeqNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstStatus() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstMembCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetAcctCode() As Char

            ''' <summary>
            ''' These 4 bytes are read by COMPToVar with 2 decimals. The next 4-byte amount fields
            ''' go through COMP3ToVar instead, so width alone does not tell which decoder applies.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstRetBaseSalary() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetPayCode() As Char

            ''' <summary>
            ''' This field and the other 4-byte amounts and rates are decoded by COMP3ToVar with
            ''' arguments 5 and 2, as the public FromString shows.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstRetGross() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstRetRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstUnits() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetContCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstRetContAmt() As Char

            ''' <summary>
            ''' The service and audit date fields are decoded by COMPToVBDate, not read as date
            ''' text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstServBeganDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstServEndedDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstBoContRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstBoContAmt() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstCcClassCode() As Char

            ''' <summary>
            ''' These 6 bytes are the only numeric field here decoded as unsigned text, by
            ''' HPUnsignedNumToVar with 2 decimals.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend DstCcBaseHours() As Char

            ''' <summary>
            ''' Copies the structure into a newly allocated unmanaged buffer of its marshaled size,
            ''' copies that buffer into a managed byte array, and turns each byte into one
            ''' character. This is the reverse of FromString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The Finally below frees this buffer even when StructureToPtr or Copy throws,
                    ' so it is not leaked.
                    Dim pThis As IntPtr = Marshal.AllocHGlobal(DataSize)
                    Try
                        Marshal.StructureToPtr(Me, pThis, True)
                        Marshal.Copy(pThis, byteArray, 0, DataSize)
                    Finally
                        Marshal.FreeHGlobal(pThis)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The failure is shown to the user and then rethrown as an
                    ' ApplicationException. That exception carries the original message and stack
                    ' trace only as text.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' This function populates a record structure with the data in the passed string.
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Returns a new HPStruct read from str and leaves this instance unchanged, so
                ' callers must assign the result. A shorter str is padded with spaces to the full
                ' record width, because PtrToStructure reads that many bytes from the ANSI copy.
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unpadded. Any other string is padded on the right with
                    ' spaces to the record width, so "123" becomes "123" followed by 99 spaces,
                    ' for 102 bytes in all.
                    Dim pThis As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(DataSize)))
                    ' [GetType] is this structure's own type, so the bytes are laid out using the
                    ' field order and sizes declared above.
                    Dim hps As HPStruct = CType(Marshal.PtrToStructure(pThis, [GetType]), HPStruct)
                    Marshal.FreeHGlobal(pThis)
                    Return hps
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' Convert byte array to string.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The width of sHPInt is used only for the Nothing case, which returns that
                    ' many spaces, 102 for this layout, instead of failing.
                    Dim totalSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), totalSize)
                        Exit Function
                    End If
                    Dim retVal As String = ""
                    ' Each byte becomes one character through Chr. Byte values above 127 are
                    ' mapped through the current ANSI code page, so the string length always
                    ' equals the byte count.
                    For Each b In byteArray
                        retVal = retVal + Chr(b).ToString
                    Next b
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' Convert string to byte array.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character in little-endian order. Its
                    ' output is therefore twice as long as the one-byte-per-character form that
                    ' AsString and FromString use.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Raw layout for the QDBI format. Its SizeConst values add up to 189 elements. Most
            ''' numeric fields are wider than in HPStruct, and the layout ends with fields that
            ''' HPStruct lacks.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend DstSsn() As Char

            ''' <summary>
            ''' The year takes 4 characters here against 2 in HPStruct. It is converted by
            ''' QDBIYearToVBStr with "XX" as its second argument.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstRepYear() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRepMonth() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstWrNo() As Char

            ''' <summary>
            ''' The 3 characters here are shrunk to the 2-character DstDiNo by DeflateString, with
            ''' "0" as the fill character.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DstDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstSeqNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstStatus() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstMembCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetAcctCode() As Char

            ''' <summary>
            ''' Amounts in this layout are 8 or 9 characters and go through QDBISignedNumToVar. The
            ''' matching HPStruct fields are 4 bytes and go through COMPToVar or COMP3ToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend DstRetBaseSalary() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetPayCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstRetGross() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstRetRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstUnits() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetContCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstRetContAmt() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstServBeganDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstServEndedDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstBoContRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstBoContAmt() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstCcClassCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend DstCcBaseHours() As Char

            ''' <summary>
            ''' From here on the fields exist only in this layout. A record parsed through the
            ''' default branch leaves the matching D_STRS_TRANS fields unset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstExtValidFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstRetRateNew() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DstBoContRateNew() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DstRetSystem() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstExpectPayPeriod() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstServiceType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstEarningsType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DstTimeBase() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend DstHoursPerDay() As Char

            ' Convert structure to string.
            ' This code is generic and so you can just copy it without modification.
            Friend Function AsString() As String
                ' Works the same way as HPStruct.AsString. It is sized by Marshal.SizeOf(Me), so
                ' it yields the 189-element QDBI width.
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pThis As IntPtr = Marshal.AllocHGlobal(DataSize)
                    Try
                        Marshal.StructureToPtr(Me, pThis, True)
                        Marshal.Copy(pThis, byteArray, 0, DataSize)
                    Finally
                        Marshal.FreeHGlobal(pThis)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The message names D_STRS_TRANS, not QDBIStruct, so it does not show which
                    ' raw layout failed.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ' This function populates a record structure with the data in the passed string.
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_STRS_TRANS
            Try
                ' The result starts as a new structure, so values from a previous parse are never
                ' carried over. Fields the chosen branch does not set keep what this constructor
                ' gives them.
                Dim hps As New D_STRS_TRANS(Nothing)
                ' Trim and UCase make " qdbi " match "QDBI". Every other value, including an empty
                ' or Nothing format string, falls through to the default HPStruct layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The inner FromString returns a new raw structure rather than filling the
                        ' existing one. It has to be assigned back into sQDBIInt, which replaces
                        ' the previously parsed raw record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        hps.DstSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.DstSsn)
                        ' The QDBI layout has a single SSN, so DstSsn2 is filled from that same
                        ' field. DstSsn0 and DstSsn02 are left unset in this branch.
                        hps.DstSsn2 = QSSHPNET.HPStrToVBStr(sQDBIInt.DstSsn)
                        hps.DstRepYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.DstRepYear, "XX")
                        hps.DstRepMonth = QSSHPNET.HPStrToVBStr(sQDBIInt.DstRepMonth)
                        hps.DstWrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DstWrNo)
                        hps.DstDiNo = QSSHPNET.DeflateString(sQDBIInt.DstDiNo, 2, "0", True)
                        ' In QDBI the 4-character sequence number is unsigned text with no
                        ' decimals. The default branch reads a 2-byte binary value instead.
                        hps.DstSeqNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DstSeqNo, 0)
                        hps.DstStatus = QSSHPNET.HPStrToVBStr(sQDBIInt.DstStatus)
                        hps.DstMembCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DstMembCode)
                        hps.DstRetAcctCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DstRetAcctCode)
                        ' The 2 passed to QDBISignedNumToVar is the decimal count used for the
                        ' amounts in this branch.
                        hps.DstRetBaseSalary = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstRetBaseSalary, 2)
                        hps.DstRetPayCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DstRetPayCode)
                        hps.DstRetGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstRetGross, 2)
                        hps.DstRetRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstRetRate, 2)
                        hps.DstUnits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstUnits, 2)
                        hps.DstRetContCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DstRetContCode)
                        hps.DstRetContAmt = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstRetContAmt, 2)
                        ' QDBI dates are unsigned number text converted by HPUnsignedNumToVBDate.
                        ' The default branch uses COMPToVBDate on binary fields instead.
                        hps.DstServBeganDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DstServBeganDate)
                        hps.DstServEndedDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DstServEndedDate)
                        hps.DstBoContRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstBoContRate, 2)
                        hps.DstBoContAmt = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstBoContAmt, 2)
                        hps.DstAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DstAuditId)
                        hps.DstAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DstAuditDate)
                        hps.DstAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DstAuditTime, 0)
                        hps.DstCcClassCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DstCcClassCode)
                        hps.DstCcBaseHours = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstCcBaseHours, 2)
                        hps.DstExtValidFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DstExtValidFlag)
                        ' The two New rate fields are read with 7 decimals, unlike the 2 decimals
                        ' used for DstRetRate and DstBoContRate.
                        hps.DstRetRateNew = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstRetRateNew, 7)
                        hps.DstBoContRateNew = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstBoContRateNew, 7)
                        hps.DstRetSystem = QSSHPNET.HPStrToVBStr(sQDBIInt.DstRetSystem)
                        hps.DstExpectPayPeriod = QSSHPNET.HPStrToVBStr(sQDBIInt.DstExpectPayPeriod)
                        hps.DstServiceType = QSSHPNET.HPStrToVBStr(sQDBIInt.DstServiceType)
                        hps.DstEarningsType = QSSHPNET.HPStrToVBStr(sQDBIInt.DstEarningsType)
                        hps.DstTimeBase = QSSHPNET.HPStrToVBStr(sQDBIInt.DstTimeBase)
                        ' Hours per day is the last QDBI field, read as a signed number with 2
                        ' decimals.
                        hps.DstHoursPerDay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DstHoursPerDay, 2)
                    Case Else
                        ' Assigning the result back into sHPInt replaces the previously parsed
                        ' default-layout record. This branch never fills the QDBI-only fields.
                        sHPInt = sHPInt.FromString(str)
                        hps.DstSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.DstSsn0)
                        hps.DstSsn = QSSHPNET.HPStrToVBStr(sHPInt.DstSsn)
                        hps.DstSsn02 = QSSHPNET.HPStrToVBStr(sHPInt.DstSsn02)
                        hps.DstSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.DstSsn2)
                        hps.DstRepYear = QSSHPNET.HPStrToVBStr(sHPInt.DstRepYear)
                        hps.DstRepMonth = QSSHPNET.HPStrToVBStr(sHPInt.DstRepMonth)
                        hps.DstWrNo = QSSHPNET.HPStrToVBStr(sHPInt.DstWrNo)
                        ' Unlike the QDBI branch, DstDiNo is copied as plain text with no width
                        ' change, since both sides are 2 characters.
                        hps.DstDiNo = QSSHPNET.HPStrToVBStr(sHPInt.DstDiNo)
                        hps.DstSeqNo = QSSHPNET.COMPToVar(sHPInt.DstSeqNo, 0)
                        hps.DstStatus = QSSHPNET.HPStrToVBStr(sHPInt.DstStatus)
                        hps.DstMembCode = QSSHPNET.HPStrToVBStr(sHPInt.DstMembCode)
                        hps.DstRetAcctCode = QSSHPNET.HPStrToVBStr(sHPInt.DstRetAcctCode)
                        hps.DstRetBaseSalary = QSSHPNET.COMPToVar(sHPInt.DstRetBaseSalary, 2)
                        hps.DstRetPayCode = QSSHPNET.HPStrToVBStr(sHPInt.DstRetPayCode)
                        ' Gross, rate, units, contribution amount and the BO contribution fields
                        ' all go through COMP3ToVar with the same arguments, 5 and 2.
                        hps.DstRetGross = QSSHPNET.COMP3ToVar(sHPInt.DstRetGross, 5, 2)
                        hps.DstRetRate = QSSHPNET.COMP3ToVar(sHPInt.DstRetRate, 5, 2)
                        hps.DstUnits = QSSHPNET.COMP3ToVar(sHPInt.DstUnits, 5, 2)
                        hps.DstRetContCode = QSSHPNET.HPStrToVBStr(sHPInt.DstRetContCode)
                        hps.DstRetContAmt = QSSHPNET.COMP3ToVar(sHPInt.DstRetContAmt, 5, 2)
                        hps.DstServBeganDate = QSSHPNET.COMPToVBDate(sHPInt.DstServBeganDate)
                        hps.DstServEndedDate = QSSHPNET.COMPToVBDate(sHPInt.DstServEndedDate)
                        hps.DstBoContRate = QSSHPNET.COMP3ToVar(sHPInt.DstBoContRate, 5, 2)
                        hps.DstBoContAmt = QSSHPNET.COMP3ToVar(sHPInt.DstBoContAmt, 5, 2)
                        hps.DstAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DstAuditId)
                        hps.DstAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DstAuditDate)
                        hps.DstAuditTime = QSSHPNET.COMPToVar(sHPInt.DstAuditTime, 0)
                        hps.DstCcClassCode = QSSHPNET.HPStrToVBStr(sHPInt.DstCcClassCode)
                        ' Base hours here are unsigned text with 2 decimals. QDBI reads the same
                        ' field as a signed number.
                        hps.DstCcBaseHours = QSSHPNET.HPUnsignedNumToVar(sHPInt.DstCcBaseHours, 2)
                End Select
                ' The caller receives a copy of hps. The structure this method is called on does
                ' not receive the decoded field values.
                Return hps
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not used. The text comes from this instance's AsString for the given format
        ''' string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The decoded record is returned as a boxed D_STRS_TRANS behind the interface. Callers
            ' must use the returned value, because this instance's decoded fields are not changed
            ' by the call.
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
