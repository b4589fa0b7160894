Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
Partial Public Structure M_PAY_BATCH_DEF : Implements TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' This fills a new record from one stored string and leaves the current instance unchanged.
    ''' The caller uses the returned value.
    ''' </summary>
    Public Function FromString(str As String, DataFormatString As String) As M_PAY_BATCH_DEF
        Try
            ' The loops below write indexes 0 to 19 of PbdFieldNo and PbdFieldValue, so tmp must
            ' come from a constructor that allocates both arrays. VBFixedArray only records the
            ' bound and does not create the array. If either array is Nothing, the first indexed
            ' write throws and ends up in the Catch block.
            Dim tmp As New M_PAY_BATCH_DEF(Nothing)
            ' The format name is trimmed and upper-cased before matching, so " qdbi " selects the
            ' QDBI layout. Any other value, including a blank one, falls through to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' The parsed layout is held in a Shared field, so every instance and every
                    ' call uses the same buffer. Each value is read out into tmp before the method
                    ' returns.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' field(0) Left, Text, DBKey
                    tmp.PbdRefDist = QSSHPNET.DeflateString(sQDBIInt.PbdRefDist, 2, "0", True)
                    ' field(1) Left, Text, DBKey
                    tmp.PbdRefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PbdRefYear, "XX")
                    ' field(2) Left, Text
                    tmp.PbdCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdCode)
                    ' field(3) Left, Text
                    tmp.PbdSite = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdSite)
                    ' field(4) Left, Text
                    tmp.PbdAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdAcctclass)
                    ' field(5) Left, Text
                    tmp.PbdRateType = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdRateType)
                    ' field(6) Right, Numeric, Signed
                    tmp.PbdRegularRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PbdRegularRate, 2)
                    ' field(7) Right, Numeric, Signed
                    tmp.PbdDegreeRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PbdDegreeRate, 2)
                    ' field(8) Right, Numeric, Signed
                    tmp.PbdCertifiedRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PbdCertifiedRate, 2)
                    ' field(9) Right, Numeric, Signed
                    tmp.PbdHoursDay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PbdHoursDay, 2)
                    ' field(10) Left, Text
                    tmp.PbdAllowOveride = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdAllowOveride)
                    ' field(11) Left, Text
                    tmp.PbdRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdRfu)
                    ' field(12) Left, Text
                    tmp.PbdStatDedProfile = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdStatDedProfile)
                    ' field(13) Left, Text
                    tmp.PbdPayType = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdPayType)
                    ' field(14) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_1, 0)
                    ' field(15) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_2, 0)
                    ' field(16) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_3, 0)
                    ' field(17) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_4, 0)
                    ' field(18) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_5, 0)
                    ' field(19) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_6, 0)
                    ' field(20) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_7, 0)
                    ' field(21) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_8, 0)
                    ' field(22) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_9, 0)
                    ' field(23) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_10, 0)
                    ' field(24) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_11, 0)
                    ' field(25) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_12, 0)
                    ' field(26) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(12) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_13, 0)
                    ' field(27) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(13) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_14, 0)
                    ' field(28) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(14) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_15, 0)
                    ' field(29) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(15) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_16, 0)
                    ' field(30) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(16) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_17, 0)
                    ' field(31) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(17) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_18, 0)
                    ' field(32) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(18) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_19, 0)
                    ' field(33) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(19) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdFieldNo_20, 0)
                    ' field(34) Left, Text
                    tmp.PbdFieldValue(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_1)
                    ' field(35) Left, Text
                    tmp.PbdFieldValue(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_2)
                    ' field(36) Left, Text
                    tmp.PbdFieldValue(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_3)
                    ' field(37) Left, Text
                    tmp.PbdFieldValue(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_4)
                    ' field(38) Left, Text
                    tmp.PbdFieldValue(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_5)
                    ' field(39) Left, Text
                    tmp.PbdFieldValue(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_6)
                    ' field(40) Left, Text
                    tmp.PbdFieldValue(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_7)
                    ' field(41) Left, Text
                    tmp.PbdFieldValue(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_8)
                    ' field(42) Left, Text
                    tmp.PbdFieldValue(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_9)
                    ' field(43) Left, Text
                    tmp.PbdFieldValue(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_10)
                    ' field(44) Left, Text
                    tmp.PbdFieldValue(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_11)
                    ' field(45) Left, Text
                    tmp.PbdFieldValue(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_12)
                    ' field(46) Left, Text
                    tmp.PbdFieldValue(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_13)
                    ' field(47) Left, Text
                    tmp.PbdFieldValue(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_14)
                    ' field(48) Left, Text
                    tmp.PbdFieldValue(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_15)
                    ' field(49) Left, Text
                    tmp.PbdFieldValue(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_16)
                    ' field(50) Left, Text
                    tmp.PbdFieldValue(16) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_17)
                    ' field(51) Left, Text
                    tmp.PbdFieldValue(17) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_18)
                    ' field(52) Left, Text
                    tmp.PbdFieldValue(18) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_19)
                    ' field(53) Left, Text
                    tmp.PbdFieldValue(19) = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdFieldValue_20)
                    ' field(54) Left, Text
                    tmp.PbdAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.PbdAuditId)
                    ' field(55) Left, Date
                    tmp.PbdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PbdAuditDate)
                    ' field(56) Right, Numeric, Unsigned
                    tmp.PbdAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PbdAuditTime, 0)

                ' The HP layout is the default. The two branches differ only in how the key, rate,
                ' audit date and audit time fields are decoded; the text fields and the
                ' field-number arrays use the same calls in both.
                Case Else
                    ' HP
                    sHPInt = sHPInt.FromString(str)
                    ' field(0) Left, Text, DBKey
                    tmp.PbdRefDist = QSSHPNET.HPStrToVBStr(sHPInt.PbdRefDist)
                    ' field(1) Left, Text, DBKey
                    tmp.PbdRefYear = QSSHPNET.HPStrToVBStr(sHPInt.PbdRefYear)
                    ' field(2) Left, Text
                    tmp.PbdCode = QSSHPNET.HPStrToVBStr(sHPInt.PbdCode)
                    ' field(3) Left, Text
                    tmp.PbdSite = QSSHPNET.HPStrToVBStr(sHPInt.PbdSite)
                    ' field(4) Left, Text
                    tmp.PbdAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.PbdAcctclass)
                    ' field(5) Left, Text
                    tmp.PbdRateType = QSSHPNET.HPStrToVBStr(sHPInt.PbdRateType)
                    ' field(6) Right, Numeric, Signed
                    tmp.PbdRegularRate = QSSHPNET.COMP3ToVar(sHPInt.PbdRegularRate, 5, 2)
                    ' field(7) Right, Numeric, Signed
                    tmp.PbdDegreeRate = QSSHPNET.COMP3ToVar(sHPInt.PbdDegreeRate, 5, 2)
                    ' field(8) Right, Numeric, Signed
                    tmp.PbdCertifiedRate = QSSHPNET.COMP3ToVar(sHPInt.PbdCertifiedRate, 5, 2)
                    ' field(9) Right, Numeric, Signed
                    tmp.PbdHoursDay = QSSHPNET.COMP3ToVar(sHPInt.PbdHoursDay, 5, 2)
                    ' field(10) Left, Text
                    tmp.PbdAllowOveride = QSSHPNET.HPStrToVBStr(sHPInt.PbdAllowOveride)
                    ' field(11) Left, Text
                    tmp.PbdRfu = QSSHPNET.HPStrToVBStr(sHPInt.PbdRfu)
                    ' field(12) Left, Text
                    tmp.PbdStatDedProfile = QSSHPNET.HPStrToVBStr(sHPInt.PbdStatDedProfile)
                    ' field(13) Left, Text
                    tmp.PbdPayType = QSSHPNET.HPStrToVBStr(sHPInt.PbdPayType)
                    ' field(14) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(0) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_1, 0)
                    ' field(15) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(1) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_2, 0)
                    ' field(16) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(2) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_3, 0)
                    ' field(17) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(3) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_4, 0)
                    ' field(18) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(4) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_5, 0)
                    ' field(19) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(5) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_6, 0)
                    ' field(20) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(6) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_7, 0)
                    ' field(21) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(7) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_8, 0)
                    ' field(22) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(8) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_9, 0)
                    ' field(23) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(9) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_10, 0)
                    ' field(24) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(10) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_11, 0)
                    ' field(25) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(11) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_12, 0)
                    ' field(26) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(12) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_13, 0)
                    ' field(27) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(13) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_14, 0)
                    ' field(28) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(14) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_15, 0)
                    ' field(29) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(15) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_16, 0)
                    ' field(30) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(16) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_17, 0)
                    ' field(31) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(17) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_18, 0)
                    ' field(32) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(18) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_19, 0)
                    ' field(33) Right, Numeric, Unsigned
                    tmp.PbdFieldNo(19) = QSSHPNET.HPUnsignedNumToVar(sHPInt.PbdFieldNo_20, 0)
                    ' field(34) Left, Text
                    tmp.PbdFieldValue(0) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_1)
                    ' field(35) Left, Text
                    tmp.PbdFieldValue(1) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_2)
                    ' field(36) Left, Text
                    tmp.PbdFieldValue(2) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_3)
                    ' field(37) Left, Text
                    tmp.PbdFieldValue(3) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_4)
                    ' field(38) Left, Text
                    tmp.PbdFieldValue(4) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_5)
                    ' field(39) Left, Text
                    tmp.PbdFieldValue(5) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_6)
                    ' field(40) Left, Text
                    tmp.PbdFieldValue(6) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_7)
                    ' field(41) Left, Text
                    tmp.PbdFieldValue(7) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_8)
                    ' field(42) Left, Text
                    tmp.PbdFieldValue(8) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_9)
                    ' field(43) Left, Text
                    tmp.PbdFieldValue(9) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_10)
                    ' field(44) Left, Text
                    tmp.PbdFieldValue(10) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_11)
                    ' field(45) Left, Text
                    tmp.PbdFieldValue(11) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_12)
                    ' field(46) Left, Text
                    tmp.PbdFieldValue(12) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_13)
                    ' field(47) Left, Text
                    tmp.PbdFieldValue(13) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_14)
                    ' field(48) Left, Text
                    tmp.PbdFieldValue(14) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_15)
                    ' field(49) Left, Text
                    tmp.PbdFieldValue(15) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_16)
                    ' field(50) Left, Text
                    tmp.PbdFieldValue(16) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_17)
                    ' field(51) Left, Text
                    tmp.PbdFieldValue(17) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_18)
                    ' field(52) Left, Text
                    tmp.PbdFieldValue(18) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_19)
                    ' field(53) Left, Text
                    tmp.PbdFieldValue(19) = QSSHPNET.HPStrToVBStr(sHPInt.PbdFieldValue_20)
                    ' field(54) Left, Text
                    tmp.PbdAuditId = QSSHPNET.HPStrToVBStr(sHPInt.PbdAuditId)
                    ' field(55) Left, Date
                    tmp.PbdAuditDate = QSSHPNET.COMPToVBDate(sHPInt.PbdAuditDate)
                    ' field(56) Right, Numeric, Unsigned
                    tmp.PbdAuditTime = QSSHPNET.COMPToVar(sHPInt.PbdAuditTime, 0)

                    ' end select
            End Select
            ' The result is assigned only after every field converts. On any failure no partly
            ' filled record is returned.
            FromString = tmp

        Catch ex As Exception
            ' A modal message box is shown before the exception is thrown, so the caller does not
            ' regain control until it is dismissed.
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAY_BATCH_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            ' Callers always receive ApplicationException, whatever the original error type was.
            ' The original exception is not attached as the inner exception, so only its message
            ' and stack trace text survive, embedded in this message.
            Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAY_BATCH_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
    End Function

    ''' <summary>
    ''' This hands off to AsString with the same format name. Text written under one format must be
    ''' read back with that same format name in StringToObject, because the two layouts decode the
    ''' same fields differently.
    ''' </summary>
    Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' The return value is this structure boxed as the interface, so changes made through the
    ''' returned object do not reach the instance that parsed it.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
        Return FromString(str, DataFormatString)
    End Function

                         ' set the specific report instances
End Structure
End Class
