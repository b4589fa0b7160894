' Converts one raw record string into a filled D_PI_EMP_DETAIL value, choosing between two input
' layouts by a format name. The text is first parsed into a raw layout structure held in a field:
' sQDBIInt for the "QDBI" format, sHPInt for any other. Each raw field is then decoded into the
' matching member by a QSSHPNET helper chosen per field and per layout. The two interface methods
' at the end route IMasterfileRetriever calls to FromString and AsString, and any decoding error
' is shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "D_PI_EMP_DETAIL Structure"


    ''' <summary>
    ''' D_PI_EMP_DETAIL Structure corresponds to HP Database D_PI_EMP_DETAIL
    ''' </summary>
    Partial Public Structure D_PI_EMP_DETAIL
        Implements TELTANORNetBase.IMasterfileRetriever

        '        10 DPD-TERM PIC 9 COMP.
        '        10 DPD-SUB-TERM PIC 9 COMP.
        '        10 DPD-FILLER-1 PIC X.
        '        10 DPD-SSN0 PIC 9(8) COMP.
        '        10 DPD-SSN02 PIC 9(8) COMP.

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PI_EMP_DETAIL

            ' The record is built in this local and copied to the result only after every field
            ' has decoded, so a failure part-way never hands back a half-filled record.
            Dim FromStringInt As D_PI_EMP_DETAIL
            Try

                ' Any field that a branch does not assign keeps whatever this constructor call
                ' gives it; in the QDBI branch that includes DpdSsn0 and DpdSsn02.
                FromStringInt = New D_PI_EMP_DETAIL(Nothing)

                ' Matching ignores case and surrounding spaces, so " qdbi " becomes "QDBI" and
                ' takes the first branch, while "HP", an empty string or any other text falls to
                ' Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parse result is stored back into the sQDBIInt field, so the raw
                        ' layout from the last call stays on this instance; because the structure
                        ' is a value type, that only changes the copy FromString was called on.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' In this layout the key fields go through DeflateString and
                            ' QDBIYearToVBStr, whereas the HP branch reads DpdDiSsn and DpdYear as
                            ' plain HP strings, so key handling has to be changed in both branches
                            ' together.
                            FromStringInt.DpdDiSsn = QSSHPNET.DeflateString(New String(.DpdDiSsn), 2, "0", True)
                            FromStringInt.DpdYear = QSSHPNET.QDBIYearToVBStr(New String(.DpdYear), "XX")
                            FromStringInt.DpdTerm = QSSHPNET.HPUnsignedNumToVar(New String(.DpdTerm), 0)
                            FromStringInt.DpdSubTerm = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSubTerm), 0)
                            FromStringInt.DpdSsn = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSsn), 0)
                            ' Here the second key group (DpdDiNo, DpdYearNo, DpdTerm2,
                            ' DpdSubTerm2, DpdDiSsn2, DpdSsn2) is filled from the same raw fields
                            ' as the first group, so in this format both groups always come out
                            ' equal.
                            FromStringInt.DpdDiNo = QSSHPNET.DeflateString(New String(.DpdDiSsn), 2, "0", True)
                            FromStringInt.DpdYearNo = QSSHPNET.QDBIYearToVBStr(New String(.DpdYear), "XX")
                            FromStringInt.DpdTerm2 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdTerm), 0)
                            FromStringInt.DpdSubTerm2 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSubTerm), 0)
                            FromStringInt.DpdDiSsn2 = QSSHPNET.DeflateString(New String(.DpdDiSsn), 2, "0", True)
                            FromStringInt.DpdSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSsn), 0)
                            FromStringInt.DpdRecordId = QSSHPNET.HPUnsignedNumToVar(New String(.DpdRecordId), 0)
                            ' Plain text fields use HPStrToVBStr in both branches, so only the
                            ' numeric, date and key fields differ between the layouts.
                            FromStringInt.DpdDivisionCode = QSSHPNET.HPStrToVBStr(New String(.DpdDivisionCode))
                            FromStringInt.DpdDeptCode = QSSHPNET.HPStrToVBStr(New String(.DpdDeptCode))
                            FromStringInt.DpdSection = QSSHPNET.HPStrToVBStr(New String(.DpdSection))
                            FromStringInt.DpdCourse = QSSHPNET.HPStrToVBStr(New String(.DpdCourse))
                            FromStringInt.DpdCourseDesc = QSSHPNET.HPStrToVBStr(New String(.DpdCourseDesc))
                            FromStringInt.DpdInstrMethod = QSSHPNET.HPStrToVBStr(New String(.DpdInstrMethod))
                            FromStringInt.DpdStatus = QSSHPNET.HPStrToVBStr(New String(.DpdStatus))
                            FromStringInt.DpdSrsPayType = QSSHPNET.HPStrToVBStr(New String(.DpdSrsPayType))
                            FromStringInt.DpdIrregDaysHrs = QSSHPNET.HPStrToVBStr(New String(.DpdIrregDaysHrs))
                            FromStringInt.DpdHrsNeContact = QSSHPNET.HPStrToVBStr(New String(.DpdHrsNeContact))
                            FromStringInt.DpdSplitRetro = QSSHPNET.HPStrToVBStr(New String(.DpdSplitRetro))
                            FromStringInt.Filler = QSSHPNET.HPStrToVBStr(New String(.Filler))
                            FromStringInt.DpdDays = QSSHPNET.HPStrToVBStr(New String(.DpdDays))
                            FromStringInt.DpdTimeBegin = QSSHPNET.HPStrToVBStr(New String(.DpdTimeBegin))
                            FromStringInt.DpdTimeEnd = QSSHPNET.HPStrToVBStr(New String(.DpdTimeEnd))
                            ' QDBI start and end dates are decoded by HPUnsignedNumToVBDate; the
                            ' HP branch uses COMPToVBDate for start, end and audit dates but the
                            ' same HPUnsignedNumToVBDate for DpdDatePosted.
                            FromStringInt.DpdDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(.DpdDateStart))
                            FromStringInt.DpdDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(.DpdDateEnd))
                            FromStringInt.DpdWeeks = QSSHPNET.HPUnsignedNumToVar(New String(.DpdWeeks), 0)
                            FromStringInt.DpdConcurrentId = QSSHPNET.HPStrToVBStr(New String(.DpdConcurrentId))
                            FromStringInt.DpdWeeklyLoadHrs = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.DpdWeeklyLoadHrs), 2))
                            ' DpdTotalDays is decoded with COMPToVar in both branches, unlike the
                            ' other decimal and date fields, whose helper depends on the format.
                            FromStringInt.DpdTotalDays = QSSHPNET.COMPToVar(New String(.DpdTotalDays), 0)
                            FromStringInt.DpdFinalsAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.DpdFinalsAdj), 2))
                            FromStringInt.DpdTotalHours = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.DpdTotalHours), 2))
                            FromStringInt.DpdRoom = QSSHPNET.HPStrToVBStr(New String(.DpdRoom))
                            FromStringInt.DpdUnits = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.DpdUnits), 2))
                            FromStringInt.DpdAcctclassExt = QSSHPNET.HPStrToVBStr(New String(.DpdAcctclassExt))
                            FromStringInt.DpdSalarySched = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSalarySched), 0)
                            FromStringInt.DpdRangeOrClass = QSSHPNET.HPStrToVBStr(New String(.DpdRangeOrClass))
                            FromStringInt.DpdStep = QSSHPNET.HPUnsignedNumToVar(New String(.DpdStep), 0)
                            FromStringInt.DpdRetAc = QSSHPNET.HPStrToVBStr(New String(.DpdRetAc))
                            FromStringInt.DpdRetPc = QSSHPNET.HPStrToVBStr(New String(.DpdRetPc))
                            FromStringInt.DpdRetCc = QSSHPNET.HPStrToVBStr(New String(.DpdRetCc))
                            FromStringInt.DpdPayType = QSSHPNET.HPStrToVBStr(New String(.DpdPayType))
                            FromStringInt.DpdPaySched = QSSHPNET.HPStrToVBStr(New String(.DpdPaySched))
                            FromStringInt.DpdStaDedProfile = QSSHPNET.HPStrToVBStr(New String(.DpdStaDedProfile))
                            FromStringInt.DpdOldRate = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.DpdOldRate), 2))
                            FromStringInt.DpdOldPayment = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(.DpdOldPayment), 2))
                            FromStringInt.DpdPayrollBeg = QSSHPNET.HPStrToVBStr(New String(.DpdPayrollBeg))
                            FromStringInt.DpdPayrollEnd = QSSHPNET.HPStrToVBStr(New String(.DpdPayrollEnd))
                            FromStringInt.DpdDatePosted = QSSHPNET.HPUnsignedNumToVBDate(New String(.DpdDatePosted))
                            FromStringInt.Rfu = QSSHPNET.HPStrToVBStr(New String(.Rfu))
                            FromStringInt.DpdAuditId = QSSHPNET.HPStrToVBStr(New String(.DpdAuditId))
                            FromStringInt.DpdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.DpdAuditDate))
                            ' In this layout DpdAuditTime goes through HPUnsignedNumToVar, while
                            ' the HP branch decodes it with COMPToVar.
                            FromStringInt.DpdAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.DpdAuditTime), 0)
                        End With
                    Case Else
                        ' Any format name other than "QDBI" is parsed into sHPInt, which, like
                        ' sQDBIInt, keeps the last parsed raw record on this copy of the
                        ' structure.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            FromStringInt.DpdDiSsn = QSSHPNET.HPStrToVBStr(New String(.DpdDiSsn))
                            FromStringInt.DpdYear = QSSHPNET.HPStrToVBStr(New String(.DpdYear))
                            FromStringInt.DpdTerm = QSSHPNET.HPUnsignedNumToVar(New String(.DpdTerm), 0)
                            FromStringInt.DpdSubTerm = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSubTerm), 0)
                            ' DpdSsn0 and, further down, DpdSsn02 are read only in this branch;
                            ' the QDBI branch never assigns them.
                            FromStringInt.DpdSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSsn0), 0)
                            FromStringInt.DpdSsn = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSsn), 0)
                            FromStringInt.DpdDiNo = QSSHPNET.HPStrToVBStr(New String(.DpdDiNo))
                            FromStringInt.DpdYearNo = QSSHPNET.HPStrToVBStr(New String(.DpdYearNo))
                            FromStringInt.DpdTerm2 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdTerm2), 0)
                            FromStringInt.DpdSubTerm2 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSubTerm2), 0)
                            FromStringInt.DpdDiSsn2 = QSSHPNET.HPStrToVBStr(New String(.DpdDiSsn2))
                            '        10 DPD-SSN02 PIC 9(8) COMP.
                            FromStringInt.DpdSsn02 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSsn02), 0)
                            FromStringInt.DpdSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSsn2), 0)
                            FromStringInt.DpdRecordId = QSSHPNET.HPUnsignedNumToVar(New String(.DpdRecordId), 0)
                            FromStringInt.DpdDivisionCode = QSSHPNET.HPStrToVBStr(New String(.DpdDivisionCode))
                            FromStringInt.DpdDeptCode = QSSHPNET.HPStrToVBStr(New String(.DpdDeptCode))
                            FromStringInt.DpdSection = QSSHPNET.HPStrToVBStr(New String(.DpdSection))
                            FromStringInt.DpdCourse = QSSHPNET.HPStrToVBStr(New String(.DpdCourse))
                            FromStringInt.DpdCourseDesc = QSSHPNET.HPStrToVBStr(New String(.DpdCourseDesc))
                            FromStringInt.DpdInstrMethod = QSSHPNET.HPStrToVBStr(New String(.DpdInstrMethod))
                            FromStringInt.DpdStatus = QSSHPNET.HPStrToVBStr(New String(.DpdStatus))
                            FromStringInt.DpdSrsPayType = QSSHPNET.HPStrToVBStr(New String(.DpdSrsPayType))
                            FromStringInt.DpdIrregDaysHrs = QSSHPNET.HPStrToVBStr(New String(.DpdIrregDaysHrs))
                            FromStringInt.DpdHrsNeContact = QSSHPNET.HPStrToVBStr(New String(.DpdHrsNeContact))
                            FromStringInt.DpdSplitRetro = QSSHPNET.HPStrToVBStr(New String(.DpdSplitRetro))
                            FromStringInt.Filler = QSSHPNET.HPStrToVBStr(New String(.Filler))
                            FromStringInt.DpdDays = QSSHPNET.HPStrToVBStr(New String(.DpdDays))
                            FromStringInt.DpdTimeBegin = QSSHPNET.HPStrToVBStr(New String(.DpdTimeBegin))
                            FromStringInt.DpdTimeEnd = QSSHPNET.HPStrToVBStr(New String(.DpdTimeEnd))
                            FromStringInt.DpdDateStart = QSSHPNET.COMPToVBDate(New String(.DpdDateStart))
                            FromStringInt.DpdDateEnd = QSSHPNET.COMPToVBDate(New String(.DpdDateEnd))
                            FromStringInt.DpdWeeks = QSSHPNET.HPUnsignedNumToVar(New String(.DpdWeeks), 0)
                            FromStringInt.DpdConcurrentId = QSSHPNET.HPStrToVBStr(New String(.DpdConcurrentId))
                            FromStringInt.DpdWeeklyLoadHrs = QSSHPNET.COMP3ToVar(New String(.DpdWeeklyLoadHrs), 5, 2)
                            FromStringInt.DpdTotalDays = QSSHPNET.COMPToVar(New String(.DpdTotalDays), 0)
                            FromStringInt.DpdFinalsAdj = QSSHPNET.COMP3ToVar(New String(.DpdFinalsAdj), 5, 2)
                            FromStringInt.DpdTotalHours = QSSHPNET.COMP3ToVar(New String(.DpdTotalHours), 5, 2)
                            FromStringInt.DpdRoom = QSSHPNET.HPStrToVBStr(New String(.DpdRoom))
                            FromStringInt.DpdUnits = QSSHPNET.COMP3ToVar(New String(.DpdUnits), 5, 2)
                            FromStringInt.DpdAcctclassExt = QSSHPNET.HPStrToVBStr(New String(.DpdAcctclassExt))
                            FromStringInt.DpdSalarySched = QSSHPNET.HPUnsignedNumToVar(New String(.DpdSalarySched), 0)
                            FromStringInt.DpdRangeOrClass = QSSHPNET.HPStrToVBStr(New String(.DpdRangeOrClass))
                            FromStringInt.DpdStep = QSSHPNET.HPUnsignedNumToVar(New String(.DpdStep), 0)
                            FromStringInt.DpdRetAc = QSSHPNET.HPStrToVBStr(New String(.DpdRetAc))
                            FromStringInt.DpdRetPc = QSSHPNET.HPStrToVBStr(New String(.DpdRetPc))
                            FromStringInt.DpdRetCc = QSSHPNET.HPStrToVBStr(New String(.DpdRetCc))
                            FromStringInt.DpdPayType = QSSHPNET.HPStrToVBStr(New String(.DpdPayType))
                            FromStringInt.DpdPaySched = QSSHPNET.HPStrToVBStr(New String(.DpdPaySched))
                            FromStringInt.DpdStaDedProfile = QSSHPNET.HPStrToVBStr(New String(.DpdStaDedProfile))
                            FromStringInt.DpdOldRate = QSSHPNET.COMP3ToVar(New String(.DpdOldRate), 5, 2)
                            FromStringInt.DpdOldPayment = QSSHPNET.COMP3ToVar(New String(.DpdOldPayment), 5, 2)
                            FromStringInt.DpdPayrollBeg = QSSHPNET.HPStrToVBStr(New String(.DpdPayrollBeg))
                            FromStringInt.DpdPayrollEnd = QSSHPNET.HPStrToVBStr(New String(.DpdPayrollEnd))
                            FromStringInt.DpdDatePosted = QSSHPNET.HPUnsignedNumToVBDate(New String(.DpdDatePosted))
                            FromStringInt.Rfu = QSSHPNET.HPStrToVBStr(New String(.Rfu))
                            FromStringInt.DpdAuditId = QSSHPNET.HPStrToVBStr(New String(.DpdAuditId))
                            ' The audit date and time both use COMP helpers here, where the QDBI
                            ' branch uses HPUnsignedNumToVBDate and HPUnsignedNumToVar for the
                            ' same two fields.
                            FromStringInt.DpdAuditDate = QSSHPNET.COMPToVBDate(New String(.DpdAuditDate))
                            FromStringInt.DpdAuditTime = QSSHPNET.COMPToVar(New String(.DpdAuditTime), 0)
                        End With
                End Select

                ' Assigning to the function name sets the return value; this line is reached only
                ' when every field above decoded without an exception.
                FromString = FromStringInt

            Catch ex As Exception
                ' The message box is modal, so the throw on the next line happens only after the
                ' user closes it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text in
                ' its own message, prefixed with the class and structure names so the failing
                ' record type can be found.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read; the text always comes from AsString on the instance the
        ''' call is made on, with DataFormatString picking the layout just as it does in FromString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The decoded structure is boxed into the interface type on return, so the caller gets
            ' a separate copy; the only members of Me this call changes are the raw buffers
            ' sQDBIInt or sHPInt.
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

#End Region


End Class
