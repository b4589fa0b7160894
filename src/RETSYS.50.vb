' Serializes the M_RCA_DI_GROUP structure of RETSYS into a fixed-width record string in one of two
' layouts. AsString implements IMasterfileRetriever.AsString. It copies each member into a layout
' buffer through conversion helpers: sQDBIInt for the "QDBI" format, and sHPInt for every other
' format string. It then returns that buffer's own AsString. Unset string members become spaces of
' the field's width, so every column keeps its position, and both branches report failures the
' same way, with a message box followed by an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class RETSYS

Partial Public Structure M_RCA_DI_GROUP
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Returns the whole record as one string; the argument chooses the layout, and the structure's
    ''' members are only read, never changed, though the chosen buffer is overwritten on each call.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        Dim lFormat As String
        ' Trimming and upper-casing make " qdbi" and "QDBI" select the same branch; an empty or
        ' unknown format, including "HP", falls through to the Else branch.
        lFormat = Trim(UCase(DataFormatString))

        If lFormat = "QDBI" Then

            Try
                ' Every member of sQDBIInt is assigned below before it is serialized, so values
                ' left from an earlier call cannot leak into this record.
                With sQDBIInt
                    ' Unlike the other layout, the DI number is three characters wide here and
                    ' goes through InflateString with "0" as its fill argument, not VBStrToHPStr.
                    ' A null value still starts as three spaces. PadRight only lengthens, so a
                    ' value longer than the width reaches the helper at full length.
                    If Not MrdgDiNo Is Nothing Then .MrdgDiNo = InflateString(MrdgDiNo.PadRight(3), 3, "0", False) Else .MrdgDiNo = InflateString(Space(3), 3, "0", False)
                    If Not MrdgGroup Is Nothing Then .MrdgGroup = VBStrToHPStr(MrdgGroup.PadRight(2), 2) Else .MrdgGroup = VBStrToHPStr(Space(2), 2)
                    If Not MrdgStrsUnitCode Is Nothing Then .MrdgStrsUnitCode = VBStrToHPStr(MrdgStrsUnitCode.PadRight(4), 4) Else .MrdgStrsUnitCode = VBStrToHPStr(Space(4), 4)
                    If Not MrdgPersUnitCode Is Nothing Then .MrdgPersUnitCode = VBStrToHPStr(MrdgPersUnitCode.PadRight(4), 4) Else .MrdgPersUnitCode = VBStrToHPStr(Space(4), 4)
                    If Not MrdgPersOfficeCode Is Nothing Then .MrdgPersOfficeCode = VBStrToHPStr(MrdgPersOfficeCode.PadRight(6), 6) Else .MrdgPersOfficeCode = VBStrToHPStr(Space(6), 6)
                    If Not MrdgPersCoverageCode Is Nothing Then .MrdgPersCoverageCode = VBStrToHPStr(MrdgPersCoverageCode.PadRight(6), 6) Else .MrdgPersCoverageCode = VBStrToHPStr(Space(6), 6)
                    If Not MrdgStrsOvertimeFlag Is Nothing Then .MrdgStrsOvertimeFlag = VBStrToHPStr(MrdgStrsOvertimeFlag.PadRight(2), 2) Else .MrdgStrsOvertimeFlag = VBStrToHPStr(Space(2), 2)
                    If Not MrdgWscMo Is Nothing Then .MrdgWscMo = VBStrToHPStr(MrdgWscMo.PadRight(4), 4) Else .MrdgWscMo = VBStrToHPStr(Space(4), 4)
                    If Not MrdgWscDa Is Nothing Then .MrdgWscDa = VBStrToHPStr(MrdgWscDa.PadRight(4), 4) Else .MrdgWscDa = VBStrToHPStr(Space(4), 4)
                    If Not MrdgWscHr Is Nothing Then .MrdgWscHr = VBStrToHPStr(MrdgWscHr.PadRight(4), 4) Else .MrdgWscHr = VBStrToHPStr(Space(4), 4)
                    If Not MrdgPersOption Is Nothing Then .MrdgPersOption = VBStrToHPStr(MrdgPersOption.PadRight(1), 1) Else .MrdgPersOption = VBStrToHPStr(Space(1), 1)
                    If Not MrdgStrsOption Is Nothing Then .MrdgStrsOption = VBStrToHPStr(MrdgStrsOption.PadRight(1), 1) Else .MrdgStrsOption = VBStrToHPStr(Space(1), 1)
                    ' The two percentages go through VarToQDBISignedNum with the arguments (0, 7),
                    ' while the other branch uses VarToCOMP3 with the same arguments, so the two
                    ' layouts encode the same value differently.
                    .MrdgPersBoPercent = VarToQDBISignedNum(MrdgPersBoPercent, 0, 7)
                    .MrdgStrsBoPercent = VarToQDBISignedNum(MrdgStrsBoPercent, 0, 7)
                    ' Elements 0 to 9 of MrdgControlRs fill the one-based columns _1 to _10. If
                    ' the array is Nothing, or has fewer than ten elements, the resulting
                    ' exception is caught below and rethrown as an ApplicationException. A null
                    ' element alone just becomes two spaces.
                    If Not MrdgControlRs(0) Is Nothing Then .MrdgControlRs_1 = VBStrToHPStr(MrdgControlRs(0).PadRight(2), 2) Else .MrdgControlRs_1 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(1) Is Nothing Then .MrdgControlRs_2 = VBStrToHPStr(MrdgControlRs(1).PadRight(2), 2) Else .MrdgControlRs_2 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(2) Is Nothing Then .MrdgControlRs_3 = VBStrToHPStr(MrdgControlRs(2).PadRight(2), 2) Else .MrdgControlRs_3 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(3) Is Nothing Then .MrdgControlRs_4 = VBStrToHPStr(MrdgControlRs(3).PadRight(2), 2) Else .MrdgControlRs_4 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(4) Is Nothing Then .MrdgControlRs_5 = VBStrToHPStr(MrdgControlRs(4).PadRight(2), 2) Else .MrdgControlRs_5 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(5) Is Nothing Then .MrdgControlRs_6 = VBStrToHPStr(MrdgControlRs(5).PadRight(2), 2) Else .MrdgControlRs_6 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(6) Is Nothing Then .MrdgControlRs_7 = VBStrToHPStr(MrdgControlRs(6).PadRight(2), 2) Else .MrdgControlRs_7 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(7) Is Nothing Then .MrdgControlRs_8 = VBStrToHPStr(MrdgControlRs(7).PadRight(2), 2) Else .MrdgControlRs_8 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(8) Is Nothing Then .MrdgControlRs_9 = VBStrToHPStr(MrdgControlRs(8).PadRight(2), 2) Else .MrdgControlRs_9 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(9) Is Nothing Then .MrdgControlRs_10 = VBStrToHPStr(MrdgControlRs(9).PadRight(2), 2) Else .MrdgControlRs_10 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgStrsAc58Pc Is Nothing Then .MrdgStrsAc58Pc = VBStrToHPStr(MrdgStrsAc58Pc.PadRight(1), 1) Else .MrdgStrsAc58Pc = VBStrToHPStr(Space(1), 1)
                    If Not MrdgStrsRepCcClass Is Nothing Then .MrdgStrsRepCcClass = VBStrToHPStr(MrdgStrsRepCcClass.PadRight(1), 1) Else .MrdgStrsRepCcClass = VBStrToHPStr(Space(1), 1)
                    If Not MrdgPersDivisionId Is Nothing Then .MrdgPersDivisionId = VBStrToHPStr(MrdgPersDivisionId.PadRight(10), 10) Else .MrdgPersDivisionId = VBStrToHPStr(Space(10), 10)
                    If Not MrdgRfu Is Nothing Then .MrdgRfu = VBStrToHPStr(MrdgRfu.PadRight(24), 24) Else .MrdgRfu = VBStrToHPStr(Space(24), 24)
                    ' The audit ID is eight characters wide in this layout and four in the other.
                    If Not MrdgAuditId Is Nothing Then .MrdgAuditId = VBStrToHPStr(MrdgAuditId.PadRight(8), 8) Else .MrdgAuditId = VBStrToHPStr(Space(8), 8)
                    ' The audit date and time use unsigned-number helpers rather than string
                    ' padding, so a null is handled by the helper, not by the Nothing checks used
                    ' above.
                    .MrdgAuditDate = VBDateToHPUnsignedNum(MrdgAuditDate)
                    .MrdgAuditTime = VarToHPUnsignedNum(MrdgAuditTime, 8, 0)
                    ' The result comes from the buffer's own AsString, after all of its fields
                    ' have been filled in.
                    AsString = sQDBIInt.AsString
                End With
            Catch ex As Exception
                ' The modal box blocks until it is dismissed, and only then is the exception
                ' thrown, so non-interactive callers stall here on any conversion failure.
                MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Only the text of the original message and stack trace is carried forward; the
                ' original exception is not attached as InnerException, so callers must parse the
                ' message to learn the cause.
                Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        Else

            Try
                ' The default layout, used for every format other than QDBI; it writes the same
                ' members, in the same order, into sHPInt.
                With sHPInt
                    ' In this layout the DI number is two characters, converted like the other
                    ' string fields, so the same value takes one column less than in the QDBI
                    ' record.
                    If Not MrdgDiNo Is Nothing Then .MrdgDiNo = VBStrToHPStr(MrdgDiNo.PadRight(2), 2) Else .MrdgDiNo = VBStrToHPStr(Space(2), 2)
                    If Not MrdgGroup Is Nothing Then .MrdgGroup = VBStrToHPStr(MrdgGroup.PadRight(2), 2) Else .MrdgGroup = VBStrToHPStr(Space(2), 2)
                    If Not MrdgStrsUnitCode Is Nothing Then .MrdgStrsUnitCode = VBStrToHPStr(MrdgStrsUnitCode.PadRight(4), 4) Else .MrdgStrsUnitCode = VBStrToHPStr(Space(4), 4)
                    If Not MrdgPersUnitCode Is Nothing Then .MrdgPersUnitCode = VBStrToHPStr(MrdgPersUnitCode.PadRight(4), 4) Else .MrdgPersUnitCode = VBStrToHPStr(Space(4), 4)
                    If Not MrdgPersOfficeCode Is Nothing Then .MrdgPersOfficeCode = VBStrToHPStr(MrdgPersOfficeCode.PadRight(6), 6) Else .MrdgPersOfficeCode = VBStrToHPStr(Space(6), 6)
                    If Not MrdgPersCoverageCode Is Nothing Then .MrdgPersCoverageCode = VBStrToHPStr(MrdgPersCoverageCode.PadRight(6), 6) Else .MrdgPersCoverageCode = VBStrToHPStr(Space(6), 6)
                    If Not MrdgStrsOvertimeFlag Is Nothing Then .MrdgStrsOvertimeFlag = VBStrToHPStr(MrdgStrsOvertimeFlag.PadRight(2), 2) Else .MrdgStrsOvertimeFlag = VBStrToHPStr(Space(2), 2)
                    If Not MrdgWscMo Is Nothing Then .MrdgWscMo = VBStrToHPStr(MrdgWscMo.PadRight(4), 4) Else .MrdgWscMo = VBStrToHPStr(Space(4), 4)
                    If Not MrdgWscDa Is Nothing Then .MrdgWscDa = VBStrToHPStr(MrdgWscDa.PadRight(4), 4) Else .MrdgWscDa = VBStrToHPStr(Space(4), 4)
                    If Not MrdgWscHr Is Nothing Then .MrdgWscHr = VBStrToHPStr(MrdgWscHr.PadRight(4), 4) Else .MrdgWscHr = VBStrToHPStr(Space(4), 4)
                    If Not MrdgPersOption Is Nothing Then .MrdgPersOption = VBStrToHPStr(MrdgPersOption.PadRight(1), 1) Else .MrdgPersOption = VBStrToHPStr(Space(1), 1)
                    If Not MrdgStrsOption Is Nothing Then .MrdgStrsOption = VBStrToHPStr(MrdgStrsOption.PadRight(1), 1) Else .MrdgStrsOption = VBStrToHPStr(Space(1), 1)
                    ' VarToCOMP3 receives the same (0, 7) arguments as the QDBI helper, so only
                    ' the encoding differs between the two layouts.
                    .MrdgPersBoPercent = VarToCOMP3(MrdgPersBoPercent, 0, 7)
                    .MrdgStrsBoPercent = VarToCOMP3(MrdgStrsBoPercent, 0, 7)
                    ' As in the QDBI branch, the array needs at least ten elements; index n lands
                    ' in column n + 1.
                    If Not MrdgControlRs(0) Is Nothing Then .MrdgControlRs_1 = VBStrToHPStr(MrdgControlRs(0).PadRight(2), 2) Else .MrdgControlRs_1 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(1) Is Nothing Then .MrdgControlRs_2 = VBStrToHPStr(MrdgControlRs(1).PadRight(2), 2) Else .MrdgControlRs_2 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(2) Is Nothing Then .MrdgControlRs_3 = VBStrToHPStr(MrdgControlRs(2).PadRight(2), 2) Else .MrdgControlRs_3 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(3) Is Nothing Then .MrdgControlRs_4 = VBStrToHPStr(MrdgControlRs(3).PadRight(2), 2) Else .MrdgControlRs_4 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(4) Is Nothing Then .MrdgControlRs_5 = VBStrToHPStr(MrdgControlRs(4).PadRight(2), 2) Else .MrdgControlRs_5 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(5) Is Nothing Then .MrdgControlRs_6 = VBStrToHPStr(MrdgControlRs(5).PadRight(2), 2) Else .MrdgControlRs_6 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(6) Is Nothing Then .MrdgControlRs_7 = VBStrToHPStr(MrdgControlRs(6).PadRight(2), 2) Else .MrdgControlRs_7 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(7) Is Nothing Then .MrdgControlRs_8 = VBStrToHPStr(MrdgControlRs(7).PadRight(2), 2) Else .MrdgControlRs_8 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(8) Is Nothing Then .MrdgControlRs_9 = VBStrToHPStr(MrdgControlRs(8).PadRight(2), 2) Else .MrdgControlRs_9 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgControlRs(9) Is Nothing Then .MrdgControlRs_10 = VBStrToHPStr(MrdgControlRs(9).PadRight(2), 2) Else .MrdgControlRs_10 = VBStrToHPStr(Space(2), 2)
                    If Not MrdgStrsAc58Pc Is Nothing Then .MrdgStrsAc58Pc = VBStrToHPStr(MrdgStrsAc58Pc.PadRight(1), 1) Else .MrdgStrsAc58Pc = VBStrToHPStr(Space(1), 1)
                    If Not MrdgStrsRepCcClass Is Nothing Then .MrdgStrsRepCcClass = VBStrToHPStr(MrdgStrsRepCcClass.PadRight(1), 1) Else .MrdgStrsRepCcClass = VBStrToHPStr(Space(1), 1)
                    If Not MrdgPersDivisionId Is Nothing Then .MrdgPersDivisionId = VBStrToHPStr(MrdgPersDivisionId.PadRight(10), 10) Else .MrdgPersDivisionId = VBStrToHPStr(Space(10), 10)
                    If Not MrdgRfu Is Nothing Then .MrdgRfu = VBStrToHPStr(MrdgRfu.PadRight(24), 24) Else .MrdgRfu = VBStrToHPStr(Space(24), 24)
                    ' Four characters here against eight in the QDBI layout; since PadRight(4)
                    ' does not shorten a longer ID, any cutting to width is left to VBStrToHPStr.
                    If Not MrdgAuditId Is Nothing Then .MrdgAuditId = VBStrToHPStr(MrdgAuditId.PadRight(4), 4) Else .MrdgAuditId = VBStrToHPStr(Space(4), 4)
                    ' VBDateToCOMP and VarToCOMP take the place of the unsigned-number helpers of
                    ' the QDBI branch; the time keeps the (8, 0) arguments used there.
                    .MrdgAuditDate = VBDateToCOMP(MrdgAuditDate)
                    .MrdgAuditTime = VarToCOMP(MrdgAuditTime, 8, 0)
                    ' The return value is the serialized sHPInt buffer, which is built from the
                    ' same members as in the other branch.
                    AsString = sHPInt.AsString
                End With
            Catch ex As Exception
                ' Identical to the QDBI handler, so the message text does not reveal which layout
                ' was being built when the failure occurred.
                MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End If

    End Function

End Structure

End Class
