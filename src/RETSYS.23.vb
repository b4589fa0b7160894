' Turns one D_PERS_TRANS record into a fixed-width text record in one of two layouts, chosen by a
' format key. AsString copies each field of the structure into either sQDBIInt or sHPInt. Strings
' are right-padded to a fixed width, and numbers and dates go through the shared conversion
' helpers. The result is the chosen inner record's own AsString. A null string field becomes
' blanks of that field's width instead of failing, and any exception is shown in a message box and
' then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.CoreRoutines
Imports LorroZo.TELTANORNetBase
Partial Public Class RETSYS

    Partial Public Structure D_PERS_TRANS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The key is upper-cased and trimmed before matching, so " qdbi " selects the QDBI layout,
        ''' and any other key falls through to the Case Else layout.
        ''' </summary>
        Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Every string field uses the same guard: a non-null value is padded, and
                        ' a null one is replaced by Space of the same width, so the helper always
                        ' receives a value.
                        With sQDBIInt
                            ' PadRight only widens a value. For example, "12" padded to 9 becomes
                            ' "12" followed by seven spaces. A value longer than the width is
                            ' passed on at full length, and VBStrToHPStr receives the width as a
                            ' separate argument.
                            If DptSsn IsNot Nothing Then .DptSsn = VBStrToHPStr(DptSsn.PadRight(9), 9) Else .DptSsn = VBStrToHPStr(Space(9), 9)
                            ' In this layout the year is four wide and goes through
                            ' VBStrToQDBIYear with "XXXX". The other layout stores DptRepYear as a
                            ' plain two-character string.
                            If DptRepYear IsNot Nothing Then .DptRepYear = VBStrToQDBIYear(DptRepYear.PadRight(4), "XXXX") Else .DptRepYear = VBStrToQDBIYear(Space(4), "XXXX")
                            If DptRepMonth IsNot Nothing Then .DptRepMonth = VBStrToHPStr(DptRepMonth.PadRight(2), 2) Else .DptRepMonth = VBStrToHPStr(Space(2), 2)
                            If DptWrNo IsNot Nothing Then .DptWrNo = VBStrToHPStr(DptWrNo.PadRight(8), 8) Else .DptWrNo = VBStrToHPStr(Space(8), 8)
                            If DptWrNo2 IsNot Nothing Then .DptWrNo2 = VBStrToHPStr(DptWrNo2.PadRight(8), 8) Else .DptWrNo2 = VBStrToHPStr(Space(8), 8)
                            ' DptDiNo is three wide here and is built by InflateString with "0"
                            ' and False. The other layout stores it as a plain two-character
                            ' string.
                            If DptDiNo IsNot Nothing Then .DptDiNo = InflateString(DptDiNo.PadRight(3), 3, "0", False) Else .DptDiNo = InflateString(Space(3), 3, "0", False)
                            ' Numeric fields have no null guard; the Var helpers receive the raw
                            ' value with explicit digit and decimal arguments, 4 and 0 here.
                            .DptSeqNo = VarToHPUnsignedNum(DptSeqNo, 4, 0)
                            If DptStatus IsNot Nothing Then .DptStatus = VBStrToHPStr(DptStatus.PadRight(2), 2) Else .DptStatus = VBStrToHPStr(Space(2), 2)
                            If DptPersCoverageCode IsNot Nothing Then .DptPersCoverageCode = VBStrToHPStr(DptPersCoverageCode.PadRight(6), 6) Else .DptPersCoverageCode = VBStrToHPStr(Space(6), 6)
                            If DptServMonth IsNot Nothing Then .DptServMonth = VBStrToHPStr(DptServMonth.PadRight(2), 2) Else .DptServMonth = VBStrToHPStr(Space(2), 2)
                            ' When DptServYear is present it goes through getFullYear. When it is
                            ' null the field is set to four raw spaces, without the VBStrToHPStr
                            ' call that other null fields still get.
                            If DptServYear IsNot Nothing Then .DptServYear = getFullYear(DptServYear.PadRight(4)) Else .DptServYear = Space(4)
                            If DptRetPayCode IsNot Nothing Then .DptRetPayCode = VBStrToHPStr(DptRetPayCode.PadRight(2), 2) Else .DptRetPayCode = VBStrToHPStr(Space(2), 2)
                            ' Signed amounts use VarToQDBISignedNum with 5 and 2 in this layout.
                            ' The Case Else layout converts the same fields with VarToCOMP3.
                            .DptRetBaseSalary = VarToQDBISignedNum(DptRetBaseSalary, 5, 2)
                            .DptRetGross = VarToQDBISignedNum(DptRetGross, 5, 2)
                            .DptRetRate = VarToQDBISignedNum(DptRetRate, 5, 2)
                            .DptUnits = VarToQDBISignedNum(DptUnits, 5, 2)
                            If DptRetContCode IsNot Nothing Then .DptRetContCode = VBStrToHPStr(DptRetContCode.PadRight(2), 2) Else .DptRetContCode = VBStrToHPStr(Space(2), 2)
                            .DptRetContAmt = VarToQDBISignedNum(DptRetContAmt, 5, 2)
                            .DptSurvBen = VarToQDBISignedNum(DptSurvBen, 5, 2)
                            If DptBoContCode IsNot Nothing Then .DptBoContCode = VBStrToHPStr(DptBoContCode.PadRight(2), 2) Else .DptBoContCode = VBStrToHPStr(Space(2), 2)
                            .DptBoContAmt = VarToQDBISignedNum(DptBoContAmt, 5, 2)
                            If DptWorkSched IsNot Nothing Then .DptWorkSched = VBStrToHPStr(DptWorkSched.PadRight(4), 4) Else .DptWorkSched = VBStrToHPStr(Space(4), 4)
                            ' DptAuditId is eight wide in this layout but only four wide in the
                            ' Case Else layout, so the two outputs differ in length.
                            If DptAuditId IsNot Nothing Then .DptAuditId = VBStrToHPStr(DptAuditId.PadRight(8), 8) Else .DptAuditId = VBStrToHPStr(Space(8), 8)
                            ' Audit date and time use the unsigned helpers, and the time is given
                            ' 8 digits. The other layout uses VBDateToCOMP and gives the time 6
                            ' digits.
                            .DptAuditDate = VBDateToHPUnsignedNum(DptAuditDate)
                            .DptAuditTime = VarToHPUnsignedNum(DptAuditTime, 8, 0)
                            If DptExtValidFlag IsNot Nothing Then .DptExtValidFlag = VBStrToHPStr(DptExtValidFlag.PadRight(2), 2) Else .DptExtValidFlag = VBStrToHPStr(Space(2), 2)
                            ' Both service dates are written identically in the two layouts, as
                            ' 8-character strings from VBDateToHPStr.
                            .DptServBegDate = VBDateToHPStr(DptServBegDate, 8)
                            .DptServEndDate = VBDateToHPStr(DptServEndDate, 8)
                            .DptPuContAmt = VarToQDBISignedNum(DptPuContAmt, 5, 2)
                            If DptScType IsNot Nothing Then .DptScType = VBStrToHPStr(DptScType.PadRight(4), 4) Else .DptScType = VBStrToHPStr(Space(4), 4)
                            If DptScCat IsNot Nothing Then .DptScCat = VBStrToHPStr(DptScCat.PadRight(4), 4) Else .DptScCat = VBStrToHPStr(Space(4), 4)
                            If DptMiscFlags IsNot Nothing Then .DptMiscFlags = VBStrToHPStr(DptMiscFlags.PadRight(20), 20) Else .DptMiscFlags = VBStrToHPStr(Space(20), 20)
                            ' DptApptId is written only in this layout; the Case Else layout has
                            ' no such field.
                            If DptApptId IsNot Nothing Then .DptApptId = VBStrToHPStr(DptApptId.PadRight(10), 10) Else .DptApptId = VBStrToHPStr(Space(10), 10)
                        End With
                        ' The inner record's AsString sets the field order and total width, so a
                        ' new field has to be added to that record as well as here.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        ' The message box appears before the exception is raised. The new
                        ' ApplicationException carries only the text of the original message and
                        ' stack trace, not the original exception object.
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' This is the default layout for any key other than QDBI. It starts with extra
                ' one- and nine-character pieces and uses the COMP helpers for its numbers.
                Case Else
                    Try
                        With sHPInt
                            ' DptSsn0, DptSsn02 and DptSsn2 appear only in this layout. Each
                            ' one-character piece comes before a nine-character value.
                            If DptSsn0 IsNot Nothing Then .DptSsn0 = VBStrToHPStr(DptSsn0.PadRight(1), 1) Else .DptSsn0 = VBStrToHPStr(Space(1), 1)
                            If DptSsn IsNot Nothing Then .DptSsn = VBStrToHPStr(DptSsn.PadRight(9), 9) Else .DptSsn = VBStrToHPStr(Space(9), 9)
                            If DptSsn02 IsNot Nothing Then .DptSsn02 = VBStrToHPStr(DptSsn02.PadRight(1), 1) Else .DptSsn02 = VBStrToHPStr(Space(1), 1)
                            If DptSsn2 IsNot Nothing Then .DptSsn2 = VBStrToHPStr(DptSsn2.PadRight(9), 9) Else .DptSsn2 = VBStrToHPStr(Space(9), 9)
                            ' Here the year is copied as a two-character string without any year
                            ' conversion, unlike the four-wide QDBI year.
                            If DptRepYear IsNot Nothing Then .DptRepYear = VBStrToHPStr(DptRepYear.PadRight(2), 2) Else .DptRepYear = VBStrToHPStr(Space(2), 2)
                            If DptRepMonth IsNot Nothing Then .DptRepMonth = VBStrToHPStr(DptRepMonth.PadRight(2), 2) Else .DptRepMonth = VBStrToHPStr(Space(2), 2)
                            If DptWrNo IsNot Nothing Then .DptWrNo = VBStrToHPStr(DptWrNo.PadRight(8), 8) Else .DptWrNo = VBStrToHPStr(Space(8), 8)
                            If DptWrNo2 IsNot Nothing Then .DptWrNo2 = VBStrToHPStr(DptWrNo2.PadRight(8), 8) Else .DptWrNo2 = VBStrToHPStr(Space(8), 8)
                            If DptDiNo IsNot Nothing Then .DptDiNo = VBStrToHPStr(DptDiNo.PadRight(2), 2) Else .DptDiNo = VBStrToHPStr(Space(2), 2)
                            ' DptSeqNo keeps the same 4 and 0 arguments as in the QDBI branch but
                            ' goes through VarToCOMP.
                            .DptSeqNo = VarToCOMP(DptSeqNo, 4, 0)
                            If DptStatus IsNot Nothing Then .DptStatus = VBStrToHPStr(DptStatus.PadRight(2), 2) Else .DptStatus = VBStrToHPStr(Space(2), 2)
                            If DptPersCoverageCode IsNot Nothing Then .DptPersCoverageCode = VBStrToHPStr(DptPersCoverageCode.PadRight(6), 6) Else .DptPersCoverageCode = VBStrToHPStr(Space(6), 6)
                            If DptServMonth IsNot Nothing Then .DptServMonth = VBStrToHPStr(DptServMonth.PadRight(2), 2) Else .DptServMonth = VBStrToHPStr(Space(2), 2)
                            If DptServYear IsNot Nothing Then .DptServYear = VBStrToHPStr(DptServYear.PadRight(2), 2) Else .DptServYear = VBStrToHPStr(Space(2), 2)
                            If DptRetPayCode IsNot Nothing Then .DptRetPayCode = VBStrToHPStr(DptRetPayCode.PadRight(2), 2) Else .DptRetPayCode = VBStrToHPStr(Space(2), 2)
                            ' Amounts keep the same 5 and 2 arguments as in the QDBI branch, so
                            ' only the encoding helper changes between the layouts.
                            .DptRetBaseSalary = VarToCOMP3(DptRetBaseSalary, 5, 2)
                            .DptRetGross = VarToCOMP3(DptRetGross, 5, 2)
                            .DptRetRate = VarToCOMP3(DptRetRate, 5, 2)
                            .DptUnits = VarToCOMP3(DptUnits, 5, 2)
                            If DptRetContCode IsNot Nothing Then .DptRetContCode = VBStrToHPStr(DptRetContCode.PadRight(2), 2) Else .DptRetContCode = VBStrToHPStr(Space(2), 2)
                            .DptRetContAmt = VarToCOMP3(DptRetContAmt, 5, 2)
                            .DptSurvBen = VarToCOMP3(DptSurvBen, 5, 2)
                            If DptBoContCode IsNot Nothing Then .DptBoContCode = VBStrToHPStr(DptBoContCode.PadRight(2), 2) Else .DptBoContCode = VBStrToHPStr(Space(2), 2)
                            .DptBoContAmt = VarToCOMP3(DptBoContAmt, 5, 2)
                            If DptWorkSched IsNot Nothing Then .DptWorkSched = VBStrToHPStr(DptWorkSched.PadRight(4), 4) Else .DptWorkSched = VBStrToHPStr(Space(4), 4)
                            If DptAuditId IsNot Nothing Then .DptAuditId = VBStrToHPStr(DptAuditId.PadRight(4), 4) Else .DptAuditId = VBStrToHPStr(Space(4), 4)
                            .DptAuditDate = VBDateToCOMP(DptAuditDate)
                            ' The time is converted with 6 digits here against 8 in the QDBI
                            ' branch. A value that fits one layout is not guaranteed to fit the
                            ' other.
                            .DptAuditTime = VarToCOMP(DptAuditTime, 6, 0)
                            If DptExtValidFlag IsNot Nothing Then .DptExtValidFlag = VBStrToHPStr(DptExtValidFlag.PadRight(2), 2) Else .DptExtValidFlag = VBStrToHPStr(Space(2), 2)
                            .DptServBegDate = VBDateToHPStr(DptServBegDate, 8)
                            .DptServEndDate = VBDateToHPStr(DptServEndDate, 8)
                            .DptPuContAmt = VarToCOMP3(DptPuContAmt, 5, 2)
                            If DptScType IsNot Nothing Then .DptScType = VBStrToHPStr(DptScType.PadRight(4), 4) Else .DptScType = VBStrToHPStr(Space(4), 4)
                            If DptScCat IsNot Nothing Then .DptScCat = VBStrToHPStr(DptScCat.PadRight(4), 4) Else .DptScCat = VBStrToHPStr(Space(4), 4)
                            ' DptMiscFlags is the last field filled in this layout.
                            If DptMiscFlags IsNot Nothing Then .DptMiscFlags = VBStrToHPStr(DptMiscFlags.PadRight(20), 20) Else .DptMiscFlags = VBStrToHPStr(Space(20), 20)
                        End With
                        Return sHPInt.AsString
                    Catch ex As Exception
                        ' The error text is word for word the same as in the QDBI branch, so the
                        ' message does not say which layout failed.
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure


End Class
