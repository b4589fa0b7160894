' Turns one D_PC_POS_REQ record into a fixed-width string in one of two layouts, chosen by the
' format argument. AsString copies each field of the structure into a layout member: sQDBIInt when
' the selector is "QDBI", sHPInt for anything else. It converts strings, numbers and dates with
' conversion helpers and fills a missing string with spaces of the field's width, then returns the
' layout member's own AsString. The layouts differ in field widths and in which helpers encode
' dates, times and some numeric groups, and only the second carries Dist, Year and ReqRfu. Any
' exception is shown in a message box and rethrown as an ApplicationException, so a caller gets
' either the whole string or an exception.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "MemberStructures"

    Partial Structure D_PC_POS_REQ
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Implements the interface's AsString, so any caller holding an IMasterfileRetriever can
        ''' get this record's text. Because this is a structure method, the With blocks below write
        ''' straight into this instance's own sQDBIInt or sHPInt member. After a call, that member
        ''' therefore still holds the encoded fields. When the call comes through the interface on a
        ''' boxed copy, only that copy's member changes. The result is the layout member's AsString
        ''' output, or an exception.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Assigned only inside the Try blocks, and each Catch rethrows, so the Return at the
            ' end is never reached while this is still unset.
            Dim structurestring As String
            ' Because this local is named Format, it hides the Visual Basic Format function for
            ' the rest of the method; a call to that function added here would need to be
            ' qualified.
            Dim Format As String

            ' Normalizes the selector so the test ignores case and surrounding blanks: " qdbi "
            ' becomes "QDBI" and takes the first layout. Every other value takes the Else branch
            ' and the sHPInt layout, and that includes an empty string and Nothing, which Trim
            ' turns into an empty string.
            Format = Trim(UCase(DataFormatString))
            ' QDBI layout. RefDi and RefYear go through their own helpers, and the layout has no
            ' Dist or Year fields. AuditId is eight wide, and the date, the time and every numeric
            ' group are encoded with the HP unsigned-number helpers rather than the COMP ones.
            If Format = "QDBI" Then
                Try
                    ' With works on the field itself rather than on a copy, so every assignment
                    ' below lands in this instance's sQDBIInt. The AsString call at the end of the
                    ' block then reads those same values back.
                    With sQDBIInt
                        If RefDi IsNot Nothing Then
                            ' RefDi is padded to three and passed to InflateString with "0" and
                            ' False as its other arguments, unlike the VBStrToHPStr calls used for
                            ' the other strings. The same value therefore encodes differently in
                            ' the two layouts.
                            .RefDi = QSSHPNET.InflateString(RefDi.PadRight(3), 3, "0", False).ToCharArray()
                        Else
                            ' A Nothing RefDi becomes three spaces passed through the same
                            ' InflateString call, so a missing value still gets this field's
                            ' encoding.
                            .RefDi = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray()
                        End If
                        If RefYear IsNot Nothing Then
                            ' RefYear is padded to four and handed to VBStrToQDBIYear together
                            ' with the literal "XXXX". This is the only year-specific helper in
                            ' the method.
                            .RefYear = VBStrToQDBIYear(RefYear.PadRight(4), "XXXX").ToCharArray()
                        Else
                            ' A Nothing RefYear becomes four spaces sent through the same call.
                            .RefYear = VBStrToQDBIYear(Space(4), "XXXX").ToCharArray()
                        End If
                        ' Position is six wide and uses VarToHPUnsignedNum in both layouts. The
                        ' AuditTime, ReqExpYears and ReqTestScore helpers, by contrast, change
                        ' with the layout.
                        .Position = VarToHPUnsignedNum(Position, 6, 0).ToCharArray()
                        ' AuditDate is passed without any width argument, so its encoded length is
                        ' whatever VBDateToHPUnsignedNum produces; the Else branch uses
                        ' VBDateToCOMP for the same date instead.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate).ToCharArray()
                        ' AuditTime is encoded eight wide with the unsigned-number helper; the
                        ' Else branch keeps the width of eight but uses VarToCOMP.
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray()
                        If AuditId IsNot Nothing Then
                            ' This is the null-or-pad pattern used for every string field: a value
                            ' is padded with PadRight to the field width and passed along with
                            ' that same width. PadRight only lengthens, so a value longer than the
                            ' width reaches the helper at full length. For example, "ABCDEFGHIJ"
                            ' with width 8 is passed as ten characters, and any cut to eight is
                            ' left to VBStrToHPStr.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray()
                        Else
                            ' A Nothing AuditId becomes eight spaces. Every Else arm in this
                            ' method follows the same rule, using spaces of the field's width.
                            .AuditId = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        ' ReqCredential must have at least three elements. Indexing a Nothing
                        ' array or a shorter one throws, and the Catch below turns that into a
                        ' message box and an ApplicationException. Each credential is eight wide
                        ' in both layouts.
                        If ReqCredential(0) IsNot Nothing Then
                            .ReqCredential_1 = VBStrToHPStr(ReqCredential(0).PadRight(8), 8).ToCharArray()
                        Else
                            .ReqCredential_1 = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        ' Array index n fills member _n+1, so ReqCredential(1) goes to
                        ' ReqCredential_2. Every repeated group below keeps this offset of one.
                        If ReqCredential(1) IsNot Nothing Then
                            .ReqCredential_2 = VBStrToHPStr(ReqCredential(1).PadRight(8), 8).ToCharArray()
                        Else
                            .ReqCredential_2 = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        If ReqCredential(2) IsNot Nothing Then
                            .ReqCredential_3 = VBStrToHPStr(ReqCredential(2).PadRight(8), 8).ToCharArray()
                        Else
                            .ReqCredential_3 = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        ' ReqSkill needs at least three elements, each encoded four wide under the
                        ' same null-or-pad rule.
                        If ReqSkill(0) IsNot Nothing Then
                            .ReqSkill_1 = VBStrToHPStr(ReqSkill(0).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqSkill_1 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqSkill(1) IsNot Nothing Then
                            .ReqSkill_2 = VBStrToHPStr(ReqSkill(1).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqSkill_2 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqSkill(2) IsNot Nothing Then
                            .ReqSkill_3 = VBStrToHPStr(ReqSkill(2).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqSkill_3 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        ' ReqExperience needs at least three elements, each two wide in both
                        ' layouts.
                        If ReqExperience(0) IsNot Nothing Then
                            .ReqExperience_1 = VBStrToHPStr(ReqExperience(0).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqExperience_1 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqExperience(1) IsNot Nothing Then
                            .ReqExperience_2 = VBStrToHPStr(ReqExperience(1).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqExperience_2 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqExperience(2) IsNot Nothing Then
                            .ReqExperience_3 = VBStrToHPStr(ReqExperience(2).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqExperience_3 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        ' ReqExpYears holds values passed straight to the numeric helper, so there
                        ' is no Nothing check. It needs three elements, each encoded four wide;
                        ' the Else branch encodes these same three with VarToCOMP.
                        .ReqExpYears_1 = VarToHPUnsignedNum(ReqExpYears(0), 4, 0).ToCharArray()
                        .ReqExpYears_2 = VarToHPUnsignedNum(ReqExpYears(1), 4, 0).ToCharArray()
                        .ReqExpYears_3 = VarToHPUnsignedNum(ReqExpYears(2), 4, 0).ToCharArray()
                        ' ReqDegree needs at least three elements, each a two-wide string that
                        ' becomes two spaces when Nothing.
                        If ReqDegree(0) IsNot Nothing Then
                            .ReqDegree_1 = VBStrToHPStr(ReqDegree(0).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqDegree_1 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqDegree(1) IsNot Nothing Then
                            .ReqDegree_2 = VBStrToHPStr(ReqDegree(1).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqDegree_2 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqDegree(2) IsNot Nothing Then
                            .ReqDegree_3 = VBStrToHPStr(ReqDegree(2).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqDegree_3 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        ' ReqSubject needs six elements (indexes 0 to 5) and ReqProgGrad needs
                        ' three. Both groups use VarToHPUnsignedNum at width four in both layouts,
                        ' so a change to their width or helper has to be made in both branches.
                        .ReqSubject_1 = VarToHPUnsignedNum(ReqSubject(0), 4, 0).ToCharArray()
                        .ReqSubject_2 = VarToHPUnsignedNum(ReqSubject(1), 4, 0).ToCharArray()
                        .ReqSubject_3 = VarToHPUnsignedNum(ReqSubject(2), 4, 0).ToCharArray()
                        .ReqSubject_4 = VarToHPUnsignedNum(ReqSubject(3), 4, 0).ToCharArray()
                        .ReqSubject_5 = VarToHPUnsignedNum(ReqSubject(4), 4, 0).ToCharArray()
                        .ReqSubject_6 = VarToHPUnsignedNum(ReqSubject(5), 4, 0).ToCharArray()
                        .ReqProgGrad_1 = VarToHPUnsignedNum(ReqProgGrad(0), 4, 0).ToCharArray()
                        .ReqProgGrad_2 = VarToHPUnsignedNum(ReqProgGrad(1), 4, 0).ToCharArray()
                        .ReqProgGrad_3 = VarToHPUnsignedNum(ReqProgGrad(2), 4, 0).ToCharArray()
                        ' ReqTest needs six elements, indexes 0 to 5 mapping to ReqTest_1 through
                        ' ReqTest_6, each four wide.
                        If ReqTest(0) IsNot Nothing Then
                            .ReqTest_1 = VBStrToHPStr(ReqTest(0).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_1 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(1) IsNot Nothing Then
                            .ReqTest_2 = VBStrToHPStr(ReqTest(1).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_2 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(2) IsNot Nothing Then
                            .ReqTest_3 = VBStrToHPStr(ReqTest(2).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_3 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(3) IsNot Nothing Then
                            .ReqTest_4 = VBStrToHPStr(ReqTest(3).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_4 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(4) IsNot Nothing Then
                            .ReqTest_5 = VBStrToHPStr(ReqTest(4).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_5 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(5) IsNot Nothing Then
                            .ReqTest_6 = VBStrToHPStr(ReqTest(5).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_6 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        ' ReqTestScore needs six numeric elements, each four wide. This branch
                        ' uses the unsigned-number helper for them, and the Else branch uses
                        ' VarToCOMP.
                        .ReqTestScore_1 = VarToHPUnsignedNum(ReqTestScore(0), 4, 0).ToCharArray()
                        .ReqTestScore_2 = VarToHPUnsignedNum(ReqTestScore(1), 4, 0).ToCharArray()
                        .ReqTestScore_3 = VarToHPUnsignedNum(ReqTestScore(2), 4, 0).ToCharArray()
                        .ReqTestScore_4 = VarToHPUnsignedNum(ReqTestScore(3), 4, 0).ToCharArray()
                        .ReqTestScore_5 = VarToHPUnsignedNum(ReqTestScore(4), 4, 0).ToCharArray()
                        .ReqTestScore_6 = VarToHPUnsignedNum(ReqTestScore(5), 4, 0).ToCharArray()
                        ' From here through ReqRf, every string field is one character wide.
                        ' ReqCr, ReqSk, ReqEx, ReqDt and ReqPg each need three elements, and ReqSu
                        ' and ReqTs each need six. PadRight(1) leaves a longer value unchanged, so
                        ' "AB" still reaches the helper as two characters.
                        If ReqCr(0) IsNot Nothing Then
                            .ReqCr_1 = VBStrToHPStr(ReqCr(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqCr_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqCr(1) IsNot Nothing Then
                            .ReqCr_2 = VBStrToHPStr(ReqCr(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqCr_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqCr(2) IsNot Nothing Then
                            .ReqCr_3 = VBStrToHPStr(ReqCr(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqCr_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqSk needs indexes 0 to 2, each a single character.
                        If ReqSk(0) IsNot Nothing Then
                            .ReqSk_1 = VBStrToHPStr(ReqSk(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSk_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSk(1) IsNot Nothing Then
                            .ReqSk_2 = VBStrToHPStr(ReqSk(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSk_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSk(2) IsNot Nothing Then
                            .ReqSk_3 = VBStrToHPStr(ReqSk(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSk_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqEx needs indexes 0 to 2, each a single character, or one space when
                        ' the element is Nothing.
                        If ReqEx(0) IsNot Nothing Then
                            .ReqEx_1 = VBStrToHPStr(ReqEx(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqEx_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqEx(1) IsNot Nothing Then
                            .ReqEx_2 = VBStrToHPStr(ReqEx(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqEx_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqEx(2) IsNot Nothing Then
                            .ReqEx_3 = VBStrToHPStr(ReqEx(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqEx_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqDt needs indexes 0 to 2, each a single character.
                        If ReqDt(0) IsNot Nothing Then
                            .ReqDt_1 = VBStrToHPStr(ReqDt(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqDt_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqDt(1) IsNot Nothing Then
                            .ReqDt_2 = VBStrToHPStr(ReqDt(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqDt_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqDt(2) IsNot Nothing Then
                            .ReqDt_3 = VBStrToHPStr(ReqDt(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqDt_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqSu has six slots, the same count as ReqSubject, so it must hold at
                        ' least six elements or the whole call fails.
                        If ReqSu(0) IsNot Nothing Then
                            .ReqSu_1 = VBStrToHPStr(ReqSu(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(1) IsNot Nothing Then
                            .ReqSu_2 = VBStrToHPStr(ReqSu(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(2) IsNot Nothing Then
                            .ReqSu_3 = VBStrToHPStr(ReqSu(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(3) IsNot Nothing Then
                            .ReqSu_4 = VBStrToHPStr(ReqSu(3).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_4 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(4) IsNot Nothing Then
                            .ReqSu_5 = VBStrToHPStr(ReqSu(4).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_5 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(5) IsNot Nothing Then
                            .ReqSu_6 = VBStrToHPStr(ReqSu(5).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_6 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqPg has three slots, the same count as ReqProgGrad.
                        If ReqPg(0) IsNot Nothing Then
                            .ReqPg_1 = VBStrToHPStr(ReqPg(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqPg_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqPg(1) IsNot Nothing Then
                            .ReqPg_2 = VBStrToHPStr(ReqPg(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqPg_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqPg(2) IsNot Nothing Then
                            .ReqPg_3 = VBStrToHPStr(ReqPg(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqPg_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqTs has six slots, the same count as ReqTest and ReqTestScore.
                        If ReqTs(0) IsNot Nothing Then
                            .ReqTs_1 = VBStrToHPStr(ReqTs(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(1) IsNot Nothing Then
                            .ReqTs_2 = VBStrToHPStr(ReqTs(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(2) IsNot Nothing Then
                            .ReqTs_3 = VBStrToHPStr(ReqTs(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(3) IsNot Nothing Then
                            .ReqTs_4 = VBStrToHPStr(ReqTs(3).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_4 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(4) IsNot Nothing Then
                            .ReqTs_5 = VBStrToHPStr(ReqTs(4).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_5 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(5) IsNot Nothing Then
                            .ReqTs_6 = VBStrToHPStr(ReqTs(5).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_6 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqRf is a single string rather than an array, so no index precondition
                        ' applies. It is the last field set in this layout, which has no ReqRfu.
                        If ReqRf IsNot Nothing Then
                            .ReqRf = VBStrToHPStr(ReqRf.PadRight(1), 1).ToCharArray()
                        Else
                            .ReqRf = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If

                        ' Reads the text back from sQDBIInt, the same storage the With block just
                        ' wrote. The result therefore carries this call's values for every member
                        ' assigned above.
                        structurestring = sQDBIInt.AsString

                    End With
                Catch ex As Exception
                    ' Shows the error in a modal message box, which blocks until the user
                    ' dismisses it, before anything is thrown. The text names the class and the
                    ' structure, but not which layout was being built.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Throws a new ApplicationException whose text holds the original message and
                    ' stack trace. The original exception is not attached as an InnerException, so
                    ' callers see only this text.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every other selector value lands here. In this layout RefDi and RefYear shrink
                ' to two characters, Dist and Year are added as numbers, and AuditId is four wide.
                ' The date, the time, ReqExpYears and ReqTestScore use the COMP helpers, and
                ' ReqRfu is added at the end.
                Try
                    With sHPInt
                        If RefDi IsNot Nothing Then
                            ' Here RefDi is two wide and goes through VBStrToHPStr instead of
                            ' InflateString. For example, "AB" is passed as-is with width 2 here,
                            ' but in the QDBI branch it is padded to "AB " for InflateString with
                            ' width 3.
                            .RefDi = VBStrToHPStr(RefDi.PadRight(2), 2).ToCharArray()
                        Else
                            .RefDi = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If RefYear IsNot Nothing Then
                            ' RefYear is a plain two-wide string here, with no year helper and no
                            ' "XXXX" argument.
                            .RefYear = VBStrToHPStr(RefYear.PadRight(2), 2).ToCharArray()
                        Else
                            .RefYear = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        ' Position is encoded the same way as in the QDBI branch: six wide, with
                        ' the unsigned-number helper.
                        .Position = VarToHPUnsignedNum(Position, 6, 0).ToCharArray()
                        ' Dist and Year appear only in this layout, each encoded two wide with the
                        ' unsigned-number helper. Both are this structure's own members.
                        .Dist = VarToHPUnsignedNum(Dist, 2, 0).ToCharArray()
                        .Year = VarToHPUnsignedNum(Year, 2, 0).ToCharArray()
                        ' AuditDate uses VBDateToCOMP here instead of VBDateToHPUnsignedNum, so
                        ' the encoded form of the same date depends on the layout chosen.
                        .AuditDate = VBDateToCOMP(AuditDate).ToCharArray()
                        ' AuditTime keeps its width of eight but switches to VarToCOMP.
                        .AuditTime = VarToCOMP(AuditTime, 8, 0).ToCharArray()
                        If AuditId IsNot Nothing Then
                            ' AuditId is four wide here, against eight in the QDBI layout.
                            ' PadRight(4) does not shorten a longer id, so an eight-character id
                            ' reaches the helper as eight characters.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray()
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        ' The credential, skill and experience groups keep the same widths,
                        ' helpers and array-length needs as in the QDBI branch.
                        If ReqCredential(0) IsNot Nothing Then
                            .ReqCredential_1 = VBStrToHPStr(ReqCredential(0).PadRight(8), 8).ToCharArray()
                        Else
                            .ReqCredential_1 = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        If ReqCredential(1) IsNot Nothing Then
                            .ReqCredential_2 = VBStrToHPStr(ReqCredential(1).PadRight(8), 8).ToCharArray()
                        Else
                            .ReqCredential_2 = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        If ReqCredential(2) IsNot Nothing Then
                            .ReqCredential_3 = VBStrToHPStr(ReqCredential(2).PadRight(8), 8).ToCharArray()
                        Else
                            .ReqCredential_3 = VBStrToHPStr(Space(8), 8).ToCharArray()
                        End If
                        If ReqSkill(0) IsNot Nothing Then
                            .ReqSkill_1 = VBStrToHPStr(ReqSkill(0).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqSkill_1 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqSkill(1) IsNot Nothing Then
                            .ReqSkill_2 = VBStrToHPStr(ReqSkill(1).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqSkill_2 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqSkill(2) IsNot Nothing Then
                            .ReqSkill_3 = VBStrToHPStr(ReqSkill(2).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqSkill_3 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqExperience(0) IsNot Nothing Then
                            .ReqExperience_1 = VBStrToHPStr(ReqExperience(0).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqExperience_1 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqExperience(1) IsNot Nothing Then
                            .ReqExperience_2 = VBStrToHPStr(ReqExperience(1).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqExperience_2 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqExperience(2) IsNot Nothing Then
                            .ReqExperience_3 = VBStrToHPStr(ReqExperience(2).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqExperience_3 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        ' ReqExpYears uses VarToCOMP here, still four wide and still needing three
                        ' elements.
                        .ReqExpYears_1 = VarToCOMP(ReqExpYears(0), 4, 0).ToCharArray()
                        .ReqExpYears_2 = VarToCOMP(ReqExpYears(1), 4, 0).ToCharArray()
                        .ReqExpYears_3 = VarToCOMP(ReqExpYears(2), 4, 0).ToCharArray()
                        If ReqDegree(0) IsNot Nothing Then
                            .ReqDegree_1 = VBStrToHPStr(ReqDegree(0).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqDegree_1 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqDegree(1) IsNot Nothing Then
                            .ReqDegree_2 = VBStrToHPStr(ReqDegree(1).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqDegree_2 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        If ReqDegree(2) IsNot Nothing Then
                            .ReqDegree_3 = VBStrToHPStr(ReqDegree(2).PadRight(2), 2).ToCharArray()
                        Else
                            .ReqDegree_3 = VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If
                        ' ReqSubject and ReqProgGrad stay on VarToHPUnsignedNum in this layout
                        ' too, unlike ReqExpYears and ReqTestScore.
                        .ReqSubject_1 = VarToHPUnsignedNum(ReqSubject(0), 4, 0).ToCharArray()
                        .ReqSubject_2 = VarToHPUnsignedNum(ReqSubject(1), 4, 0).ToCharArray()
                        .ReqSubject_3 = VarToHPUnsignedNum(ReqSubject(2), 4, 0).ToCharArray()
                        .ReqSubject_4 = VarToHPUnsignedNum(ReqSubject(3), 4, 0).ToCharArray()
                        .ReqSubject_5 = VarToHPUnsignedNum(ReqSubject(4), 4, 0).ToCharArray()
                        .ReqSubject_6 = VarToHPUnsignedNum(ReqSubject(5), 4, 0).ToCharArray()
                        .ReqProgGrad_1 = VarToHPUnsignedNum(ReqProgGrad(0), 4, 0).ToCharArray()
                        .ReqProgGrad_2 = VarToHPUnsignedNum(ReqProgGrad(1), 4, 0).ToCharArray()
                        .ReqProgGrad_3 = VarToHPUnsignedNum(ReqProgGrad(2), 4, 0).ToCharArray()
                        ' The ReqTest strings are identical to the QDBI branch: six slots, each
                        ' four wide.
                        If ReqTest(0) IsNot Nothing Then
                            .ReqTest_1 = VBStrToHPStr(ReqTest(0).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_1 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(1) IsNot Nothing Then
                            .ReqTest_2 = VBStrToHPStr(ReqTest(1).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_2 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(2) IsNot Nothing Then
                            .ReqTest_3 = VBStrToHPStr(ReqTest(2).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_3 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(3) IsNot Nothing Then
                            .ReqTest_4 = VBStrToHPStr(ReqTest(3).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_4 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(4) IsNot Nothing Then
                            .ReqTest_5 = VBStrToHPStr(ReqTest(4).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_5 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        If ReqTest(5) IsNot Nothing Then
                            .ReqTest_6 = VBStrToHPStr(ReqTest(5).PadRight(4), 4).ToCharArray()
                        Else
                            .ReqTest_6 = VBStrToHPStr(Space(4), 4).ToCharArray()
                        End If
                        ' ReqTestScore switches to VarToCOMP here and still needs six elements.
                        .ReqTestScore_1 = VarToCOMP(ReqTestScore(0), 4, 0).ToCharArray()
                        .ReqTestScore_2 = VarToCOMP(ReqTestScore(1), 4, 0).ToCharArray()
                        .ReqTestScore_3 = VarToCOMP(ReqTestScore(2), 4, 0).ToCharArray()
                        .ReqTestScore_4 = VarToCOMP(ReqTestScore(3), 4, 0).ToCharArray()
                        .ReqTestScore_5 = VarToCOMP(ReqTestScore(4), 4, 0).ToCharArray()
                        .ReqTestScore_6 = VarToCOMP(ReqTestScore(5), 4, 0).ToCharArray()
                        ' The one-character groups from ReqCr through ReqTs match the QDBI branch
                        ' slot for slot, with the same array lengths required.
                        If ReqCr(0) IsNot Nothing Then
                            .ReqCr_1 = VBStrToHPStr(ReqCr(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqCr_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqCr(1) IsNot Nothing Then
                            .ReqCr_2 = VBStrToHPStr(ReqCr(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqCr_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqCr(2) IsNot Nothing Then
                            .ReqCr_3 = VBStrToHPStr(ReqCr(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqCr_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSk(0) IsNot Nothing Then
                            .ReqSk_1 = VBStrToHPStr(ReqSk(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSk_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSk(1) IsNot Nothing Then
                            .ReqSk_2 = VBStrToHPStr(ReqSk(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSk_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSk(2) IsNot Nothing Then
                            .ReqSk_3 = VBStrToHPStr(ReqSk(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSk_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqEx(0) IsNot Nothing Then
                            .ReqEx_1 = VBStrToHPStr(ReqEx(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqEx_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqEx(1) IsNot Nothing Then
                            .ReqEx_2 = VBStrToHPStr(ReqEx(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqEx_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqEx(2) IsNot Nothing Then
                            .ReqEx_3 = VBStrToHPStr(ReqEx(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqEx_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqDt(0) IsNot Nothing Then
                            .ReqDt_1 = VBStrToHPStr(ReqDt(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqDt_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqDt(1) IsNot Nothing Then
                            .ReqDt_2 = VBStrToHPStr(ReqDt(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqDt_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqDt(2) IsNot Nothing Then
                            .ReqDt_3 = VBStrToHPStr(ReqDt(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqDt_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(0) IsNot Nothing Then
                            .ReqSu_1 = VBStrToHPStr(ReqSu(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(1) IsNot Nothing Then
                            .ReqSu_2 = VBStrToHPStr(ReqSu(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(2) IsNot Nothing Then
                            .ReqSu_3 = VBStrToHPStr(ReqSu(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(3) IsNot Nothing Then
                            .ReqSu_4 = VBStrToHPStr(ReqSu(3).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_4 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(4) IsNot Nothing Then
                            .ReqSu_5 = VBStrToHPStr(ReqSu(4).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_5 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqSu(5) IsNot Nothing Then
                            .ReqSu_6 = VBStrToHPStr(ReqSu(5).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqSu_6 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqPg(0) IsNot Nothing Then
                            .ReqPg_1 = VBStrToHPStr(ReqPg(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqPg_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqPg(1) IsNot Nothing Then
                            .ReqPg_2 = VBStrToHPStr(ReqPg(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqPg_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqPg(2) IsNot Nothing Then
                            .ReqPg_3 = VBStrToHPStr(ReqPg(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqPg_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(0) IsNot Nothing Then
                            .ReqTs_1 = VBStrToHPStr(ReqTs(0).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_1 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(1) IsNot Nothing Then
                            .ReqTs_2 = VBStrToHPStr(ReqTs(1).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_2 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(2) IsNot Nothing Then
                            .ReqTs_3 = VBStrToHPStr(ReqTs(2).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_3 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(3) IsNot Nothing Then
                            .ReqTs_4 = VBStrToHPStr(ReqTs(3).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_4 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(4) IsNot Nothing Then
                            .ReqTs_5 = VBStrToHPStr(ReqTs(4).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_5 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        If ReqTs(5) IsNot Nothing Then
                            .ReqTs_6 = VBStrToHPStr(ReqTs(5).PadRight(1), 1).ToCharArray()
                        Else
                            .ReqTs_6 = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqRf is the same single character as in the QDBI layout.
                        If ReqRf IsNot Nothing Then
                            .ReqRf = VBStrToHPStr(ReqRf.PadRight(1), 1).ToCharArray()
                        Else
                            .ReqRf = VBStrToHPStr(Space(1), 1).ToCharArray()
                        End If
                        ' ReqRfu exists only in this layout. It is a fifty-character string, all
                        ' spaces when Nothing, and the widest field assigned anywhere in this
                        ' method.
                        If ReqRfu IsNot Nothing Then
                            .ReqRfu = VBStrToHPStr(ReqRfu.PadRight(50), 50).ToCharArray()
                        Else
                            .ReqRfu = VBStrToHPStr(Space(50), 50).ToCharArray()
                        End If

                        ' Same read-back as in the QDBI branch, this time from sHPInt.
                        structurestring = sHPInt.AsString

                    End With
                Catch ex As Exception
                    ' This is the same report as in the QDBI branch. Nothing in the text tells the
                    ' two layouts apart.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The rethrow keeps the call from returning a partial string when any field
                    ' fails to convert.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            ' Reached only when the chosen branch finished without an exception, so
            ' structurestring always holds the layout member's output here.
            Return (structurestring)

        End Function


    End Structure

#End Region

End Class
