' Converts one assignment record into a fixed-layout text record in one of two layouts and reports
' the size of each layout. The caller's format name is trimmed and upper-cased, and the match
' picks the layout. "QDBI" uses sQDBIInt and any other value uses sHPInt. GetSize returns the
' marshalled size of the chosen layout structure. AsString copies every public field into that
' same structure through QSSHPNET converters and returns the structure's own AsString. Because
' GetSize is Shared and reads both layout fields, those fields are Shared too, so every instance
' fills the same two structures.
Imports System.Xml.Serialization
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure STT_D_ASSIGNMENT
        Implements TELTANORNetBase.IMasterfileRetriever
        'QDBI>>1<<DI
        'QDBI>>1<<SSN0
        'QDBI>>1<<SSN
        'QDBI>>1<<DateD
        'QDBI>>1<<DI
        'QDBI>>1<<SSN0
        'QDBI>>1<<SSN
        'QDBI>>1<<Year
        'QDBI>>1<<DI
        'QDBI>>1<<SSN0
        'QDBI>>1<<SSN
        'QDBI>>1<<Year
        'QDBI>>1<<DateD
        'QDBI>>1<<DI
        'QDBI>>1<<FY
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<DI
        'QDBI>>1<<STR
        'QDBI>>1<<Number
        'QDBI>>1<<STR
        'QDBI>>1<<SNumber
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<STR
        'QDBI>>1<<DateW
        'QDBI>>1<<Number

        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' As in AsString, the name is trimmed and upper-cased before this match, so "qdbi"
            ' or " QDBI" gets the QDBI size. Any other value, including an empty string, gets
            ' the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the boxed instance measures the unmanaged size of the
                    ' layout type from its declared field layout, not from any values stored in
                    ' it. It raises an exception if the type has no marshallable layout.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    ' The error is shown in a message box first, then rethrown as an
                    ' ApplicationException that carries the same text. The original exception is
                    ' not attached as an inner exception, so callers see only its message and
                    ' stack trace as text, and the original exception type is lost.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout size, used for every format string that is not "QDBI" once
                    ' trimmed and upper-cased.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    ' This branch reports itself as GetSizeMPE, and only that name tells its
                    ' failures apart from the QDBI branch above.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds the record in the same layout that GetSize measures for the same format name.
        ''' Each branch fills the shared layout structure field by field, then returns that
        ''' structure's AsString from inside the With block. Callers should therefore size buffers
        ''' with GetSize using the identical format string.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is normalized the same way as in GetSize. For example, " qdbi"
            ' becomes "QDBI" and takes the first branch. "HP", "MPE" or an empty string falls to
            ' Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' With on the Shared field writes each assignment straight into sQDBIInt,
                        ' so the values are still in place when sQDBIInt.AsString reads them at
                        ' the end.
                        With sQDBIInt
                            ' Nothing and short strings both end up as padded text. PadRight(3)
                            ' turns "7" into "7  ", and Nothing is replaced by Space(3), so an
                            ' empty string and Nothing produce the same input. PadRight never
                            ' shortens, so a value longer than 3 characters reaches InflateString
                            ' at full length.
                            If (StasSsdDiNo IsNot Nothing) Then
                                ' The QDBI layout gives this code 3 characters with a "0" fill
                                ' argument, while the HP branch gives it 2 with plain
                                ' VBStrToHPStr.
                                .StasSsdDiNo = CType(QSSHPNET.InflateString(StasSsdDiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .StasSsdDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' The SSN goes in with 9 and 0, the same arguments the HP branch uses.
                            ' The QDBI layout has no StasSsdSsn0 prefix field before it.
                            .StasSsdSsn = CType(QSSHPNET.VarToHPUnsignedNum(StasSsdSsn, 9, 0), Char())
                            ' Dates go through VBDateToHPUnsignedNum without a Nothing check, so
                            ' their handling of empty values rests entirely on that converter.
                            .StasSsdDate = CType(QSSHPNET.VBDateToHPUnsignedNum(StasSsdDate), Char())
                            If (StasSubFy IsNot Nothing) Then
                                ' The year code is padded to 4 and converted with VBStrToQDBIYear
                                ' using "XXXX". For example, "24" enters as "24  " here but stays
                                ' 2 wide in the HP branch.
                                .StasSubFy = CType(QSSHPNET.VBStrToQDBIYear(StasSubFy.PadRight(4), "XXXX"), Char())
                            Else
                                .StasSubFy = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            ' The QDBI layout writes only the teacher SSN. The teacher district,
                            ' SSN0 and FY fields that the HP layout carries are skipped here.
                            .StasTchrSsn = CType(QSSHPNET.VarToHPUnsignedNum(StasTchrSsn, 9, 0), Char())
                            .StasAssignDate = CType(QSSHPNET.VBDateToHPUnsignedNum(StasAssignDate), Char())
                            ' The QDBI layout writes no StasDiNo or StasYrNo, so it goes straight
                            ' from the assignment date to the sequence code.
                            If (StasSeq IsNot Nothing) Then
                                .StasSeq = CType(QSSHPNET.VBStrToHPStr(StasSeq.PadRight(2), 2), Char())
                            Else
                                .StasSeq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (StasSchoolCode IsNot Nothing) Then
                                .StasSchoolCode = CType(QSSHPNET.VBStrToHPStr(StasSchoolCode.PadRight(4), 4), Char())
                            Else
                                .StasSchoolCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If (StasTeacherName IsNot Nothing) Then
                                ' The teacher name is 28 wide in both layouts. For example,
                                ' "SMITH" is padded with 23 spaces before conversion.
                                .StasTeacherName = CType(QSSHPNET.VBStrToHPStr(StasTeacherName.PadRight(28), 28), Char())
                            Else
                                .StasTeacherName = CType(QSSHPNET.VBStrToHPStr(Space(28), 28), Char())
                            End If
                            If (StasSubjectGrade IsNot Nothing) Then
                                .StasSubjectGrade = CType(QSSHPNET.VBStrToHPStr(StasSubjectGrade.PadRight(8), 8), Char())
                            Else
                                .StasSubjectGrade = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If (StasPseudo IsNot Nothing) Then
                                .StasPseudo = CType(QSSHPNET.VBStrToHPStr(StasPseudo.PadRight(6), 6), Char())
                            Else
                                .StasPseudo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' The QDBI layout has no StasSatDiNo, so only the type code is written
                            ' for this pair.
                            If (StasSatType IsNot Nothing) Then
                                .StasSatType = CType(QSSHPNET.VBStrToHPStr(StasSatType.PadRight(2), 2), Char())
                            Else
                                .StasSatType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The day count uses VarToHPSignedNum with 3 and 1, where the HP
                            ' branch uses VarToCOMP with the same two arguments.
                            .StasAssignDay = CType(QSSHPNET.VarToHPSignedNum(StasAssignDay, 3, 1), Char())
                            If (StasAssignPeriod IsNot Nothing) Then
                                .StasAssignPeriod = CType(QSSHPNET.VBStrToHPStr(StasAssignPeriod.PadRight(2), 2), Char())
                            Else
                                .StasAssignPeriod = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The rate uses VarToQDBISignedNum with 5 and 2, the only
                            ' QDBI-specific numeric converter in this branch. The HP branch uses
                            ' VarToCOMP3 for this field.
                            .StasAssignRate = CType(QSSHPNET.VarToQDBISignedNum(StasAssignRate, 5, 2), Char())
                            If (StasActiveFlag IsNot Nothing) Then
                                .StasActiveFlag = CType(QSSHPNET.VBStrToHPStr(StasActiveFlag.PadRight(1), 1), Char())
                            Else
                                .StasActiveFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (StasOrigLocType IsNot Nothing) Then
                                .StasOrigLocType = CType(QSSHPNET.VBStrToHPStr(StasOrigLocType.PadRight(1), 1), Char())
                            Else
                                .StasOrigLocType = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (StasCurrLocType IsNot Nothing) Then
                                .StasCurrLocType = CType(QSSHPNET.VBStrToHPStr(StasCurrLocType.PadRight(1), 1), Char())
                            Else
                                .StasCurrLocType = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (StasRfu IsNot Nothing) Then
                                ' The reserved field is 7 wide in both layouts. Its content is
                                ' still padded and copied rather than blanked.
                                .StasRfu = CType(QSSHPNET.VBStrToHPStr(StasRfu.PadRight(7), 7), Char())
                            Else
                                .StasRfu = CType(QSSHPNET.VBStrToHPStr(Space(7), 7), Char())
                            End If
                            If (StasAuditId IsNot Nothing) Then
                                ' The audit id is 8 wide in the QDBI layout but 4 wide in the HP
                                ' layout.
                                .StasAuditId = CType(QSSHPNET.VBStrToHPStr(StasAuditId.PadRight(8), 8), Char())
                            Else
                                .StasAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' The audit date and time stay in HP unsigned-number form here. The HP
                            ' branch converts them with the COMP routines instead.
                            .StasAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(StasAuditDate), Char())
                            .StasAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(StasAuditTime, 8, 0), Char())
                            ' The result reflects the shared structure as just filled. Any field
                            ' not assigned above keeps whatever an earlier call left in it.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' Both AsString branches raise the same message text, so a failure does
                        ' not show which layout was being built.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Every format name other than "QDBI" after normalization builds the HP layout,
                ' including an empty or unknown name.
                Case Else
                    Try
                        ' As in the QDBI branch, the assignments land directly in the Shared
                        ' sHPInt field.
                        With sHPInt
                            If (StasSsdDiNo IsNot Nothing) Then
                                ' In this layout the district code is 2 wide and goes through
                                ' plain VBStrToHPStr.
                                .StasSsdDiNo = CType(QSSHPNET.VBStrToHPStr(StasSsdDiNo.PadRight(2), 2), Char())
                            Else
                                .StasSsdDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The SSN is split into a 1-digit StasSsdSsn0 and a 9-digit
                            ' StasSsdSsn, both unsigned with 0 decimals. The same split repeats
                            ' for the substitute and the teacher below.
                            .StasSsdSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(StasSsdSsn0, 1, 0), Char())
                            .StasSsdSsn = CType(QSSHPNET.VarToHPUnsignedNum(StasSsdSsn, 9, 0), Char())
                            .StasSsdDate = CType(QSSHPNET.VBDateToHPUnsignedNum(StasSsdDate), Char())
                            ' The substitute's district, SSN0 and SSN are written only in this
                            ' layout.
                            If (StasSubDiNo IsNot Nothing) Then
                                .StasSubDiNo = CType(QSSHPNET.VBStrToHPStr(StasSubDiNo.PadRight(2), 2), Char())
                            Else
                                .StasSubDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .StasSubSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(StasSubSsn0, 1, 0), Char())
                            .StasSubSsn = CType(QSSHPNET.VarToHPUnsignedNum(StasSubSsn, 9, 0), Char())
                            ' The year code is 2 wide here, with no year converter. For example,
                            ' "2024" is passed as-is at full length because PadRight does not
                            ' truncate.
                            If (StasSubFy IsNot Nothing) Then
                                .StasSubFy = CType(QSSHPNET.VBStrToHPStr(StasSubFy.PadRight(2), 2), Char())
                            Else
                                .StasSubFy = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The teacher's district and fiscal year are written only in this
                            ' layout, each 2 wide.
                            If (StasTchrDiNo IsNot Nothing) Then
                                .StasTchrDiNo = CType(QSSHPNET.VBStrToHPStr(StasTchrDiNo.PadRight(2), 2), Char())
                            Else
                                .StasTchrDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .StasTchrSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(StasTchrSsn0, 1, 0), Char())
                            .StasTchrSsn = CType(QSSHPNET.VarToHPUnsignedNum(StasTchrSsn, 9, 0), Char())
                            If (StasTchrFy IsNot Nothing) Then
                                .StasTchrFy = CType(QSSHPNET.VBStrToHPStr(StasTchrFy.PadRight(2), 2), Char())
                            Else
                                .StasTchrFy = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .StasAssignDate = CType(QSSHPNET.VBDateToHPUnsignedNum(StasAssignDate), Char())
                            ' StasDiNo and StasYrNo exist only in this layout, each 2 wide.
                            If (StasDiNo IsNot Nothing) Then
                                .StasDiNo = CType(QSSHPNET.VBStrToHPStr(StasDiNo.PadRight(2), 2), Char())
                            Else
                                .StasDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (StasYrNo IsNot Nothing) Then
                                .StasYrNo = CType(QSSHPNET.VBStrToHPStr(StasYrNo.PadRight(2), 2), Char())
                            Else
                                .StasYrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (StasSeq IsNot Nothing) Then
                                .StasSeq = CType(QSSHPNET.VBStrToHPStr(StasSeq.PadRight(2), 2), Char())
                            Else
                                .StasSeq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (StasSchoolCode IsNot Nothing) Then
                                .StasSchoolCode = CType(QSSHPNET.VBStrToHPStr(StasSchoolCode.PadRight(4), 4), Char())
                            Else
                                .StasSchoolCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If (StasTeacherName IsNot Nothing) Then
                                .StasTeacherName = CType(QSSHPNET.VBStrToHPStr(StasTeacherName.PadRight(28), 28), Char())
                            Else
                                .StasTeacherName = CType(QSSHPNET.VBStrToHPStr(Space(28), 28), Char())
                            End If
                            If (StasSubjectGrade IsNot Nothing) Then
                                .StasSubjectGrade = CType(QSSHPNET.VBStrToHPStr(StasSubjectGrade.PadRight(8), 8), Char())
                            Else
                                .StasSubjectGrade = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If (StasPseudo IsNot Nothing) Then
                                .StasPseudo = CType(QSSHPNET.VBStrToHPStr(StasPseudo.PadRight(6), 6), Char())
                            Else
                                .StasPseudo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' StasSatDiNo exists only in this layout and precedes the type code.
                            If (StasSatDiNo IsNot Nothing) Then
                                .StasSatDiNo = CType(QSSHPNET.VBStrToHPStr(StasSatDiNo.PadRight(2), 2), Char())
                            Else
                                .StasSatDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (StasSatType IsNot Nothing) Then
                                .StasSatType = CType(QSSHPNET.VBStrToHPStr(StasSatType.PadRight(2), 2), Char())
                            Else
                                .StasSatType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The day count is stored with VarToCOMP using 3 and 1, matching the
                            ' arguments the QDBI branch passes to its own converter.
                            .StasAssignDay = CType(QSSHPNET.VarToCOMP(StasAssignDay, 3, 1), Char())
                            If (StasAssignPeriod IsNot Nothing) Then
                                .StasAssignPeriod = CType(QSSHPNET.VBStrToHPStr(StasAssignPeriod.PadRight(2), 2), Char())
                            Else
                                .StasAssignPeriod = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The rate is stored with VarToCOMP3 using 5 and 2, unlike the other
                            ' numeric fields in this branch, which use VarToCOMP or
                            ' VarToHPUnsignedNum.
                            .StasAssignRate = CType(QSSHPNET.VarToCOMP3(StasAssignRate, 5, 2), Char())
                            If (StasActiveFlag IsNot Nothing) Then
                                .StasActiveFlag = CType(QSSHPNET.VBStrToHPStr(StasActiveFlag.PadRight(1), 1), Char())
                            Else
                                .StasActiveFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (StasOrigLocType IsNot Nothing) Then
                                .StasOrigLocType = CType(QSSHPNET.VBStrToHPStr(StasOrigLocType.PadRight(1), 1), Char())
                            Else
                                .StasOrigLocType = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (StasCurrLocType IsNot Nothing) Then
                                .StasCurrLocType = CType(QSSHPNET.VBStrToHPStr(StasCurrLocType.PadRight(1), 1), Char())
                            Else
                                .StasCurrLocType = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (StasRfu IsNot Nothing) Then
                                .StasRfu = CType(QSSHPNET.VBStrToHPStr(StasRfu.PadRight(7), 7), Char())
                            Else
                                .StasRfu = CType(QSSHPNET.VBStrToHPStr(Space(7), 7), Char())
                            End If
                            If (StasAuditId IsNot Nothing) Then
                                ' The audit id is truncated to a 4-character target here, against
                                ' 8 in the QDBI layout.
                                .StasAuditId = CType(QSSHPNET.VBStrToHPStr(StasAuditId.PadRight(4), 4), Char())
                            Else
                                .StasAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The audit date uses VBDateToCOMP and the time uses VarToCOMP with 8
                            ' and 0, where the QDBI branch uses unsigned HP numbers.
                            .StasAuditDate = CType(QSSHPNET.VBDateToCOMP(StasAuditDate), Char())
                            .StasAuditTime = CType(QSSHPNET.VarToCOMP(StasAuditTime, 8, 0), Char())
                            ' The return is inside the With block, so the shared sHPInt holds this
                            ' record until the next HP-format call overwrites it.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The error pattern matches the QDBI branch. The message box comes first,
                        ' and the rethrow carries text only, with no inner exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
