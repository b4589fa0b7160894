' Converts bonus-code master records between the structure's typed fields and a fixed-width record
' string, in one of two layouts chosen by a format selector. AsString fills either the sQDBIInt or
' the sHPInt layout field by field, padding strings and putting blanks in place of Nothing, then
' returns that layout as a string. FromString goes the other way: it parses the string into the
' same layout and converts each field back into a fresh structure. The two layouts differ in
' several field widths and in how numbers, the year and the audit date and time are encoded, so a
' string must be read back with the same selector that wrote it. ObjectToString and StringToObject
' route the interface calls to these two methods, and both methods show any failure in a message
' box before rethrowing it.
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    'BONUS CODE
    Partial Public Structure M_BONUS_CODE : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds the record string from the current field values. The layout buffer it fills is
        ''' kept on the instance, so each call overwrites whatever an earlier call left there.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Try


                ' Matching ignores case and surrounding spaces, so " qdbi " picks the QDBI layout.
                ' Every other value, including an empty string, falls through to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        With sQDBIInt
                            ' Each string field follows the same pattern. A value is right-padded
                            ' to the field width and passed on with that width, while Nothing
                            ' becomes an all-space value of the same width, so the layout never
                            ' receives a null. PadRight only lengthens, so a value longer than the
                            ' width reaches the converter at full length. For example, "7" becomes
                            ' "7  " and is inflated to width 3 with "0" as the fill character.
                            If IsNothing(MbcDiNo) = False Then .MbcDiNo = QSSHPNET.InflateString(MbcDiNo.PadRight(3), 3, "0", False) Else .MbcDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' The QDBI year field is four characters wide and is converted with
                            ' the "XXXX" pattern. The other layout stores the year as two plain
                            ' characters.
                            If IsNothing(MbcYrNo) = False Then .MbcYrNo = QSSHPNET.VBStrToQDBIYear(MbcYrNo.PadRight(4), "XXXX") Else .MbcYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            If IsNothing(MbcCode) = False Then .MbcCode = QSSHPNET.VBStrToHPStr(MbcCode.PadRight(6), 6) Else .MbcCode = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If IsNothing(MbcName) = False Then .MbcName = QSSHPNET.VBStrToHPStr(MbcName.PadRight(30), 30) Else .MbcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If IsNothing(MbcAbbr) = False Then .MbcAbbr = QSSHPNET.VBStrToHPStr(MbcAbbr.PadRight(8), 8) Else .MbcAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If IsNothing(MbcStubName) = False Then .MbcStubName = QSSHPNET.VBStrToHPStr(MbcStubName.PadRight(30), 30) Else .MbcStubName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If IsNothing(MbcDPFlag) = False Then .MbcDPFlag = QSSHPNET.VBStrToHPStr(MbcDPFlag.PadRight(1), 1) Else .MbcDPFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcFteFactor) = False Then .MbcFteFactor = QSSHPNET.VBStrToHPStr(MbcFteFactor.PadRight(1), 1) Else .MbcFteFactor = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRetLoadFlag) = False Then .MbcRetLoadFlag = QSSHPNET.VBStrToHPStr(MbcRetLoadFlag.PadRight(1), 1) Else .MbcRetLoadFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRateType) = False Then .MbcRateType = QSSHPNET.VBStrToHPStr(MbcRateType.PadRight(1), 1) Else .MbcRateType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcManualFlag) = False Then .MbcManualFlag = QSSHPNET.VBStrToHPStr(MbcManualFlag.PadRight(1), 1) Else .MbcManualFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcLoadPcFlag) = False Then .MbcLoadPcFlag = QSSHPNET.VBStrToHPStr(MbcLoadPcFlag.PadRight(1), 1) Else .MbcLoadPcFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRetLoadPc) = False Then .MbcRetLoadPc = QSSHPNET.VBStrToHPStr(MbcRetLoadPc.PadRight(1), 1) Else .MbcRetLoadPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRetLoadCc) = False Then .MbcRetLoadCc = QSSHPNET.VBStrToHPStr(MbcRetLoadCc.PadRight(1), 1) Else .MbcRetLoadCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRfuFlag9) = False Then .MbcRfuFlag9 = QSSHPNET.VBStrToHPStr(MbcRfuFlag9.PadRight(1), 1) Else .MbcRfuFlag9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRfuFlag10) = False Then .MbcRfuFlag10 = QSSHPNET.VBStrToHPStr(MbcRfuFlag10.PadRight(1), 1) Else .MbcRfuFlag10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Amount, date and time have no Nothing check, so the conversion
                            ' helpers receive the raw values. Amount is passed with 5 and 2 as
                            ' size and scale, which matches the scale 2 used when reading it back.
                            .MbcAmount = QSSHPNET.VarToQDBISignedNum(MbcAmount, 5, 2)
                            If IsNothing(MbcAuditId) = False Then .MbcAuditId = QSSHPNET.VBStrToHPStr(MbcAuditId.PadRight(8), 8) Else .MbcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' Audit date and time use unsigned-number encodings here and COMP
                            ' encodings in the other layout.
                            .MbcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MbcAuditDate)
                            .MbcAuditTime = QSSHPNET.VarToHPUnsignedNum(MbcAuditTime, 8, 0)
                            ' The result is the whole QDBI layout rendered as one string once
                            ' every field has been set.
                            AsString = sQDBIInt.AsString()
                        End With
                    Case Else
                        With sHPInt
                            ' This layout uses narrower fields for three items: MbcDiNo and
                            ' MbcYrNo are two characters and MbcAuditId is four, against three,
                            ' four and eight in the QDBI layout. Longer values are still handed on
                            ' unshortened.
                            If IsNothing(MbcDiNo) = False Then .MbcDiNo = QSSHPNET.VBStrToHPStr(MbcDiNo.PadRight(2), 2) Else .MbcDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If IsNothing(MbcYrNo) = False Then .MbcYrNo = QSSHPNET.VBStrToHPStr(MbcYrNo.PadRight(2), 2) Else .MbcYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If IsNothing(MbcCode) = False Then .MbcCode = QSSHPNET.VBStrToHPStr(MbcCode.PadRight(6), 6) Else .MbcCode = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If IsNothing(MbcName) = False Then .MbcName = QSSHPNET.VBStrToHPStr(MbcName.PadRight(30), 30) Else .MbcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If IsNothing(MbcAbbr) = False Then .MbcAbbr = QSSHPNET.VBStrToHPStr(MbcAbbr.PadRight(8), 8) Else .MbcAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If IsNothing(MbcStubName) = False Then .MbcStubName = QSSHPNET.VBStrToHPStr(MbcStubName.PadRight(30), 30) Else .MbcStubName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If IsNothing(MbcDPFlag) = False Then .MbcDPFlag = QSSHPNET.VBStrToHPStr(MbcDPFlag.PadRight(1), 1) Else .MbcDPFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcFteFactor) = False Then .MbcFteFactor = QSSHPNET.VBStrToHPStr(MbcFteFactor.PadRight(1), 1) Else .MbcFteFactor = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRetLoadFlag) = False Then .MbcRetLoadFlag = QSSHPNET.VBStrToHPStr(MbcRetLoadFlag.PadRight(1), 1) Else .MbcRetLoadFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRateType) = False Then .MbcRateType = QSSHPNET.VBStrToHPStr(MbcRateType.PadRight(1), 1) Else .MbcRateType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcManualFlag) = False Then .MbcManualFlag = QSSHPNET.VBStrToHPStr(MbcManualFlag.PadRight(1), 1) Else .MbcManualFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcLoadPcFlag) = False Then .MbcLoadPcFlag = QSSHPNET.VBStrToHPStr(MbcLoadPcFlag.PadRight(1), 1) Else .MbcLoadPcFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRetLoadPc) = False Then .MbcRetLoadPc = QSSHPNET.VBStrToHPStr(MbcRetLoadPc.PadRight(1), 1) Else .MbcRetLoadPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRetLoadCc) = False Then .MbcRetLoadCc = QSSHPNET.VBStrToHPStr(MbcRetLoadCc.PadRight(1), 1) Else .MbcRetLoadCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRfuFlag9) = False Then .MbcRfuFlag9 = QSSHPNET.VBStrToHPStr(MbcRfuFlag9.PadRight(1), 1) Else .MbcRfuFlag9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If IsNothing(MbcRfuFlag10) = False Then .MbcRfuFlag10 = QSSHPNET.VBStrToHPStr(MbcRfuFlag10.PadRight(1), 1) Else .MbcRfuFlag10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Amount uses the COMP3 conversion with the same 5 and 2 arguments as
                            ' the QDBI branch.
                            .MbcAmount = QSSHPNET.VarToCOMP3(MbcAmount, 5, 2)
                            If IsNothing(MbcAuditId) = False Then .MbcAuditId = QSSHPNET.VBStrToHPStr(MbcAuditId.PadRight(4), 4) Else .MbcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            .MbcAuditDate = QSSHPNET.VBDateToCOMP(MbcAuditDate)
                            .MbcAuditTime = QSSHPNET.VarToCOMP(MbcAuditTime, 8, 0)
                            AsString = sHPInt.AsString()
                        End With
                End Select
            Catch ex As Exception
                ' The error is shown in a message box, which waits for the user, and then rethrown
                ' as an ApplicationException. Its text carries the original message and stack
                ' trace, but the original exception is not attached as the inner exception.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Parses a record string into a new M_BONUS_CODE and returns it. On the instance it is
        ''' called on, only the layout buffer is replaced; its typed fields are left as they were.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BONUS_CODE
            Try
                ' Results go into a separate new structure, so the caller gets a fresh value
                ' rather than a changed copy of this one.
                Dim TmpStruct As New M_BONUS_CODE
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The string is first split into the QDBI layout's character fields. New
                        ' String then turns each field back into text for its converter.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With TmpStruct
                            ' DiNo comes back deflated to two characters with "0" as the fill,
                            ' although the QDBI layout writes it three wide. The typed field
                            ' therefore ends up the same width as in the other layout.
                            .MbcDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MbcDiNo), 2, "0", True)
                            ' The four-character QDBI year is converted back with the
                            ' two-character "XX" pattern, so a round trip yields a two-character
                            ' year.
                            .MbcYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.MbcYrNo), "XX")
                            .MbcCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcCode))
                            .MbcName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcName))
                            .MbcAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcAbbr))
                            .MbcStubName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcStubName))
                            .MbcDPFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcDPFlag))
                            .MbcFteFactor = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcFteFactor))
                            .MbcRetLoadFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcRetLoadFlag))
                            .MbcRateType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcRateType))
                            .MbcManualFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcManualFlag))
                            .MbcLoadPcFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcLoadPcFlag))
                            .MbcRetLoadPc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcRetLoadPc))
                            .MbcRetLoadCc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcRetLoadCc))
                            .MbcRfuFlag9 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcRfuFlag9))
                            .MbcRfuFlag10 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcRfuFlag10))
                            ' Amount is rebuilt with scale 2 to match how it was written.
                            .MbcAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MbcAmount), 2)
                            .MbcAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MbcAuditId))
                            .MbcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MbcAuditDate))
                            .MbcAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MbcAuditTime), 0)
                        End With
                    Case Else
                        ' Any selector other than QDBI reads the string with this layout. Because
                        ' its field widths differ from the QDBI ones, a QDBI-written string read
                        ' this way would be split at different positions.
                        sHPInt = sHPInt.FromString(str)
                        With TmpStruct
                            .MbcDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcDiNo))
                            .MbcYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcYrNo))
                            .MbcCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcCode))
                            .MbcName = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcName))
                            .MbcAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcAbbr))
                            .MbcStubName = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcStubName))
                            .MbcDPFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcDPFlag))
                            .MbcFteFactor = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcFteFactor))
                            .MbcRetLoadFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcRetLoadFlag))
                            .MbcRateType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcRateType))
                            .MbcManualFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcManualFlag))
                            .MbcLoadPcFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcLoadPcFlag))
                            .MbcRetLoadPc = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcRetLoadPc))
                            .MbcRetLoadCc = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcRetLoadCc))
                            .MbcRfuFlag9 = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcRfuFlag9))
                            .MbcRfuFlag10 = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcRfuFlag10))
                            ' COMP3ToVar takes both size and scale, unlike the QDBI reader, which
                            ' takes only the scale.
                            .MbcAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.MbcAmount), 5, 2)
                            .MbcAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MbcAuditId))
                            .MbcAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MbcAuditDate))
                            .MbcAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.MbcAuditTime), 0)
                        End With
                End Select
                ' The result is assigned only after every field has converted. On failure the
                ' Catch rethrows, so no partly filled structure is ever returned.
                FromString = TmpStruct
            Catch ex As Exception
                ' Reporting works as in AsString: a message box first, then an
                ' ApplicationException carrying the text of the original error.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance with the given selector by delegating to AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the structure parsed by FromString, boxed as the interface type. As a side
        ''' effect, the instance it is called on gets its layout buffer replaced.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
