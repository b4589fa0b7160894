' Converts one D_PI_EMP_DETAIL record from its .NET property values into a fixed-layout external
' record string, in one of two encodings chosen by the caller. AsString picks a branch from the
' format argument. That branch copies every property into a matching inner structure: sQDBIInt for
' "QDBI", or sHPInt for anything else. Each value passes through a QSSHPNET conversion routine,
' and then the inner structure's own AsString builds the result. Both inner structures are fields
' of this structure, so each call overwrites whatever an earlier call left in them. Any failure
' shows a message box and is then rethrown as an ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORShared
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Structure Definitions"

    Partial Public Structure D_PI_EMP_DETAIL
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Properties"

        ''' <summary>
        ''' Return this database field value formatted to an (HP 3000) database external format
        ''' </summary>
        ''' <param name="DataFormatString">"HP" or "qdbi"</param>
        ''' <remarks></remarks>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' The format argument is upper-cased and trimmed before matching, so " qdbi " and
            ' "QDBI" both reach the QDBI branch. Any other value falls to Case Else and gets the
            ' HP layout, including "HP", an empty string and any misspelling. No value is
            ' rejected, so a mistyped format name silently yields HP output rather than an error.
            Select Case Trim(UCase(DataFormatString))

                ' This branch fills sQDBIInt. Its field set differs from the HP branch: it has no
                ' DpdSsn0, DpdDiNo, DpdYearNo, DpdTerm2, DpdSubTerm2, DpdDiSsn2, DpdSsn02 or
                ' DpdSsn2 assignments. It also uses different routines for dates and decimal
                ' amounts.
                Case "QDBI"

                    ' Every conversion below sits inside this Try, so a failure in any single
                    ' field aborts the whole record and no partial string is returned.
                    Try

                        ' Assignments inside this With write into sQDBIInt field by field. The
                        ' Return at the end serialises that structure, so any field added to it
                        ' must be assigned here or it keeps its previous contents.
                        With Me.sQDBIInt
                            '  Check and  Assign XX values. qdbi
                            If Me.DpdDiSsn IsNot Nothing Then
                                ' Unlike the HP branch, DpdDiSsn is padded to three characters
                                ' here and sent through InflateString with "0" and False, not
                                ' VBStrToHPStr at width 2. For example, "7" becomes "7  " before
                                ' that call. PadRight only widens, so a value longer than three
                                ' characters reaches InflateString unchanged.
                                .DpdDiSsn = QSSHPNET.InflateString(Me.DpdDiSsn.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing property is replaced by three spaces, the same input
                                ' an empty string produces after PadRight(3). Callers therefore
                                ' cannot tell Nothing from "" in the output.
                                .DpdDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If

                            ' DpdYear goes through the QDBI-specific year routine at width 4 with
                            ' "XXXX" as the second argument. In the HP branch it is a plain
                            ' two-character string.
                            If Me.DpdYear IsNot Nothing Then
                                .DpdYear = QSSHPNET.VBStrToQDBIYear(Me.DpdYear.PadRight(4), "XXXX")
                            Else
                                ' A missing year still goes through VBStrToQDBIYear as four
                                ' spaces, so that routine decides what a blank year becomes.
                                .DpdYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If

                            '  Check/Assign 9 values. hp/qdbi
                            .DpdTerm = QSSHPNET.VarToHPUnsignedNum(Me.DpdTerm, 1, 0)
                            ' Numeric fields pass the property directly to VarToHPUnsignedNum with
                            ' no Nothing check. Handling of missing or non-numeric values is left
                            ' entirely to that routine, and any exception it throws lands in the
                            ' Catch below.
                            .DpdSubTerm = QSSHPNET.VarToHPUnsignedNum(Me.DpdSubTerm, 1, 0)

                            ' DpdSsn uses the same routine and arguments (9, 0) in both branches.
                            ' Only the HP branch also writes the separate DpdSsn0 field.
                            .DpdSsn = QSSHPNET.VarToHPUnsignedNum(Me.DpdSsn, 9, 0)

                            ' DpdRecordId is converted identically in both formats with arguments
                            ' (8, 0).
                            .DpdRecordId = QSSHPNET.VarToHPUnsignedNum(Me.DpdRecordId, 8, 0)

                            '  Check/Assign X values. hp
                            If Me.DpdDivisionCode IsNot Nothing Then
                                ' This is the pattern used for every text field below. Nothing
                                ' becomes Space(n), and otherwise the value is right-padded to n.
                                ' Then VBStrToHPStr receives n as the target width. For example,
                                ' "A" with n = 2 becomes "A ". A value longer than n is not
                                ' shortened here, so VBStrToHPStr's handling of excess length
                                ' governs the result.
                                .DpdDivisionCode = QSSHPNET.VBStrToHPStr(Me.DpdDivisionCode.PadRight(2), 2)
                            Else
                                .DpdDivisionCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            ' DpdDeptCode is four wide, so "AB" is sent as "AB  ".
                            If Me.DpdDeptCode IsNot Nothing Then
                                .DpdDeptCode = QSSHPNET.VBStrToHPStr(Me.DpdDeptCode.PadRight(4), 4)
                            Else
                                .DpdDeptCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdSection IsNot Nothing Then
                                .DpdSection = QSSHPNET.VBStrToHPStr(Me.DpdSection.PadRight(4), 4)
                            Else
                                .DpdSection = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdCourse IsNot Nothing Then
                                .DpdCourse = QSSHPNET.VBStrToHPStr(Me.DpdCourse.PadRight(10), 10)
                            Else
                                .DpdCourse = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If

                            If Me.DpdCourseDesc IsNot Nothing Then
                                ' DpdCourseDesc is 24 wide, and the padded value and width must
                                ' stay equal if either is changed.
                                .DpdCourseDesc = QSSHPNET.VBStrToHPStr(Me.DpdCourseDesc.PadRight(24), 24)
                            Else
                                .DpdCourseDesc = QSSHPNET.VBStrToHPStr(Space(24), 24)
                            End If

                            If Me.DpdInstrMethod IsNot Nothing Then
                                ' The one-character flag fields here and below keep only their
                                ' first character only if VBStrToHPStr truncates. PadRight(1)
                                ' never shortens "YES".
                                .DpdInstrMethod = QSSHPNET.VBStrToHPStr(Me.DpdInstrMethod.PadRight(1), 1)
                            Else
                                .DpdInstrMethod = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdStatus IsNot Nothing Then
                                .DpdStatus = QSSHPNET.VBStrToHPStr(Me.DpdStatus.PadRight(1), 1)
                            Else
                                .DpdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdSrsPayType IsNot Nothing Then
                                .DpdSrsPayType = QSSHPNET.VBStrToHPStr(Me.DpdSrsPayType.PadRight(1), 1)
                            Else
                                .DpdSrsPayType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdIrregDaysHrs IsNot Nothing Then
                                .DpdIrregDaysHrs = QSSHPNET.VBStrToHPStr(Me.DpdIrregDaysHrs.PadRight(1), 1)
                            Else
                                .DpdIrregDaysHrs = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdHrsNeContact IsNot Nothing Then
                                .DpdHrsNeContact = QSSHPNET.VBStrToHPStr(Me.DpdHrsNeContact.PadRight(1), 1)
                            Else
                                .DpdHrsNeContact = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdSplitRetro IsNot Nothing Then
                                .DpdSplitRetro = QSSHPNET.VBStrToHPStr(Me.DpdSplitRetro.PadRight(1), 1)
                            Else
                                .DpdSplitRetro = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            ' Filler and Rfu are copied from the property like any other text
                            ' field, so whatever a caller stored in them is written out.
                            If Me.Filler IsNot Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(4), 4)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdDays IsNot Nothing Then
                                .DpdDays = QSSHPNET.VBStrToHPStr(Me.DpdDays.PadRight(6), 6)
                            Else
                                .DpdDays = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Me.DpdTimeBegin IsNot Nothing Then
                                .DpdTimeBegin = QSSHPNET.VBStrToHPStr(Me.DpdTimeBegin.PadRight(4), 4)
                            Else
                                .DpdTimeBegin = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdTimeEnd IsNot Nothing Then
                                .DpdTimeEnd = QSSHPNET.VBStrToHPStr(Me.DpdTimeEnd.PadRight(4), 4)
                            Else
                                .DpdTimeEnd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' In this branch DpdDateStart, DpdDateEnd, DpdDatePosted and
                            ' DpdAuditDate all use VBDateToHPUnsignedNum. The HP branch uses
                            ' VBDateToCOMP for the start, end and audit dates, so the same date is
                            ' encoded differently in the two outputs.
                            .DpdDateStart = QSSHPNET.VBDateToHPUnsignedNum(Me.DpdDateStart)
                            .DpdDateEnd = QSSHPNET.VBDateToHPUnsignedNum(Me.DpdDateEnd)
                            ' DpdWeeks is converted identically in both branches with (2, 0).
                            .DpdWeeks = QSSHPNET.VarToHPUnsignedNum(Me.DpdWeeks, 2, 0)

                            If Me.DpdConcurrentId IsNot Nothing Then
                                .DpdConcurrentId = QSSHPNET.VBStrToHPStr(Me.DpdConcurrentId.PadRight(4), 4)
                            Else
                                .DpdConcurrentId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' Decimal amounts use VarToQDBISignedNum with (5, 2) here, while the
                            ' HP branch passes the same (5, 2) to VarToCOMP3. Only the encoding
                            ' routine differs between formats, not the arguments.
                            .DpdWeeklyLoadHrs = QSSHPNET.VarToQDBISignedNum(Me.DpdWeeklyLoadHrs, 5, 2)
                            ' DpdTotalDays is the one numeric field that uses VarToCOMP with (4,
                            ' 0) in both branches.
                            .DpdTotalDays = QSSHPNET.VarToCOMP(Me.DpdTotalDays, 4, 0)
                            .DpdFinalsAdj = QSSHPNET.VarToQDBISignedNum(Me.DpdFinalsAdj, 5, 2)
                            .DpdTotalHours = QSSHPNET.VarToQDBISignedNum(Me.DpdTotalHours, 5, 2)

                            If Me.DpdRoom IsNot Nothing Then
                                .DpdRoom = QSSHPNET.VBStrToHPStr(Me.DpdRoom.PadRight(6), 6)
                            Else
                                .DpdRoom = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            ' DpdUnits follows the same signed (5, 2) conversion as the other
                            ' amounts.
                            .DpdUnits = QSSHPNET.VarToQDBISignedNum(Me.DpdUnits, 5, 2)

                            If Me.DpdAcctclassExt IsNot Nothing Then
                                ' DpdAcctclassExt is the widest text field at 50 characters in
                                ' both layouts.
                                .DpdAcctclassExt = QSSHPNET.VBStrToHPStr(Me.DpdAcctclassExt.PadRight(50), 50)
                            Else
                                .DpdAcctclassExt = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If

                            ' DpdSalarySched and DpdStep are both unsigned conversions with (2, 0)
                            ' in both branches.
                            .DpdSalarySched = QSSHPNET.VarToHPUnsignedNum(Me.DpdSalarySched, 2, 0)

                            If Me.DpdRangeOrClass IsNot Nothing Then
                                .DpdRangeOrClass = QSSHPNET.VBStrToHPStr(Me.DpdRangeOrClass.PadRight(4), 4)
                            Else
                                .DpdRangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            .DpdStep = QSSHPNET.VarToHPUnsignedNum(Me.DpdStep, 2, 0)

                            If Me.DpdRetAc IsNot Nothing Then
                                .DpdRetAc = QSSHPNET.VBStrToHPStr(Me.DpdRetAc.PadRight(2), 2)
                            Else
                                .DpdRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdRetPc IsNot Nothing Then
                                .DpdRetPc = QSSHPNET.VBStrToHPStr(Me.DpdRetPc.PadRight(1), 1)
                            Else
                                .DpdRetPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdRetCc IsNot Nothing Then
                                .DpdRetCc = QSSHPNET.VBStrToHPStr(Me.DpdRetCc.PadRight(1), 1)
                            Else
                                .DpdRetCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdPayType IsNot Nothing Then
                                .DpdPayType = QSSHPNET.VBStrToHPStr(Me.DpdPayType.PadRight(4), 4)
                            Else
                                .DpdPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdPaySched IsNot Nothing Then
                                .DpdPaySched = QSSHPNET.VBStrToHPStr(Me.DpdPaySched.PadRight(6), 6)
                            Else
                                .DpdPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Me.DpdStaDedProfile IsNot Nothing Then
                                .DpdStaDedProfile = QSSHPNET.VBStrToHPStr(Me.DpdStaDedProfile.PadRight(6), 6)
                            Else
                                .DpdStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            ' DpdOldRate and DpdOldPayment follow the signed QDBI (5, 2)
                            ' conversion used for the other amounts.
                            .DpdOldRate = QSSHPNET.VarToQDBISignedNum(Me.DpdOldRate, 5, 2)
                            .DpdOldPayment = QSSHPNET.VarToQDBISignedNum(Me.DpdOldPayment, 5, 2)

                            If Me.DpdPayrollBeg IsNot Nothing Then
                                .DpdPayrollBeg = QSSHPNET.VBStrToHPStr(Me.DpdPayrollBeg.PadRight(2), 2)
                            Else
                                .DpdPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdPayrollEnd IsNot Nothing Then
                                .DpdPayrollEnd = QSSHPNET.VBStrToHPStr(Me.DpdPayrollEnd.PadRight(2), 2)
                            Else
                                .DpdPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            ' DpdDatePosted uses VBDateToHPUnsignedNum in both branches, unlike
                            ' the other three dates.
                            .DpdDatePosted = QSSHPNET.VBDateToHPUnsignedNum(Me.DpdDatePosted)

                            If Me.Rfu IsNot Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(28), 28)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(28), 28)
                            End If

                            If Me.DpdAuditId IsNot Nothing Then
                                ' DpdAuditId is eight characters here, but only four in the HP
                                ' branch. A six-character ID is padded to 8 here, but passed at
                                ' full length with a width of 4 to VBStrToHPStr there.
                                .DpdAuditId = QSSHPNET.VBStrToHPStr(Me.DpdAuditId.PadRight(8), 8)
                            Else
                                .DpdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            .DpdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.DpdAuditDate)
                            ' DpdAuditTime uses VarToHPUnsignedNum(8, 0) here and VarToCOMP(8, 0)
                            ' in the HP branch.
                            .DpdAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.DpdAuditTime, 8, 0)

                            ' The record string comes from sQDBIInt's own AsString after all
                            ' assignments. The Return sits inside the Try, so a serialisation
                            ' failure is also reported through the Catch.
                            Return Me.sQDBIInt.AsString()

                        End With


                    Catch ex As Exception

                        ' MsgBox runs before the rethrow and blocks until dismissed, so each
                        ' failing record stops the caller at a dialog before the exception
                        ' propagates.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. Callers catching specific exception types will see
                        ' only ApplicationException.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try


                ' Every format string other than "QDBI" lands here and produces the HP layout
                ' described by sHPInt.
                Case Else ' legacy default.

                    Try

                        ' This With fills sHPInt. That structure has extra fields the QDBI layout
                        ' lacks, and each of them must be assigned here.
                        With Me.sHPInt

                            '  Check and  Assign XX values.
                            If Me.DpdDiSsn IsNot Nothing Then
                                ' In this layout DpdDiSsn is a plain two-character HP string, not
                                ' the three-character inflated value used for QDBI.
                                .DpdDiSsn = QSSHPNET.VBStrToHPStr(Me.DpdDiSsn.PadRight(2), 2)
                            Else
                                .DpdDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdYear IsNot Nothing Then
                                ' DpdYear is two characters here. The QDBI branch uses four
                                ' characters and a dedicated year routine.
                                .DpdYear = QSSHPNET.VBStrToHPStr(Me.DpdYear.PadRight(2), 2)
                            Else
                                .DpdYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            '  Check/Assign 9 values.
                            .DpdTerm = QSSHPNET.VarToHPUnsignedNum(Me.DpdTerm, 1, 0)
                            .DpdSubTerm = QSSHPNET.VarToHPUnsignedNum(Me.DpdSubTerm, 1, 0)

                            ' DpdSsn0 is a one-position unsigned number written just before DpdSsn
                            ' and exists only in this layout.
                            .DpdSsn0 = QSSHPNET.VarToHPUnsignedNum(Me.DpdSsn0, 1, 0)
                            .DpdSsn = QSSHPNET.VarToHPUnsignedNum(Me.DpdSsn, 9, 0)

                            '  Check/Assign X values.
                            If Me.DpdDiNo IsNot Nothing Then
                                ' DpdDiNo and DpdYearNo are two-character text fields present only
                                ' in the HP layout, using the usual Nothing-to-spaces rule.
                                .DpdDiNo = QSSHPNET.VBStrToHPStr(Me.DpdDiNo.PadRight(2), 2)
                            Else
                                .DpdDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdYearNo IsNot Nothing Then
                                .DpdYearNo = QSSHPNET.VBStrToHPStr(Me.DpdYearNo.PadRight(2), 2)
                            Else
                                .DpdYearNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            '  Check/Assign 9 values.
                            .DpdTerm2 = QSSHPNET.VarToHPUnsignedNum(Me.DpdTerm2, 1, 0)
                            ' DpdTerm2 and DpdSubTerm2 repeat the (1, 0) conversion used for
                            ' DpdTerm and DpdSubTerm.
                            .DpdSubTerm2 = QSSHPNET.VarToHPUnsignedNum(Me.DpdSubTerm2, 1, 0)

                            If Me.DpdDiSsn2 IsNot Nothing Then
                                ' DpdDiSsn2, DpdSsn02 and DpdSsn2 mirror DpdDiSsn, DpdSsn0 and
                                ' DpdSsn with identical widths and routines, as a second set of
                                ' the same fields.
                                .DpdDiSsn2 = QSSHPNET.VBStrToHPStr(Me.DpdDiSsn2.PadRight(2), 2)
                            Else
                                .DpdDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            .DpdSsn02 = QSSHPNET.VarToHPUnsignedNum(Me.DpdSsn02, 1, 0)

                            ' The second SSN value uses the same (9, 0) unsigned conversion as
                            ' DpdSsn.
                            .DpdSsn2 = QSSHPNET.VarToHPUnsignedNum(Me.DpdSsn2, 9, 0)

                            ' From DpdRecordId onward the field order and text widths match the
                            ' QDBI branch, except DpdAuditId.
                            .DpdRecordId = QSSHPNET.VarToHPUnsignedNum(Me.DpdRecordId, 8, 0)

                            '  Check/Assign X values.
                            If Me.DpdDivisionCode IsNot Nothing Then
                                ' Text fields follow the same rule as the QDBI branch: Nothing
                                ' becomes spaces, otherwise the value is right-padded to the
                                ' width, and longer values pass through unshortened.
                                .DpdDivisionCode = QSSHPNET.VBStrToHPStr(Me.DpdDivisionCode.PadRight(2), 2)
                            Else
                                .DpdDivisionCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdDeptCode IsNot Nothing Then
                                .DpdDeptCode = QSSHPNET.VBStrToHPStr(Me.DpdDeptCode.PadRight(4), 4)
                            Else
                                .DpdDeptCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdSection IsNot Nothing Then
                                .DpdSection = QSSHPNET.VBStrToHPStr(Me.DpdSection.PadRight(4), 4)
                            Else
                                .DpdSection = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdCourse IsNot Nothing Then
                                .DpdCourse = QSSHPNET.VBStrToHPStr(Me.DpdCourse.PadRight(10), 10)
                            Else
                                .DpdCourse = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If

                            If Me.DpdCourseDesc IsNot Nothing Then
                                .DpdCourseDesc = QSSHPNET.VBStrToHPStr(Me.DpdCourseDesc.PadRight(24), 24)
                            Else
                                .DpdCourseDesc = QSSHPNET.VBStrToHPStr(Space(24), 24)
                            End If

                            If Me.DpdInstrMethod IsNot Nothing Then
                                .DpdInstrMethod = QSSHPNET.VBStrToHPStr(Me.DpdInstrMethod.PadRight(1), 1)
                            Else
                                .DpdInstrMethod = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdStatus IsNot Nothing Then
                                .DpdStatus = QSSHPNET.VBStrToHPStr(Me.DpdStatus.PadRight(1), 1)
                            Else
                                .DpdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdSrsPayType IsNot Nothing Then
                                .DpdSrsPayType = QSSHPNET.VBStrToHPStr(Me.DpdSrsPayType.PadRight(1), 1)
                            Else
                                .DpdSrsPayType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdIrregDaysHrs IsNot Nothing Then
                                .DpdIrregDaysHrs = QSSHPNET.VBStrToHPStr(Me.DpdIrregDaysHrs.PadRight(1), 1)
                            Else
                                .DpdIrregDaysHrs = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdHrsNeContact IsNot Nothing Then
                                .DpdHrsNeContact = QSSHPNET.VBStrToHPStr(Me.DpdHrsNeContact.PadRight(1), 1)
                            Else
                                .DpdHrsNeContact = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdSplitRetro IsNot Nothing Then
                                .DpdSplitRetro = QSSHPNET.VBStrToHPStr(Me.DpdSplitRetro.PadRight(1), 1)
                            Else
                                .DpdSplitRetro = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.Filler IsNot Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(4), 4)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdDays IsNot Nothing Then
                                .DpdDays = QSSHPNET.VBStrToHPStr(Me.DpdDays.PadRight(6), 6)
                            Else
                                .DpdDays = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Me.DpdTimeBegin IsNot Nothing Then
                                .DpdTimeBegin = QSSHPNET.VBStrToHPStr(Me.DpdTimeBegin.PadRight(4), 4)
                            Else
                                .DpdTimeBegin = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdTimeEnd IsNot Nothing Then
                                .DpdTimeEnd = QSSHPNET.VBStrToHPStr(Me.DpdTimeEnd.PadRight(4), 4)
                            Else
                                .DpdTimeEnd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' Start, end and audit dates use VBDateToCOMP here. The QDBI branch
                            ' uses VBDateToHPUnsignedNum for the same properties.
                            .DpdDateStart = QSSHPNET.VBDateToCOMP(Me.DpdDateStart)
                            .DpdDateEnd = QSSHPNET.VBDateToCOMP(Me.DpdDateEnd)
                            ' DpdWeeks keeps the same (2, 0) unsigned conversion as in QDBI.
                            .DpdWeeks = QSSHPNET.VarToHPUnsignedNum(Me.DpdWeeks, 2, 0)

                            If Me.DpdConcurrentId IsNot Nothing Then
                                .DpdConcurrentId = QSSHPNET.VBStrToHPStr(Me.DpdConcurrentId.PadRight(4), 4)
                            Else
                                .DpdConcurrentId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' Amounts in the HP layout go through VarToCOMP3 with (5, 2). That
                            ' applies to DpdWeeklyLoadHrs, DpdFinalsAdj, DpdTotalHours, DpdUnits,
                            ' DpdOldRate and DpdOldPayment.
                            .DpdWeeklyLoadHrs = QSSHPNET.VarToCOMP3(Me.DpdWeeklyLoadHrs, 5, 2)
                            ' DpdTotalDays is converted exactly as in the QDBI branch.
                            .DpdTotalDays = QSSHPNET.VarToCOMP(Me.DpdTotalDays, 4, 0)
                            .DpdFinalsAdj = QSSHPNET.VarToCOMP3(Me.DpdFinalsAdj, 5, 2)
                            .DpdTotalHours = QSSHPNET.VarToCOMP3(Me.DpdTotalHours, 5, 2)

                            If Me.DpdRoom IsNot Nothing Then
                                .DpdRoom = QSSHPNET.VBStrToHPStr(Me.DpdRoom.PadRight(6), 6)
                            Else
                                .DpdRoom = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            ' DpdUnits uses the same (5, 2) COMP3 conversion as the other amounts
                            ' in this layout.
                            .DpdUnits = QSSHPNET.VarToCOMP3(Me.DpdUnits, 5, 2)

                            If Me.DpdAcctclassExt IsNot Nothing Then
                                .DpdAcctclassExt = QSSHPNET.VBStrToHPStr(Me.DpdAcctclassExt.PadRight(50), 50)
                            Else
                                .DpdAcctclassExt = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If

                            .DpdSalarySched = QSSHPNET.VarToHPUnsignedNum(Me.DpdSalarySched, 2, 0)

                            If Me.DpdRangeOrClass IsNot Nothing Then
                                .DpdRangeOrClass = QSSHPNET.VBStrToHPStr(Me.DpdRangeOrClass.PadRight(4), 4)
                            Else
                                .DpdRangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            .DpdStep = QSSHPNET.VarToHPUnsignedNum(Me.DpdStep, 2, 0)

                            If Me.DpdRetAc IsNot Nothing Then
                                .DpdRetAc = QSSHPNET.VBStrToHPStr(Me.DpdRetAc.PadRight(2), 2)
                            Else
                                .DpdRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdRetPc IsNot Nothing Then
                                .DpdRetPc = QSSHPNET.VBStrToHPStr(Me.DpdRetPc.PadRight(1), 1)
                            Else
                                .DpdRetPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdRetCc IsNot Nothing Then
                                .DpdRetCc = QSSHPNET.VBStrToHPStr(Me.DpdRetCc.PadRight(1), 1)
                            Else
                                .DpdRetCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.DpdPayType IsNot Nothing Then
                                .DpdPayType = QSSHPNET.VBStrToHPStr(Me.DpdPayType.PadRight(4), 4)
                            Else
                                .DpdPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.DpdPaySched IsNot Nothing Then
                                .DpdPaySched = QSSHPNET.VBStrToHPStr(Me.DpdPaySched.PadRight(6), 6)
                            Else
                                .DpdPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Me.DpdStaDedProfile IsNot Nothing Then
                                .DpdStaDedProfile = QSSHPNET.VBStrToHPStr(Me.DpdStaDedProfile.PadRight(6), 6)
                            Else
                                .DpdStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            ' DpdOldRate and DpdOldPayment use the same COMP3 (5, 2) conversion as
                            ' the other HP amounts.
                            .DpdOldRate = QSSHPNET.VarToCOMP3(Me.DpdOldRate, 5, 2)
                            .DpdOldPayment = QSSHPNET.VarToCOMP3(Me.DpdOldPayment, 5, 2)

                            If Me.DpdPayrollBeg IsNot Nothing Then
                                .DpdPayrollBeg = QSSHPNET.VBStrToHPStr(Me.DpdPayrollBeg.PadRight(2), 2)
                            Else
                                .DpdPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.DpdPayrollEnd IsNot Nothing Then
                                .DpdPayrollEnd = QSSHPNET.VBStrToHPStr(Me.DpdPayrollEnd.PadRight(2), 2)
                            Else
                                .DpdPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            ' DpdDatePosted is the one date that stays an HP unsigned number in
                            ' this layout.
                            .DpdDatePosted = QSSHPNET.VBDateToHPUnsignedNum(Me.DpdDatePosted)

                            If Me.Rfu IsNot Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(28), 28)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(28), 28)
                            End If

                            If Me.DpdAuditId IsNot Nothing Then
                                ' DpdAuditId is four characters wide here, against eight in the
                                ' QDBI layout.
                                .DpdAuditId = QSSHPNET.VBStrToHPStr(Me.DpdAuditId.PadRight(4), 4)
                            Else
                                .DpdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' The audit date uses VBDateToCOMP, matching the start and end dates
                            ' in this branch.
                            .DpdAuditDate = QSSHPNET.VBDateToCOMP(Me.DpdAuditDate)
                            ' DpdAuditTime goes through VarToCOMP with (8, 0), where the QDBI
                            ' branch uses VarToHPUnsignedNum.
                            .DpdAuditTime = QSSHPNET.VarToCOMP(Me.DpdAuditTime, 8, 0)

                            ' The result comes from sHPInt's AsString, so the output layout is
                            ' whatever that structure defines for the values just assigned.
                            Return Me.sHPInt.AsString

                        End With

                    Catch ex As Exception

                        ' The message box here is the same as in the QDBI branch, so a failure
                        ' report does not say which format was requested.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The exception is rethrown the same way as in the QDBI branch. Since both
                        ' branches either return or throw, no path leaves the Select without a
                        ' result.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

            End Select

        End Function

#End Region


    End Structure


#End Region


End Class
