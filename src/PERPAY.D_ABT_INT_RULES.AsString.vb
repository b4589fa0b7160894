' Builds a fixed-width text form of one D_ABT_INT_RULES record in one of two layouts, chosen by
' the format name the caller passes. AsString copies each member of the structure into either the
' sQDBIInt or the sHPInt layout field, converting text, numeric and audit date/time values with
' TELTANORNetBase.QSSHPNET helpers, and then returns that layout's own AsString. The two layouts
' share most members but differ in widths, in which members they carry and in the converters used,
' so a member added to the record must be mapped in both branches. Any failure is shown in a
' message box and rethrown as an ApplicationException.
Partial Public Class PERPAY

    Partial Public Structure D_ABT_INT_RULES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The chosen layout field is overwritten on every call, so the returned text reflects only
        ''' the member values at the time of the call; nothing from an earlier call is reused.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim sDataType As String

            ' Trimming and upper-casing ignore case and surrounding spaces, so " qdbi " selects
            ' the QDBI layout, while any other value, such as "HP" or a misspelt name, falls
            ' through to the second layout.
            sDataType = Trim(UCase(DataFormatString))

            If sDataType = "QDBI" Then

                Try
                    With sQDBIInt
                        ' DaiDiNo is the one text member here sent through InflateString with a
                        ' "0" argument at width 3, where the other layout stores it with
                        ' VBStrToHPStr at width 2. PadRight only lengthens, so "7" becomes "7  "
                        ' before the call, but a value longer than 3 characters reaches the helper
                        ' unshortened.
                        If DaiDiNo IsNot Nothing Then .DaiDiNo = TELTANORNetBase.QSSHPNET.InflateString(DaiDiNo.PadRight(3), 3, "0", False) Else .DaiDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Each text member follows the same rule: a Nothing member becomes a run
                        ' of spaces of the field width (4 here), otherwise the value is
                        ' right-padded with spaces to that width, so the helper always receives at
                        ' least that many characters.
                        If DaiSiteNo IsNot Nothing Then .DaiSiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSiteNo.PadRight(4), 4) Else .DaiSiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiLeaveGroup IsNot Nothing Then .DaiLeaveGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiLeaveGroup.PadRight(2), 2) Else .DaiLeaveGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If DaiSiteNoSrs IsNot Nothing Then .DaiSiteNoSrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSiteNoSrs.PadRight(4), 4) Else .DaiSiteNoSrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiSiteNoExt IsNot Nothing Then .DaiSiteNoExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSiteNoExt.PadRight(4), 4) Else .DaiSiteNoExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiLoadSiteFlag IsNot Nothing Then .DaiLoadSiteFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiLoadSiteFlag.PadRight(1), 1) Else .DaiLoadSiteFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If DaiLoadEmpFlag IsNot Nothing Then .DaiLoadEmpFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiLoadEmpFlag.PadRight(1), 1) Else .DaiLoadEmpFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If DaiIgnoreMaxFlag IsNot Nothing Then .DaiIgnoreMaxFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiIgnoreMaxFlag.PadRight(1), 1) Else .DaiIgnoreMaxFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If DaiUseMapFlag IsNot Nothing Then .DaiUseMapFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiUseMapFlag.PadRight(1), 1) Else .DaiUseMapFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Every numeric member in both layouts uses the same 5, 2 arguments; only
                        ' the converter differs between layouts. The members form four
                        ' from/to/absence triples ending in AbsHrs, followed by four ending in
                        ' AbsDays.
                        .DaiFromHrs11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs11, 5, 2)
                        .DaiToHrs11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs11, 5, 2)
                        .DaiAbsHrs1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsHrs1, 5, 2)
                        .DaiFromHrs12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs12, 5, 2)
                        .DaiToHrs12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs12, 5, 2)
                        .DaiAbsHrs2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsHrs2, 5, 2)
                        .DaiFromHrs13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs13, 5, 2)
                        .DaiToHrs13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs13, 5, 2)
                        .DaiAbsHrs3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsHrs3, 5, 2)
                        .DaiFromHrs14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs14, 5, 2)
                        .DaiToHrs14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs14, 5, 2)
                        .DaiAbsHrs4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsHrs4, 5, 2)
                        ' The second set of triples keeps hours-named From/To members but pairs
                        ' them with AbsDays values; the conversion is identical to the first set.
                        .DaiFromHrs21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs21, 5, 2)
                        .DaiToHrs21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs21, 5, 2)
                        .DaiAbsDays1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsDays1, 5, 2)
                        .DaiFromHrs22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs22, 5, 2)
                        .DaiToHrs22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs22, 5, 2)
                        .DaiAbsDays2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsDays2, 5, 2)
                        .DaiFromHrs23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs23, 5, 2)
                        .DaiToHrs23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs23, 5, 2)
                        .DaiAbsDays3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsDays3, 5, 2)
                        .DaiFromHrs24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiFromHrs24, 5, 2)
                        .DaiToHrs24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiToHrs24, 5, 2)
                        .DaiAbsDays4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaiAbsDays4, 5, 2)
                        ' The audit id is 8 characters wide here but 4 in the other layout, so a
                        ' 6-character id is padded to 8 here yet passed to the helper at its full
                        ' 6 characters in the other branch.
                        If DaiAuditId IsNot Nothing Then .DaiAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiAuditId.PadRight(8), 8) Else .DaiAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' Audit date and time use unsigned converters, unlike the signed ones used
                        ' for the hour and day values; the time takes 8, 0 as its arguments in
                        ' both layouts.
                        .DaiAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DaiAuditDate)
                        .DaiAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(DaiAuditTime, 8, 0)
                        ' The result comes from the filled layout's own AsString, so field order
                        ' and total length follow the sQDBIInt definition, not the order of the
                        ' assignments above.
                        AsString = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The dialog is shown before rethrowing, and MsgBox waits until the user
                    ' closes it, so the caller sees the exception only afterwards. The new
                    ' exception carries the original message and stack trace as text only, with no
                    ' inner exception attached.
                    MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_ABT_INT_RULES).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_ABT_INT_RULES).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This layout also fills DaiDistNo, DaiSite and DaiDistNo2, which the QDBI
                    ' branch never sets; the remaining text members use the QDBI widths except
                    ' DaiDiNo and DaiAuditId.
                    With sHPInt
                        ' Here DaiDiNo is an ordinary 2-character text field with spaces for
                        ' Nothing, with no "0" argument as in the QDBI branch.
                        If DaiDiNo IsNot Nothing Then .DaiDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiDiNo.PadRight(2), 2) Else .DaiDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If DaiSiteNo IsNot Nothing Then .DaiSiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSiteNo.PadRight(4), 4) Else .DaiSiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiLeaveGroup IsNot Nothing Then .DaiLeaveGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiLeaveGroup.PadRight(2), 2) Else .DaiLeaveGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If DaiDistNo IsNot Nothing Then .DaiDistNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiDistNo.PadRight(2), 2) Else .DaiDistNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If DaiSite IsNot Nothing Then .DaiSite = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSite.PadRight(4), 4) Else .DaiSite = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiDistNo2 IsNot Nothing Then .DaiDistNo2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiDistNo2.PadRight(2), 2) Else .DaiDistNo2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If DaiSiteNoSrs IsNot Nothing Then .DaiSiteNoSrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSiteNoSrs.PadRight(4), 4) Else .DaiSiteNoSrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiSiteNoExt IsNot Nothing Then .DaiSiteNoExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiSiteNoExt.PadRight(4), 4) Else .DaiSiteNoExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If DaiLoadSiteFlag IsNot Nothing Then .DaiLoadSiteFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiLoadSiteFlag.PadRight(1), 1) Else .DaiLoadSiteFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If DaiLoadEmpFlag IsNot Nothing Then .DaiLoadEmpFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiLoadEmpFlag.PadRight(1), 1) Else .DaiLoadEmpFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If DaiIgnoreMaxFlag IsNot Nothing Then .DaiIgnoreMaxFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiIgnoreMaxFlag.PadRight(1), 1) Else .DaiIgnoreMaxFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If DaiUseMapFlag IsNot Nothing Then .DaiUseMapFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiUseMapFlag.PadRight(1), 1) Else .DaiUseMapFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Numeric members go through VarToCOMP3 with the same 5, 2 arguments as
                        ' the QDBI branch, so changing a field's size means editing both branches.
                        .DaiFromHrs11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs11, 5, 2)
                        .DaiToHrs11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs11, 5, 2)
                        .DaiAbsHrs1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsHrs1, 5, 2)
                        .DaiFromHrs12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs12, 5, 2)
                        .DaiToHrs12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs12, 5, 2)
                        .DaiAbsHrs2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsHrs2, 5, 2)
                        .DaiFromHrs13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs13, 5, 2)
                        .DaiToHrs13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs13, 5, 2)
                        .DaiAbsHrs3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsHrs3, 5, 2)
                        .DaiFromHrs14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs14, 5, 2)
                        .DaiToHrs14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs14, 5, 2)
                        .DaiAbsHrs4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsHrs4, 5, 2)
                        .DaiFromHrs21 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs21, 5, 2)
                        .DaiToHrs21 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs21, 5, 2)
                        .DaiAbsDays1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsDays1, 5, 2)
                        .DaiFromHrs22 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs22, 5, 2)
                        .DaiToHrs22 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs22, 5, 2)
                        .DaiAbsDays2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsDays2, 5, 2)
                        .DaiFromHrs23 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs23, 5, 2)
                        .DaiToHrs23 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs23, 5, 2)
                        .DaiAbsDays3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsDays3, 5, 2)
                        .DaiFromHrs24 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiFromHrs24, 5, 2)
                        .DaiToHrs24 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiToHrs24, 5, 2)
                        .DaiAbsDays4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(DaiAbsDays4, 5, 2)
                        If DaiAuditId IsNot Nothing Then .DaiAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaiAuditId.PadRight(4), 4) Else .DaiAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' Date and time use the COMP converters here instead of the unsigned
                        ' converters of the QDBI branch, with the same 8, 0 arguments for the
                        ' time.
                        .DaiAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(DaiAuditDate)
                        .DaiAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(DaiAuditTime, 8, 0)
                        ' As in the QDBI branch, the text returned is whatever sHPInt.AsString
                        ' produces from the values just assigned.
                        AsString = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    ' The reporting matches the QDBI branch word for word, so the message does not
                    ' show which layout was being built when the error occurred.
                    MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_ABT_INT_RULES).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_ABT_INT_RULES).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
