' Turns one absence-log record held in this structure's members into a fixed-width string, in one
' of two layouts chosen by the caller. Each member is converted by a QSSHPNET helper that matches
' its kind (text, signed decimal, unsigned number, date or time). The result is written into the
' matching field of a layout buffer, sQDBIInt or sHPInt, and that buffer's own AsString produces
' the returned text. Both layouts write the shared members in the same order, but they differ in
' some widths and in the numeric and date helpers, and only the Case Else layout has Ssn0 and
' DiNo. Null text members are replaced by blanks of the field width before conversion, and any
' failure is shown in a message box and then rethrown.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_ABSENCE_LOG
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The layout name is trimmed and upper-cased before matching, so " qdbi" selects the QDBI
        ''' layout. Any other value, including an empty string, falls to the Case Else layout. In
        ''' both branches the return value is read from the buffer only after its last field has
        ''' been assigned.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements QSSNETBase.IMasterfileRetriever.AsString
            ' converts a masterfile structure into a string, using data format specified
            ' in DataFormatString.
            Select Case Trim(UCase(DataFormatString))
                ' In the QDBI layout, signed decimals use VarToQDBISignedNum, and dates and times
                ' use the HP unsigned-number helpers. Audit ids are 8 wide and Remark is 60 wide,
                ' and there is no Ssn0 or DiNo field.
                Case "QDBI"
                    ' The Try covers the whole branch, so a failure on any single field ends in
                    ' the Catch below and no string is returned for the call.
                    Try
                        ' sQDBIInt belongs to the structure rather than being a local, so each
                        ' call overwrites the fields assigned below and leaves alone any buffer
                        ' field this branch does not assign.
                        With sQDBIInt
                            ' DiSsn is the only member built with InflateString, passed width 3
                            ' with "0" and False as further arguments. The other layout writes
                            ' DiSsn 2 wide with VBStrToHPStr instead. A null DiSsn goes through
                            ' the same call as three spaces.
                            If DiSsn IsNot Nothing Then .DiSsn = CType(QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
                            If DiSsn Is Nothing Then .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            ' Ssn has no null check and goes straight to VarToHPUnsignedNum with 9
                            ' and 0. It uses the same call and arguments in both layouts.
                            .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                            ' Each text member follows a pattern of two guarded lines, one for a
                            ' value and one for Nothing. For example, SeqNo "12" becomes "12  "
                            ' through PadRight(4) and is passed with width 4, while Nothing
                            ' becomes Space(4). PadRight never shortens, so a longer value reaches
                            ' the helper at full length. When changing a width, keep the pad
                            ' width, the Space width and the width argument equal.
                            If SeqNo IsNot Nothing Then .SeqNo = CType(QSSHPNET.VBStrToHPStr(SeqNo.PadRight(4), 4), Char())
                            If SeqNo Is Nothing Then .SeqNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            If TransFlag IsNot Nothing Then .TransFlag = CType(QSSHPNET.VBStrToHPStr(TransFlag.PadRight(2), 2), Char())
                            If TransFlag Is Nothing Then .TransFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            If ArNo IsNot Nothing Then .ArNo = CType(QSSHPNET.VBStrToHPStr(ArNo.PadRight(2), 2), Char())
                            If ArNo Is Nothing Then .ArNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            ' HoursAbsent, UnitsDocked and DockedAmt all pass 5 and 2 in both
                            ' layouts. Only the helper differs: VarToQDBISignedNum here and
                            ' VarToCOMP3 in the Case Else layout.
                            .HoursAbsent = CType(QSSHPNET.VarToQDBISignedNum(HoursAbsent, 5, 2), Char())
                            .UnitsDocked = CType(QSSHPNET.VarToQDBISignedNum(UnitsDocked, 5, 2), Char())
                            If UnitType IsNot Nothing Then .UnitType = CType(QSSHPNET.VBStrToHPStr(UnitType.PadRight(1), 1), Char())
                            If UnitType Is Nothing Then .UnitType = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BorrowFlag IsNot Nothing Then .BorrowFlag = CType(QSSHPNET.VBStrToHPStr(BorrowFlag.PadRight(1), 1), Char())
                            If BorrowFlag Is Nothing Then .BorrowFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            ' Dates take no width arguments, so VBDateToHPUnsignedNum alone
                            ' decides their form here, as VBDateToCOMP does in the other layout.
                            .DateStart = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStart), Char())
                            .DateEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEnd), Char())
                            .DateEff = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEff), Char())
                            .DockedAmt = CType(QSSHPNET.VarToQDBISignedNum(DockedAmt, 5, 2), Char())
                            If DockProduced IsNot Nothing Then .DockProduced = CType(QSSHPNET.VBStrToHPStr(DockProduced.PadRight(1), 1), Char())
                            If DockProduced Is Nothing Then .DockProduced = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If DockPosted IsNot Nothing Then .DockPosted = CType(QSSHPNET.VBStrToHPStr(DockPosted.PadRight(1), 1), Char())
                            If DockPosted Is Nothing Then .DockPosted = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If LvGroup IsNot Nothing Then .LvGroup = CType(QSSHPNET.VBStrToHPStr(LvGroup.PadRight(2), 2), Char())
                            If LvGroup Is Nothing Then .LvGroup = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            ' BaFlag is read at indexes 0 to 9 into BaFlag_1 to BaFlag_10, so the
                            ' array must exist and hold at least ten elements. A Nothing array, or
                            ' a shorter one, raises an exception that the Catch turns into an
                            ' ApplicationException. Elements past index 9 are never written.
                            If BaFlag(0) IsNot Nothing Then .BaFlag_1 = CType(QSSHPNET.VBStrToHPStr(BaFlag(0).PadRight(1), 1), Char())
                            If BaFlag(0) Is Nothing Then .BaFlag_1 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(1) IsNot Nothing Then .BaFlag_2 = CType(QSSHPNET.VBStrToHPStr(BaFlag(1).PadRight(1), 1), Char())
                            If BaFlag(1) Is Nothing Then .BaFlag_2 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(2) IsNot Nothing Then .BaFlag_3 = CType(QSSHPNET.VBStrToHPStr(BaFlag(2).PadRight(1), 1), Char())
                            If BaFlag(2) Is Nothing Then .BaFlag_3 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(3) IsNot Nothing Then .BaFlag_4 = CType(QSSHPNET.VBStrToHPStr(BaFlag(3).PadRight(1), 1), Char())
                            If BaFlag(3) Is Nothing Then .BaFlag_4 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(4) IsNot Nothing Then .BaFlag_5 = CType(QSSHPNET.VBStrToHPStr(BaFlag(4).PadRight(1), 1), Char())
                            If BaFlag(4) Is Nothing Then .BaFlag_5 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(5) IsNot Nothing Then .BaFlag_6 = CType(QSSHPNET.VBStrToHPStr(BaFlag(5).PadRight(1), 1), Char())
                            If BaFlag(5) Is Nothing Then .BaFlag_6 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(6) IsNot Nothing Then .BaFlag_7 = CType(QSSHPNET.VBStrToHPStr(BaFlag(6).PadRight(1), 1), Char())
                            If BaFlag(6) Is Nothing Then .BaFlag_7 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(7) IsNot Nothing Then .BaFlag_8 = CType(QSSHPNET.VBStrToHPStr(BaFlag(7).PadRight(1), 1), Char())
                            If BaFlag(7) Is Nothing Then .BaFlag_8 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(8) IsNot Nothing Then .BaFlag_9 = CType(QSSHPNET.VBStrToHPStr(BaFlag(8).PadRight(1), 1), Char())
                            If BaFlag(8) Is Nothing Then .BaFlag_9 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(9) IsNot Nothing Then .BaFlag_10 = CType(QSSHPNET.VBStrToHPStr(BaFlag(9).PadRight(1), 1), Char())
                            If BaFlag(9) Is Nothing Then .BaFlag_10 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            ' The four audit ids are 8 wide in this layout and 4 wide in the Case
                            ' Else layout, so the same id can fit here and be too long there.
                            If AddAuditId IsNot Nothing Then .AddAuditId = CType(QSSHPNET.VBStrToHPStr(AddAuditId.PadRight(8), 8), Char())
                            If AddAuditId Is Nothing Then .AddAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If ChgAuditId IsNot Nothing Then .ChgAuditId = CType(QSSHPNET.VBStrToHPStr(ChgAuditId.PadRight(8), 8), Char())
                            If ChgAuditId Is Nothing Then .ChgAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If DocAuditId IsNot Nothing Then .DocAuditId = CType(QSSHPNET.VBStrToHPStr(DocAuditId.PadRight(8), 8), Char())
                            If DocAuditId Is Nothing Then .DocAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If DchAuditId IsNot Nothing Then .DchAuditId = CType(QSSHPNET.VBStrToHPStr(DchAuditId.PadRight(8), 8), Char())
                            If DchAuditId Is Nothing Then .DchAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            ' The audit dates use the same date helper as DateStart, DateEnd and
                            ' DateEff in this branch.
                            .AddAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AddAuditDate), Char())
                            .ChgAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(ChgAuditDate), Char())
                            .DocAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DocAuditDate), Char())
                            .DchAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DchAuditDate), Char())
                            ' All four audit times pass 8 and 0, to VarToHPUnsignedNum here and to
                            ' VarToCOMP in the other layout.
                            .AddAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AddAuditTime, 8, 0), Char())
                            .ChgAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(ChgAuditTime, 8, 0), Char())
                            .DocAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(DocAuditTime, 8, 0), Char())
                            .DchAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(DchAuditTime, 8, 0), Char())
                            If SourceId IsNot Nothing Then .SourceId = CType(QSSHPNET.VBStrToHPStr(SourceId.PadRight(2), 2), Char())
                            If SourceId Is Nothing Then .SourceId = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            If Accrual IsNot Nothing Then .Accrual = CType(QSSHPNET.VBStrToHPStr(Accrual.PadRight(1), 1), Char())
                            If Accrual Is Nothing Then .Accrual = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If AcrCorrected IsNot Nothing Then .AcrCorrected = CType(QSSHPNET.VBStrToHPStr(AcrCorrected.PadRight(1), 1), Char())
                            If AcrCorrected Is Nothing Then .AcrCorrected = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Orphaned IsNot Nothing Then .Orphaned = CType(QSSHPNET.VBStrToHPStr(Orphaned.PadRight(1), 1), Char())
                            If Orphaned Is Nothing Then .Orphaned = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If OrphanMoved IsNot Nothing Then .OrphanMoved = CType(QSSHPNET.VBStrToHPStr(OrphanMoved.PadRight(1), 1), Char())
                            If OrphanMoved Is Nothing Then .OrphanMoved = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            ' Category at 8 and CatEntry at 6 keep the same widths in both
                            ' layouts.
                            If Category IsNot Nothing Then .Category = CType(QSSHPNET.VBStrToHPStr(Category.PadRight(8), 8), Char())
                            If Category Is Nothing Then .Category = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If CatEntry IsNot Nothing Then .CatEntry = CType(QSSHPNET.VBStrToHPStr(CatEntry.PadRight(6), 6), Char())
                            If CatEntry Is Nothing Then .CatEntry = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            ' Remark is 60 wide here but 16 in the other layout. A 20-character
                            ' remark is padded to nothing new in either branch, so it fits here
                            ' but reaches the other layout's helper at 20 characters against a
                            ' width of 16.
                            If Remark IsNot Nothing Then .Remark = CType(QSSHPNET.VBStrToHPStr(Remark.PadRight(60), 60), Char())
                            If Remark Is Nothing Then .Remark = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                            ' The function result is set inside the With after the last field, so
                            ' it reflects every assignment above.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch e As Exception
                        ' The modal message box is shown before the rethrow, so the call does not
                        ' return or throw until the dialog is dismissed. The text carries the
                        ' class and structure names, the original message and its stack trace.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        ' The ApplicationException is built from text only, with no inner
                        ' exception. Callers see the original failure only through the message
                        ' string, which embeds its stack trace.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' The Case Else layout is used for every name other than QDBI. Signed decimals use
                ' VarToCOMP3, dates use VBDateToCOMP and times use VarToCOMP. Audit ids are 4
                ' wide, Remark is 16 wide, and Ssn0 and DiNo are included.
                Case Else
                    ' As in the QDBI branch, a failure on any field skips the return assignment
                    ' and goes to the Catch.
                    Try
                        ' sHPInt is also structure state, so each call overwrites the fields
                        ' assigned below.
                        With sHPInt
                            ' Here DiSsn is plain text 2 wide through VBStrToHPStr, not the 3-wide
                            ' InflateString form of the QDBI layout.
                            If DiSsn IsNot Nothing Then .DiSsn = CType(QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
                            If DiSsn Is Nothing Then .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            ' Ssn0 exists only in this layout and is written just before Ssn as an
                            ' unsigned number with 1 and 0. It has no null check.
                            .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0), Char())
                            .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                            ' DiNo exists only in this layout, as 2-wide text. A null DiNo is sent
                            ' as two spaces.
                            If DiNo IsNot Nothing Then .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                            If DiNo Is Nothing Then .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            If SeqNo IsNot Nothing Then .SeqNo = CType(QSSHPNET.VBStrToHPStr(SeqNo.PadRight(4), 4), Char())
                            If SeqNo Is Nothing Then .SeqNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            If TransFlag IsNot Nothing Then .TransFlag = CType(QSSHPNET.VBStrToHPStr(TransFlag.PadRight(2), 2), Char())
                            If TransFlag Is Nothing Then .TransFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            If ArNo IsNot Nothing Then .ArNo = CType(QSSHPNET.VBStrToHPStr(ArNo.PadRight(2), 2), Char())
                            If ArNo Is Nothing Then .ArNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            ' HoursAbsent, UnitsDocked and DockedAmt use VarToCOMP3 with the same
                            ' 5 and 2 as the QDBI branch.
                            .HoursAbsent = CType(QSSHPNET.VarToCOMP3(HoursAbsent, 5, 2), Char())
                            .UnitsDocked = CType(QSSHPNET.VarToCOMP3(UnitsDocked, 5, 2), Char())
                            If UnitType IsNot Nothing Then .UnitType = CType(QSSHPNET.VBStrToHPStr(UnitType.PadRight(1), 1), Char())
                            If UnitType Is Nothing Then .UnitType = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BorrowFlag IsNot Nothing Then .BorrowFlag = CType(QSSHPNET.VBStrToHPStr(BorrowFlag.PadRight(1), 1), Char())
                            If BorrowFlag Is Nothing Then .BorrowFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            ' The record dates and the audit dates below all use VBDateToCOMP in
                            ' this layout.
                            .DateStart = CType(QSSHPNET.VBDateToCOMP(DateStart), Char())
                            .DateEnd = CType(QSSHPNET.VBDateToCOMP(DateEnd), Char())
                            .DateEff = CType(QSSHPNET.VBDateToCOMP(DateEff), Char())
                            .DockedAmt = CType(QSSHPNET.VarToCOMP3(DockedAmt, 5, 2), Char())
                            If DockProduced IsNot Nothing Then .DockProduced = CType(QSSHPNET.VBStrToHPStr(DockProduced.PadRight(1), 1), Char())
                            If DockProduced Is Nothing Then .DockProduced = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If DockPosted IsNot Nothing Then .DockPosted = CType(QSSHPNET.VBStrToHPStr(DockPosted.PadRight(1), 1), Char())
                            If DockPosted Is Nothing Then .DockPosted = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If LvGroup IsNot Nothing Then .LvGroup = CType(QSSHPNET.VBStrToHPStr(LvGroup.PadRight(2), 2), Char())
                            If LvGroup Is Nothing Then .LvGroup = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            ' The BaFlag array must hold at least ten elements here too. A Nothing
                            ' or short array fails into the Catch below.
                            If BaFlag(0) IsNot Nothing Then .BaFlag_1 = CType(QSSHPNET.VBStrToHPStr(BaFlag(0).PadRight(1), 1), Char())
                            If BaFlag(0) Is Nothing Then .BaFlag_1 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(1) IsNot Nothing Then .BaFlag_2 = CType(QSSHPNET.VBStrToHPStr(BaFlag(1).PadRight(1), 1), Char())
                            If BaFlag(1) Is Nothing Then .BaFlag_2 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(2) IsNot Nothing Then .BaFlag_3 = CType(QSSHPNET.VBStrToHPStr(BaFlag(2).PadRight(1), 1), Char())
                            If BaFlag(2) Is Nothing Then .BaFlag_3 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(3) IsNot Nothing Then .BaFlag_4 = CType(QSSHPNET.VBStrToHPStr(BaFlag(3).PadRight(1), 1), Char())
                            If BaFlag(3) Is Nothing Then .BaFlag_4 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(4) IsNot Nothing Then .BaFlag_5 = CType(QSSHPNET.VBStrToHPStr(BaFlag(4).PadRight(1), 1), Char())
                            If BaFlag(4) Is Nothing Then .BaFlag_5 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(5) IsNot Nothing Then .BaFlag_6 = CType(QSSHPNET.VBStrToHPStr(BaFlag(5).PadRight(1), 1), Char())
                            If BaFlag(5) Is Nothing Then .BaFlag_6 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(6) IsNot Nothing Then .BaFlag_7 = CType(QSSHPNET.VBStrToHPStr(BaFlag(6).PadRight(1), 1), Char())
                            If BaFlag(6) Is Nothing Then .BaFlag_7 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(7) IsNot Nothing Then .BaFlag_8 = CType(QSSHPNET.VBStrToHPStr(BaFlag(7).PadRight(1), 1), Char())
                            If BaFlag(7) Is Nothing Then .BaFlag_8 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(8) IsNot Nothing Then .BaFlag_9 = CType(QSSHPNET.VBStrToHPStr(BaFlag(8).PadRight(1), 1), Char())
                            If BaFlag(8) Is Nothing Then .BaFlag_9 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If BaFlag(9) IsNot Nothing Then .BaFlag_10 = CType(QSSHPNET.VBStrToHPStr(BaFlag(9).PadRight(1), 1), Char())
                            If BaFlag(9) Is Nothing Then .BaFlag_10 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            ' The audit ids are 4 wide in this layout against 8 in the QDBI
                            ' layout.
                            If AddAuditId IsNot Nothing Then .AddAuditId = CType(QSSHPNET.VBStrToHPStr(AddAuditId.PadRight(4), 4), Char())
                            If AddAuditId Is Nothing Then .AddAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            If ChgAuditId IsNot Nothing Then .ChgAuditId = CType(QSSHPNET.VBStrToHPStr(ChgAuditId.PadRight(4), 4), Char())
                            If ChgAuditId Is Nothing Then .ChgAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            If DocAuditId IsNot Nothing Then .DocAuditId = CType(QSSHPNET.VBStrToHPStr(DocAuditId.PadRight(4), 4), Char())
                            If DocAuditId Is Nothing Then .DocAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            If DchAuditId IsNot Nothing Then .DchAuditId = CType(QSSHPNET.VBStrToHPStr(DchAuditId.PadRight(4), 4), Char())
                            If DchAuditId Is Nothing Then .DchAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            .AddAuditDate = CType(QSSHPNET.VBDateToCOMP(AddAuditDate), Char())
                            .ChgAuditDate = CType(QSSHPNET.VBDateToCOMP(ChgAuditDate), Char())
                            .DocAuditDate = CType(QSSHPNET.VBDateToCOMP(DocAuditDate), Char())
                            .DchAuditDate = CType(QSSHPNET.VBDateToCOMP(DchAuditDate), Char())
                            ' The audit times use VarToCOMP with 8 and 0, the same arguments as
                            ' the QDBI branch with a different helper.
                            .AddAuditTime = CType(QSSHPNET.VarToCOMP(AddAuditTime, 8, 0), Char())
                            .ChgAuditTime = CType(QSSHPNET.VarToCOMP(ChgAuditTime, 8, 0), Char())
                            .DocAuditTime = CType(QSSHPNET.VarToCOMP(DocAuditTime, 8, 0), Char())
                            .DchAuditTime = CType(QSSHPNET.VarToCOMP(DchAuditTime, 8, 0), Char())
                            If SourceId IsNot Nothing Then .SourceId = CType(QSSHPNET.VBStrToHPStr(SourceId.PadRight(2), 2), Char())
                            If SourceId Is Nothing Then .SourceId = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            If Accrual IsNot Nothing Then .Accrual = CType(QSSHPNET.VBStrToHPStr(Accrual.PadRight(1), 1), Char())
                            If Accrual Is Nothing Then .Accrual = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If AcrCorrected IsNot Nothing Then .AcrCorrected = CType(QSSHPNET.VBStrToHPStr(AcrCorrected.PadRight(1), 1), Char())
                            If AcrCorrected Is Nothing Then .AcrCorrected = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Orphaned IsNot Nothing Then .Orphaned = CType(QSSHPNET.VBStrToHPStr(Orphaned.PadRight(1), 1), Char())
                            If Orphaned Is Nothing Then .Orphaned = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If OrphanMoved IsNot Nothing Then .OrphanMoved = CType(QSSHPNET.VBStrToHPStr(OrphanMoved.PadRight(1), 1), Char())
                            If OrphanMoved Is Nothing Then .OrphanMoved = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Category IsNot Nothing Then .Category = CType(QSSHPNET.VBStrToHPStr(Category.PadRight(8), 8), Char())
                            If Category Is Nothing Then .Category = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If CatEntry IsNot Nothing Then .CatEntry = CType(QSSHPNET.VBStrToHPStr(CatEntry.PadRight(6), 6), Char())
                            If CatEntry Is Nothing Then .CatEntry = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            ' Remark is 16 wide here, the narrowest of its two widths.
                            If Remark IsNot Nothing Then .Remark = CType(QSSHPNET.VBStrToHPStr(Remark.PadRight(16), 16), Char())
                            If Remark Is Nothing Then .Remark = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                            ' The result is read from sHPInt only after every field above has been
                            ' assigned.
                            AsString = sHPInt.AsString
                        End With
                    Catch e As Exception
                        ' The text matches the QDBI branch word for word, so the message does not
                        ' show which layout was being built when the failure happened.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        ' As in the QDBI branch, the original exception is passed on only as text
                        ' inside a new ApplicationException.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select

        End Function
    End Structure
End Class
