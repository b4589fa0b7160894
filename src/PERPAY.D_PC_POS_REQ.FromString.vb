' Parses a flat record string into a D_PC_POS_REQ value using one of two field layouts, picked by
' a format name, and exposes that parse and the matching serializer through IMasterfileRetriever.
' FromString first lets the matching layout member (sQDBIInt or sHPInt) split the string into raw
' fields, then converts each raw field with a QSSHPNET helper into a fresh structure's typed
' members and fixed-size arrays. StringToObject and ObjectToString are thin adapters, so generic
' masterfile code can round-trip records without knowing this type. Any failure is shown in a
' message box and then rethrown as an ApplicationException.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetShared
Partial Public Class PERPAY

    Partial Public Structure D_PC_POS_REQ
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new value rather than filling the instance it is called on. It does
        ''' overwrite that instance's sQDBIInt or sHPInt member as a side effect, because the layout
        ''' parse is assigned back to it. The returned oVar never holds the raw layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_POS_REQ

            ' Any exception from layout parsing or from a conversion helper, such as a malformed
            ' field, ends up in the single handler below.
            Try

                ' The indexed assignments below rely on the arrays already being sized by this
                ' constructor. For example, ReqSubject and ReqTest need at least six slots
                ' (indexes 0 to 5), and ReqCredential needs at least three.
                Dim oVar As New D_PC_POS_REQ(Nothing)
                ' The format match ignores case and surrounding spaces, so " qdbi " selects the
                ' QDBI layout. Any other value, including an empty string, falls through to the HP
                ' layout in the Else branch.
                Dim dataFormat As String = Trim(UCase(DataFormatString))

                If dataFormat = "QDBI" Then

                    ' The parsed layout replaces the current instance's sQDBIInt, not a field of
                    ' oVar. Callers that reuse this instance will see the last parsed record
                    ' there.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' RefDi goes through DeflateString with the arguments 2, "0" and True. The HP
                    ' branch converts the same field with plain HPStrToVBStr, so the two layouts
                    ' can give different text for RefDi.
                    oVar.RefDi = QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                    oVar.RefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear)
                    oVar.Position = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Position, 0)
                    ' In this layout Dist and Year have no raw fields of their own. They are
                    ' filled from RefDi and RefYear with the same conversions, so each pair holds
                    ' equal values. The HP branch reads separate numeric Dist and Year fields
                    ' instead.
                    oVar.Dist = QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                    oVar.Year = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear)
                    ' Audit date and time are read as unsigned numbers here, while the HP branch
                    ' decodes the same members with the COMP helpers.
                    oVar.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    oVar.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    oVar.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                    ' Each repeating group maps raw fields numbered _1, _2, _3 onto array indexes
                    ' 0, 1, 2, one slot lower than the field suffix.
                    oVar.ReqCredential(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqCredential_1)
                    oVar.ReqCredential(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqCredential_2)
                    oVar.ReqCredential(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqCredential_3)
                    oVar.ReqSkill(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSkill_1)
                    oVar.ReqSkill(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSkill_2)
                    oVar.ReqSkill(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSkill_3)
                    oVar.ReqExperience(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqExperience_1)
                    oVar.ReqExperience(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqExperience_2)
                    oVar.ReqExperience(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqExperience_3)
                    ' Years of experience are converted as unsigned numbers in this layout and
                    ' with COMPToVar in the HP layout. Like every numeric conversion in this
                    ' method, the call passes 0 as the second argument.
                    oVar.ReqExpYears(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqExpYears_1, 0)
                    oVar.ReqExpYears(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqExpYears_2, 0)
                    oVar.ReqExpYears(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqExpYears_3, 0)
                    oVar.ReqDegree(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqDegree_1)
                    oVar.ReqDegree(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqDegree_2)
                    oVar.ReqDegree(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqDegree_3)
                    ' ReqSubject has six slots and is numeric in both layouts, unlike ReqSu
                    ' further down, which is converted as text.
                    oVar.ReqSubject(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqSubject_1, 0)
                    oVar.ReqSubject(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqSubject_2, 0)
                    oVar.ReqSubject(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqSubject_3, 0)
                    oVar.ReqSubject(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqSubject_4, 0)
                    oVar.ReqSubject(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqSubject_5, 0)
                    oVar.ReqSubject(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqSubject_6, 0)
                    oVar.ReqProgGrad(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqProgGrad_1, 0)
                    oVar.ReqProgGrad(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqProgGrad_2, 0)
                    oVar.ReqProgGrad(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqProgGrad_3, 0)
                    ' ReqTest and ReqTestScore are parallel six-slot groups, so index n of one
                    ' pairs with index n of the other.
                    oVar.ReqTest(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTest_1)
                    oVar.ReqTest(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTest_2)
                    oVar.ReqTest(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTest_3)
                    oVar.ReqTest(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTest_4)
                    oVar.ReqTest(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTest_5)
                    oVar.ReqTest(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTest_6)
                    oVar.ReqTestScore(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqTestScore_1, 0)
                    oVar.ReqTestScore(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqTestScore_2, 0)
                    oVar.ReqTestScore(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqTestScore_3, 0)
                    oVar.ReqTestScore(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqTestScore_4, 0)
                    oVar.ReqTestScore(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqTestScore_5, 0)
                    oVar.ReqTestScore(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ReqTestScore_6, 0)
                    ' The short-named groups from here on (ReqCr, ReqSk, ReqEx, ReqDt, ReqSu,
                    ' ReqPg, ReqTs) are all converted as strings, in group sizes of three or six
                    ' that match the longer groups above.
                    oVar.ReqCr(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqCr_1)
                    oVar.ReqCr(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqCr_2)
                    oVar.ReqCr(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqCr_3)
                    oVar.ReqSk(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSk_1)
                    oVar.ReqSk(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSk_2)
                    oVar.ReqSk(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSk_3)
                    oVar.ReqEx(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqEx_1)
                    oVar.ReqEx(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqEx_2)
                    oVar.ReqEx(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqEx_3)
                    oVar.ReqDt(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqDt_1)
                    oVar.ReqDt(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqDt_2)
                    oVar.ReqDt(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqDt_3)
                    oVar.ReqSu(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSu_1)
                    oVar.ReqSu(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSu_2)
                    oVar.ReqSu(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSu_3)
                    oVar.ReqSu(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSu_4)
                    oVar.ReqSu(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSu_5)
                    oVar.ReqSu(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqSu_6)
                    oVar.ReqPg(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqPg_1)
                    oVar.ReqPg(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqPg_2)
                    oVar.ReqPg(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqPg_3)
                    oVar.ReqTs(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTs_1)
                    oVar.ReqTs(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTs_2)
                    oVar.ReqTs(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTs_3)
                    oVar.ReqTs(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTs_4)
                    oVar.ReqTs(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTs_5)
                    oVar.ReqTs(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqTs_6)
                    ' ReqRf is the last field this layout supplies. ReqRfu is never assigned in
                    ' this branch, so it keeps whatever value the constructor gave it.
                    oVar.ReqRf = QSSHPNET.HPStrToVBStr(sQDBIInt.ReqRf)

                Else

                    ' Every format name other than QDBI lands here. The parse overwrites this
                    ' instance's sHPInt, in the same way the QDBI branch overwrites sQDBIInt.
                    sHPInt = sHPInt.FromString(str)

                    ' Unlike the QDBI branch, RefDi and RefYear are plain string conversions here,
                    ' with no padding or year translation.
                    oVar.RefDi = QSSHPNET.HPStrToVBStr(sHPInt.RefDi)
                    oVar.RefYear = QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
                    oVar.Position = QSSHPNET.HPUnsignedNumToVar(sHPInt.Position, 0)
                    ' Dist and Year come from their own raw fields in this layout and are
                    ' converted as numbers.
                    oVar.Dist = QSSHPNET.HPUnsignedNumToVar(sHPInt.Dist, 0)
                    oVar.Year = QSSHPNET.HPUnsignedNumToVar(sHPInt.Year, 0)
                    ' Audit date and time use the COMP helpers in this layout, unlike the
                    ' unsigned-number helpers in the QDBI branch.
                    oVar.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                    oVar.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                    oVar.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                    oVar.ReqCredential(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqCredential_1)
                    oVar.ReqCredential(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqCredential_2)
                    oVar.ReqCredential(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqCredential_3)
                    oVar.ReqSkill(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSkill_1)
                    oVar.ReqSkill(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSkill_2)
                    oVar.ReqSkill(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSkill_3)
                    oVar.ReqExperience(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqExperience_1)
                    oVar.ReqExperience(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqExperience_2)
                    oVar.ReqExperience(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqExperience_3)
                    ' Experience years and, further down, test scores use COMPToVar here. Subjects
                    ' and program grades stay unsigned-number conversions in both layouts.
                    oVar.ReqExpYears(0) = QSSHPNET.COMPToVar(sHPInt.ReqExpYears_1, 0)
                    oVar.ReqExpYears(1) = QSSHPNET.COMPToVar(sHPInt.ReqExpYears_2, 0)
                    oVar.ReqExpYears(2) = QSSHPNET.COMPToVar(sHPInt.ReqExpYears_3, 0)
                    oVar.ReqDegree(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqDegree_1)
                    oVar.ReqDegree(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqDegree_2)
                    oVar.ReqDegree(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqDegree_3)
                    oVar.ReqSubject(0) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqSubject_1, 0)
                    oVar.ReqSubject(1) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqSubject_2, 0)
                    oVar.ReqSubject(2) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqSubject_3, 0)
                    oVar.ReqSubject(3) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqSubject_4, 0)
                    oVar.ReqSubject(4) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqSubject_5, 0)
                    oVar.ReqSubject(5) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqSubject_6, 0)
                    oVar.ReqProgGrad(0) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqProgGrad_1, 0)
                    oVar.ReqProgGrad(1) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqProgGrad_2, 0)
                    oVar.ReqProgGrad(2) = QSSHPNET.HPUnsignedNumToVar(sHPInt.ReqProgGrad_3, 0)
                    oVar.ReqTest(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTest_1)
                    oVar.ReqTest(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTest_2)
                    oVar.ReqTest(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTest_3)
                    oVar.ReqTest(3) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTest_4)
                    oVar.ReqTest(4) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTest_5)
                    oVar.ReqTest(5) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTest_6)
                    oVar.ReqTestScore(0) = QSSHPNET.COMPToVar(sHPInt.ReqTestScore_1, 0)
                    oVar.ReqTestScore(1) = QSSHPNET.COMPToVar(sHPInt.ReqTestScore_2, 0)
                    oVar.ReqTestScore(2) = QSSHPNET.COMPToVar(sHPInt.ReqTestScore_3, 0)
                    oVar.ReqTestScore(3) = QSSHPNET.COMPToVar(sHPInt.ReqTestScore_4, 0)
                    oVar.ReqTestScore(4) = QSSHPNET.COMPToVar(sHPInt.ReqTestScore_5, 0)
                    oVar.ReqTestScore(5) = QSSHPNET.COMPToVar(sHPInt.ReqTestScore_6, 0)
                    oVar.ReqCr(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqCr_1)
                    oVar.ReqCr(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqCr_2)
                    oVar.ReqCr(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqCr_3)
                    oVar.ReqSk(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSk_1)
                    oVar.ReqSk(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSk_2)
                    oVar.ReqSk(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSk_3)
                    oVar.ReqEx(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqEx_1)
                    oVar.ReqEx(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqEx_2)
                    oVar.ReqEx(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqEx_3)
                    oVar.ReqDt(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqDt_1)
                    oVar.ReqDt(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqDt_2)
                    oVar.ReqDt(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqDt_3)
                    oVar.ReqSu(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSu_1)
                    oVar.ReqSu(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSu_2)
                    oVar.ReqSu(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSu_3)
                    oVar.ReqSu(3) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSu_4)
                    oVar.ReqSu(4) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSu_5)
                    oVar.ReqSu(5) = QSSHPNET.HPStrToVBStr(sHPInt.ReqSu_6)
                    oVar.ReqPg(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqPg_1)
                    oVar.ReqPg(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqPg_2)
                    oVar.ReqPg(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqPg_3)
                    oVar.ReqTs(0) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTs_1)
                    oVar.ReqTs(1) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTs_2)
                    oVar.ReqTs(2) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTs_3)
                    oVar.ReqTs(3) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTs_4)
                    oVar.ReqTs(4) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTs_5)
                    oVar.ReqTs(5) = QSSHPNET.HPStrToVBStr(sHPInt.ReqTs_6)
                    oVar.ReqRf = QSSHPNET.HPStrToVBStr(sHPInt.ReqRf)
                    ' ReqRfu is filled only in this branch, which makes it the one member that
                    ' only the HP layout sets.
                    oVar.ReqRfu = QSSHPNET.HPStrToVBStr(sHPInt.ReqRfu)

                End If

                ' Control reaches this point only if every conversion succeeded, so a partly
                ' filled oVar is never returned.
                Return oVar

            Catch ex As Exception

                ' The message box blocks until the user dismisses it, so this path needs an
                ' interactive session. The text includes the original message and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                ' The original exception is not attached as InnerException. Its message and stack
                ' trace survive only inside this text, so callers must catch ApplicationException
                ' and read the message.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function

        ''' <summary>
        ''' The obj argument is ignored. The instance this is called on is serialized through
        ''' AsString in the requested format, so callers should invoke it on the record they want
        ''' written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. Like FromString, it leaves the
        ''' freshly parsed raw layout in this instance's sQDBIInt or sHPInt.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

    End Structure    'D_PC_POS_REQ

End Class
