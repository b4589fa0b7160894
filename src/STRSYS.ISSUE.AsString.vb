' Serializes one ISSUE record into a fixed-width string in one of two layouts chosen by a format
' name: "QDBI" fills the sQDBIInt buffer, and any other name fills sHPInt. Each string member is
' right-padded with spaces, or replaced by spaces when Nothing, and handed with its field width to
' a QSSHPNET converter, while dates and times go through numeric converters. The converted char
' arrays are stored in the buffer's fields, and the buffer's own AsString produces the result. The
' two layouts differ in field widths and in which members they carry. Any failure is shown in a
' message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class STRSYS
    Partial Public Structure ISSUE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString. The output is built only from this record's
        ''' current members, so callers must set them before calling; nothing here validates their
        ''' content beyond the null checks.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is matched without regard to case or surrounding spaces, so " qdbi "
            ' and "QDBI" both pick the QDBI layout.
            Dim s As String = Trim(UCase(DataFormatString))
            ' Only the exact name QDBI selects this layout; every other name falls through to the
            ' sHPInt layout in the Else branch.
            If s = "QDBI" Then
                Try
                    ' All assignments below write into the shared sQDBIInt buffer, whose AsString
                    ' is called at the end, so every field must be set before that call.
                    With sQDBIInt
                        ' Each string field follows the same pattern: pad a present value to the
                        ' field width, or substitute that many spaces for Nothing. The converter
                        ' therefore always receives at least the expected number of characters.
                        ' PadRight only lengthens, so a longer value reaches the converter at its
                        ' full length.
                        If RefDiNo IsNot Nothing Then
                            ' In this layout RefDiNo goes through InflateString with width 3 and
                            ' fill character "0", unlike the 2-wide plain string conversion used
                            ' for it in the other layout.
                            .RefDiNo = QSSHPNET.InflateString(RefDiNo.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            .RefDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        ' RefWhNo has the same 2-character width and converter in both layouts.
                        If RefWhNo IsNot Nothing Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' The QDBI layout holds RefYrNo as 4 characters through VBStrToQDBIYear
                        ' with "XXXX" as its extra argument, while the other layout stores it as a
                        ' plain 2-character string.
                        If RefYrNo IsNot Nothing Then
                            .RefYrNo = QSSHPNET.VBStrToQDBIYear(RefYrNo.PadRight(4), "XXXX").ToCharArray
                        Else
                            .RefYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        End If
                        ' The value is padded to 3 but converted with width 6, the same width the
                        ' other layout uses for No.
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 6).ToCharArray
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(3), 6).ToCharArray
                        End If
                        If LineNo IsNot Nothing Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4).ToCharArray
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If SiteNo IsNot Nothing Then
                            .SiteNo = QSSHPNET.VBStrToHPStr(SiteNo.PadRight(4), 4).ToCharArray
                        Else
                            .SiteNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' Example: a Desc of "Bolt" becomes "Bolt" followed by 26 spaces before
                        ' conversion; a Desc of Nothing becomes 30 spaces.
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If GlMode IsNot Nothing Then
                            .GlMode = QSSHPNET.VBStrToHPStr(GlMode.PadRight(2), 2).ToCharArray
                        Else
                            .GlMode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AcctControl IsNot Nothing Then
                            .AcctControl = QSSHPNET.VBStrToHPStr(AcctControl.PadRight(1), 1).ToCharArray
                        Else
                            .AcctControl = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Version IsNot Nothing Then
                            .Version = QSSHPNET.VBStrToHPStr(Version.PadRight(1), 1).ToCharArray
                        Else
                            .Version = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' ApprFlag, ApprDate, ApprTime and ApprOprId are indexed 0 to 2 and map to
                        ' the _1, _2 and _3 fields. If any of these arrays is Nothing or shorter
                        ' than three, the indexing throws and the Catch below reports it.
                        If ApprFlag(0) IsNot Nothing Then
                            .ApprFlag_1 = QSSHPNET.VBStrToHPStr(ApprFlag(0).PadRight(2), 2).ToCharArray
                        Else
                            .ApprFlag_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If ApprFlag(1) IsNot Nothing Then
                            .ApprFlag_2 = QSSHPNET.VBStrToHPStr(ApprFlag(1).PadRight(2), 2).ToCharArray
                        Else
                            .ApprFlag_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If ApprFlag(2) IsNot Nothing Then
                            .ApprFlag_3 = QSSHPNET.VBStrToHPStr(ApprFlag(2).PadRight(2), 2).ToCharArray
                        Else
                            .ApprFlag_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Dates are passed without a null check and converted to the unsigned
                        ' numeric form for this layout; the other layout uses VBDateToCOMP for the
                        ' same members.
                        .ApprDate_1 = QSSHPNET.VBDateToHPUnsignedNum(ApprDate(0)).ToCharArray
                        .ApprDate_2 = QSSHPNET.VBDateToHPUnsignedNum(ApprDate(1)).ToCharArray
                        .ApprDate_3 = QSSHPNET.VBDateToHPUnsignedNum(ApprDate(2)).ToCharArray
                        ' Times are converted as numbers with 8 digits and 0 decimals.
                        .ApprTime_1 = QSSHPNET.VarToHPUnsignedNum(ApprTime(0), 8, 0).ToCharArray
                        .ApprTime_2 = QSSHPNET.VarToHPUnsignedNum(ApprTime(1), 8, 0).ToCharArray
                        .ApprTime_3 = QSSHPNET.VarToHPUnsignedNum(ApprTime(2), 8, 0).ToCharArray
                        ' Operator ids are 8 characters wide in this layout, twice the 4-character
                        ' width used in the sHPInt layout.
                        If ApprOprId(0) IsNot Nothing Then
                            .ApprOprId_1 = QSSHPNET.VBStrToHPStr(ApprOprId(0).PadRight(8), 8).ToCharArray
                        Else
                            .ApprOprId_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If ApprOprId(1) IsNot Nothing Then
                            .ApprOprId_2 = QSSHPNET.VBStrToHPStr(ApprOprId(1).PadRight(8), 8).ToCharArray
                        Else
                            .ApprOprId_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If ApprOprId(2) IsNot Nothing Then
                            .ApprOprId_3 = QSSHPNET.VBStrToHPStr(ApprOprId(2).PadRight(8), 8).ToCharArray
                        Else
                            .ApprOprId_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' The three record dates share the unsigned numeric conversion used for
                        ' the approval dates above.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp).ToCharArray
                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded).ToCharArray
                        .DateChged = QSSHPNET.VBDateToHPUnsignedNum(DateChged).ToCharArray
                        If OprIdAdd IsNot Nothing Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8).ToCharArray
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If OprIdChg IsNot Nothing Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8).ToCharArray
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' The record time uses the same 8-digit, 0-decimal conversion as the
                        ' approval times.
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0).ToCharArray
                        ' The QDBI layout never writes DiNo, WhNo, YrNo, SiDist or RfuData, so the
                        ' string is composed only from the fields assigned above.
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The message box shows the error interactively before rethrowing, so a caller
                    ' in a non-interactive context still meets that dialog first.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>ISSUE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException. Its message and
                    ' stack trace survive only as text inside the new message.
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>ISSUE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This branch handles every format name other than QDBI.
                Try
                    ' All assignments below fill the sHPInt buffer, which covers more members than
                    ' the QDBI layout.
                    With sHPInt
                        ' Here RefDiNo is a plain 2-character string, not the zero-filled
                        ' 3-character form used in the QDBI layout.
                        If RefDiNo IsNot Nothing Then
                            .RefDiNo = QSSHPNET.VBStrToHPStr(RefDiNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If RefWhNo IsNot Nothing Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If RefYrNo IsNot Nothing Then
                            ' RefYrNo takes 2 characters here, with no year conversion.
                            .RefYrNo = QSSHPNET.VBStrToHPStr(RefYrNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6).ToCharArray
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If LineNo IsNot Nothing Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4).ToCharArray
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' DiNo, WhNo, YrNo and SiDist appear only in this layout, each 2
                        ' characters wide.
                        If DiNo IsNot Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If WhNo IsNot Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2).ToCharArray
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' SiDist follows the same pad-or-spaces pattern, so a Nothing value
                        ' becomes two spaces.
                        If SiDist IsNot Nothing Then
                            .SiDist = QSSHPNET.VBStrToHPStr(SiDist.PadRight(2), 2).ToCharArray
                        Else
                            .SiDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If SiteNo IsNot Nothing Then
                            .SiteNo = QSSHPNET.VBStrToHPStr(SiteNo.PadRight(4), 4).ToCharArray
                        Else
                            .SiteNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If GlMode IsNot Nothing Then
                            .GlMode = QSSHPNET.VBStrToHPStr(GlMode.PadRight(2), 2).ToCharArray
                        Else
                            .GlMode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AcctControl IsNot Nothing Then
                            .AcctControl = QSSHPNET.VBStrToHPStr(AcctControl.PadRight(1), 1).ToCharArray
                        Else
                            .AcctControl = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Version IsNot Nothing Then
                            .Version = QSSHPNET.VBStrToHPStr(Version.PadRight(1), 1).ToCharArray
                        Else
                            .Version = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If ApprFlag(0) IsNot Nothing Then
                            .ApprFlag_1 = QSSHPNET.VBStrToHPStr(ApprFlag(0).PadRight(2), 2).ToCharArray
                        Else
                            .ApprFlag_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If ApprFlag(1) IsNot Nothing Then
                            .ApprFlag_2 = QSSHPNET.VBStrToHPStr(ApprFlag(1).PadRight(2), 2).ToCharArray
                        Else
                            .ApprFlag_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If ApprFlag(2) IsNot Nothing Then
                            .ApprFlag_3 = QSSHPNET.VBStrToHPStr(ApprFlag(2).PadRight(2), 2).ToCharArray
                        Else
                            .ApprFlag_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' In this layout dates are converted with VBDateToCOMP instead of the
                        ' unsigned numeric form.
                        .ApprDate_1 = QSSHPNET.VBDateToCOMP(ApprDate(0)).ToCharArray
                        .ApprDate_2 = QSSHPNET.VBDateToCOMP(ApprDate(1)).ToCharArray
                        .ApprDate_3 = QSSHPNET.VBDateToCOMP(ApprDate(2)).ToCharArray
                        ' Times use VarToCOMP with the same 8-digit, 0-decimal arguments as the
                        ' QDBI layout.
                        .ApprTime_1 = QSSHPNET.VarToCOMP(ApprTime(0), 8, 0).ToCharArray
                        .ApprTime_2 = QSSHPNET.VarToCOMP(ApprTime(1), 8, 0).ToCharArray
                        .ApprTime_3 = QSSHPNET.VarToCOMP(ApprTime(2), 8, 0).ToCharArray
                        ' Example: an ApprOprId(0) of "AB" is padded to "AB" plus two spaces;
                        ' Nothing becomes four spaces.
                        If ApprOprId(0) IsNot Nothing Then
                            .ApprOprId_1 = QSSHPNET.VBStrToHPStr(ApprOprId(0).PadRight(4), 4).ToCharArray
                        Else
                            .ApprOprId_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If ApprOprId(1) IsNot Nothing Then
                            .ApprOprId_2 = QSSHPNET.VBStrToHPStr(ApprOprId(1).PadRight(4), 4).ToCharArray
                        Else
                            .ApprOprId_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If ApprOprId(2) IsNot Nothing Then
                            .ApprOprId_3 = QSSHPNET.VBStrToHPStr(ApprOprId(2).PadRight(4), 4).ToCharArray
                        Else
                            .ApprOprId_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp).ToCharArray
                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded).ToCharArray
                        .DateChged = QSSHPNET.VBDateToCOMP(DateChged).ToCharArray
                        ' The add and change operator ids are also 4 characters here, against 8 in
                        ' the QDBI layout.
                        If OprIdAdd IsNot Nothing Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4).ToCharArray
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If OprIdChg IsNot Nothing Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4).ToCharArray
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0).ToCharArray
                        ' RfuData exists only in this layout and takes 40 characters; Nothing
                        ' becomes 40 spaces.
                        If RfuData IsNot Nothing Then
                            .RfuData = QSSHPNET.VBStrToHPStr(RfuData.PadRight(40), 40).ToCharArray
                        Else
                            .RfuData = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        ' The buffer's AsString turns the assigned char arrays into the returned
                        ' string.
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    ' The error handling repeats that of the QDBI branch, so the reported text is
                    ' identical whichever layout failed.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>ISSUE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>ISSUE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
