' Turns a D_MDL_CONTROL value, the structure nested in BDEVOL that implements
' IMasterfileRetriever, into one fixed-layout string in one of two formats chosen by the caller.
' Each member is prepared and then passed to a QSSHPNET conversion routine. For string members, a
' null value becomes blanks and other values are right-padded to a set width. The converted pieces
' are stored in one of two nested records, sQDBIInt or sHPInt, and that record's own AsString
' produces the result. The two layouts differ: the QDBI one has no DiNo2 or YrNo2, sizes DiNo and
' YrNo differently and gives AuditId 8 characters instead of 4. Any failure is shown in a message
' box and rethrown as ApplicationException.
Partial Public Class BDEVOL

#Region " Structures "

    Partial Public Structure D_MDL_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Called through IMasterfileRetriever, so a caller holding only the interface picks the
        ''' layout by the text it passes. The argument is trimmed and upper-cased before matching,
        ''' so " qdbi " and "QDBI" both take the first branch, while any other text, including an
        ''' empty string, takes Case Else. Both branches read the same members of the structure, but
        ''' they fill different nested records, use different conversion routines for numbers and
        ''' dates, and differ in which key members and widths they use.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' DESCRIPTION:
            '   This function returns string representation of a current structure value. If DataFormatString is "QDBI",
            '   numeric data will be converted into PIC 9 data formats. Otherwise data will be converted into HP3000 PIC X
            '   and COMP data formats.

            Select Case Trim(UCase(DataFormatString))

                ' The match is exact after trimming and upper-casing, so a value such as "QDBI2"
                ' or "Q DBI" falls through to the other layout below without any error; a misspelt
                ' format name yields the Case Else layout rather than a failure.
                Case "QDBI"

                    ' The Try covers every conversion in this branch. If any of Desc, Counter,
                    ' SourceId, AuditId, AuditDate or AuditTime is Nothing or has fewer than ten
                    ' elements, or a conversion throws, control goes to the Catch below and no
                    ' string is returned. Members of sQDBIInt already assigned before the failure
                    ' stay changed.
                    Try
                        ' Every assignment writes into sQDBIInt, and nothing here resets it first.
                        ' Each member named in this list is overwritten on every call, but a
                        ' member of sQDBIInt not assigned here keeps whatever value it last held.
                        ' DiNo, on the line below, is padded to three characters and passed to
                        ' InflateString with width 3, fill "0" and False, where the other branch
                        ' uses two characters through VBStrToHPStr. For example, DiNo "7" reaches
                        ' InflateString as "7" followed by two spaces, and a null DiNo as three
                        ' spaces.
                        With sQDBIInt
                            ' Key
                            If DiNo IsNot Nothing Then .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False) Else .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' YrNo is padded to four characters and passed with the pattern "XXXX"
                            ' to VBStrToQDBIYear, unlike the other branch, which treats it as a
                            ' plain two-character string. A null YrNo becomes four spaces before
                            ' the call, so the null and blank cases reach the routine identically.
                            If YrNo IsNot Nothing Then .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            ' PadRight never shortens a string, so PadRight(1) only turns an empty
                            ' Model into one space while the width handed to VBStrToHPStr is 2. A
                            ' one-character Model such as "A" arrives as "A" alone, and what fills
                            ' the second position is decided by VBStrToHPStr.
                            If Model IsNot Nothing Then .Model = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Model.PadRight(1), 2) Else .Model = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 2)
                            ' From here on each string member follows one pattern. A null value is
                            ' replaced by the matching number of spaces, and a non-null value is
                            ' right-padded to the width. Both then go through VBStrToHPStr with
                            ' that width, so null and empty inputs produce the same call. For
                            ' ModelType, Nothing, "" and " " all arrive as two spaces.
                            If ModelType IsNot Nothing Then .ModelType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ModelType.PadRight(2), 2) Else .ModelType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Desc is read by index 0 through 9 into Desc_1 through Desc_10, 30
                            ' characters each. If Desc itself is Nothing the first access throws
                            ' NullReferenceException, and if it has fewer than ten elements an
                            ' IndexOutOfRangeException follows; both reach the Catch. A
                            ' description longer than 30 characters is not cut by PadRight and
                            ' reaches the conversion at full length.
                            If Desc(0) IsNot Nothing Then .Desc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(0).PadRight(30), 30) Else .Desc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(1) IsNot Nothing Then .Desc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(1).PadRight(30), 30) Else .Desc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(2) IsNot Nothing Then .Desc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(2).PadRight(30), 30) Else .Desc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(3) IsNot Nothing Then .Desc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(3).PadRight(30), 30) Else .Desc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(4) IsNot Nothing Then .Desc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(4).PadRight(30), 30) Else .Desc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(5) IsNot Nothing Then .Desc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(5).PadRight(30), 30) Else .Desc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(6) IsNot Nothing Then .Desc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(6).PadRight(30), 30) Else .Desc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(7) IsNot Nothing Then .Desc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(7).PadRight(30), 30) Else .Desc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(8) IsNot Nothing Then .Desc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(8).PadRight(30), 30) Else .Desc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(9) IsNot Nothing Then .Desc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(9).PadRight(30), 30) Else .Desc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' Status flags are single characters written in pairs: 11 and 21, then
                            ' 12 and 22, up to 110 and 210. Each value goes to its own named
                            ' member, so the order of these lines does not decide where a flag
                            ' appears; the record's AsString does. A null or empty flag becomes
                            ' one space.
                            If Status11 IsNot Nothing Then .Status11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status11.PadRight(1), 1) Else .Status11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status21 IsNot Nothing Then .Status21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status21.PadRight(1), 1) Else .Status21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status12 IsNot Nothing Then .Status12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status12.PadRight(1), 1) Else .Status12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status22 IsNot Nothing Then .Status22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status22.PadRight(1), 1) Else .Status22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status13 IsNot Nothing Then .Status13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status13.PadRight(1), 1) Else .Status13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status23 IsNot Nothing Then .Status23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status23.PadRight(1), 1) Else .Status23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status14 IsNot Nothing Then .Status14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status14.PadRight(1), 1) Else .Status14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status24 IsNot Nothing Then .Status24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status24.PadRight(1), 1) Else .Status24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status15 IsNot Nothing Then .Status15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status15.PadRight(1), 1) Else .Status15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status25 IsNot Nothing Then .Status25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status25.PadRight(1), 1) Else .Status25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status16 IsNot Nothing Then .Status16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status16.PadRight(1), 1) Else .Status16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status26 IsNot Nothing Then .Status26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status26.PadRight(1), 1) Else .Status26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status17 IsNot Nothing Then .Status17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status17.PadRight(1), 1) Else .Status17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status27 IsNot Nothing Then .Status27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status27.PadRight(1), 1) Else .Status27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status18 IsNot Nothing Then .Status18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status18.PadRight(1), 1) Else .Status18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status28 IsNot Nothing Then .Status28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status28.PadRight(1), 1) Else .Status28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status19 IsNot Nothing Then .Status19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status19.PadRight(1), 1) Else .Status19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status29 IsNot Nothing Then .Status29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status29.PadRight(1), 1) Else .Status29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status110 IsNot Nothing Then .Status110 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status110.PadRight(1), 1) Else .Status110 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status210 IsNot Nothing Then .Status210 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status210.PadRight(1), 1) Else .Status210 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Counter elements go straight to VarToHPUnsignedNum with no null
                            ' check or padding, unlike the strings, so any handling of empty or
                            ' non-numeric values lies in that routine. All ten counters use the
                            ' arguments 4 and 0, and the other branch passes the same 4 and 0 to
                            ' VarToCOMP.
                            .Counter_1 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(0), 4, 0)
                            .Counter_2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(1), 4, 0)
                            .Counter_3 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(2), 4, 0)
                            .Counter_4 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(3), 4, 0)
                            .Counter_5 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(4), 4, 0)
                            .Counter_6 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(5), 4, 0)
                            .Counter_7 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(6), 4, 0)
                            .Counter_8 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(7), 4, 0)
                            .Counter_9 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(8), 4, 0)
                            .Counter_10 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Counter(9), 4, 0)
                            ' SourceId elements are eight characters in both layouts. Indexes 0
                            ' through 9 map to SourceId_1 through SourceId_10, so the array needs
                            ' at least ten elements.
                            If SourceId(0) IsNot Nothing Then .SourceId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(0).PadRight(8), 8) Else .SourceId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(1) IsNot Nothing Then .SourceId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(1).PadRight(8), 8) Else .SourceId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(2) IsNot Nothing Then .SourceId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(2).PadRight(8), 8) Else .SourceId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(3) IsNot Nothing Then .SourceId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(3).PadRight(8), 8) Else .SourceId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(4) IsNot Nothing Then .SourceId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(4).PadRight(8), 8) Else .SourceId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(5) IsNot Nothing Then .SourceId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(5).PadRight(8), 8) Else .SourceId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(6) IsNot Nothing Then .SourceId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(6).PadRight(8), 8) Else .SourceId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(7) IsNot Nothing Then .SourceId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(7).PadRight(8), 8) Else .SourceId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(8) IsNot Nothing Then .SourceId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(8).PadRight(8), 8) Else .SourceId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(9) IsNot Nothing Then .SourceId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(9).PadRight(8), 8) Else .SourceId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' AuditId gets eight characters here but only four in the other
                            ' branch. An AuditId "AB" reaches VBStrToHPStr as "AB" plus six spaces
                            ' with width 8 here, and as "AB" plus two spaces with width 4 in the
                            ' other branch. A null element becomes eight spaces.
                            If AuditId(0) IsNot Nothing Then .AuditId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(0).PadRight(8), 8) Else .AuditId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(1) IsNot Nothing Then .AuditId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(1).PadRight(8), 8) Else .AuditId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(2) IsNot Nothing Then .AuditId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(2).PadRight(8), 8) Else .AuditId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(3) IsNot Nothing Then .AuditId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(3).PadRight(8), 8) Else .AuditId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(4) IsNot Nothing Then .AuditId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(4).PadRight(8), 8) Else .AuditId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(5) IsNot Nothing Then .AuditId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(5).PadRight(8), 8) Else .AuditId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(6) IsNot Nothing Then .AuditId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(6).PadRight(8), 8) Else .AuditId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(7) IsNot Nothing Then .AuditId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(7).PadRight(8), 8) Else .AuditId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(8) IsNot Nothing Then .AuditId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(8).PadRight(8), 8) Else .AuditId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId(9) IsNot Nothing Then .AuditId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(9).PadRight(8), 8) Else .AuditId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' AuditDate elements go to VBDateToHPUnsignedNum with no width
                            ' argument, so the size and form of each converted date are set by
                            ' that routine alone. The other branch uses VBDateToCOMP for the same
                            ' ten dates.
                            .AuditDate_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(0))
                            .AuditDate_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(1))
                            .AuditDate_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(2))
                            .AuditDate_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(3))
                            .AuditDate_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(4))
                            .AuditDate_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(5))
                            .AuditDate_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(6))
                            .AuditDate_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(7))
                            .AuditDate_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(8))
                            .AuditDate_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate(9))
                            ' AuditTime uses the arguments 8 and 0 where Counter uses 4 and 0. The
                            ' other branch passes the same 8 and 0 to VarToCOMP, but each branch
                            ' holds its own copy of these arguments, so changing one does not
                            ' change the other.
                            .AuditTime_1 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(0), 8, 0)
                            .AuditTime_2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(1), 8, 0)
                            .AuditTime_3 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(2), 8, 0)
                            .AuditTime_4 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(3), 8, 0)
                            .AuditTime_5 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(4), 8, 0)
                            .AuditTime_6 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(5), 8, 0)
                            .AuditTime_7 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(6), 8, 0)
                            .AuditTime_8 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(7), 8, 0)
                            .AuditTime_9 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(8), 8, 0)
                            .AuditTime_10 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime(9), 8, 0)
                            ' Expense and Revenue, together with Fte below, are the only members
                            ' in this layout sent through VarToQDBISignedNum; every other number
                            ' uses the unsigned routine. Both take 13 and 2, the same pair the
                            ' other branch passes to VarToCOMP3.
                            .Expense = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Expense, 13, 2)
                            .Revenue = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Revenue, 13, 2)
                            ' Fte takes 3 and 4 instead of the 13 and 2 used for Expense and
                            ' Revenue. The other branch passes the same 3 and 4 to VarToCOMP3, so
                            ' both copies must be edited together to keep the two layouts in step.
                            .Fte = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fte, 3, 4)
                            ' AcCount is a single value, not an array, so no index can fail here.
                            ' It goes through the unsigned routine with 8 and 0, the same
                            ' arguments as AuditTime.
                            .AcCount = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AcCount, 8, 0)
                            ' LinkedToModel follows the null-to-spaces rule at width 2, identical
                            ' to the other branch. After this the record is filled, and its
                            ' parameterless AsString builds the result. That result is assigned to
                            ' the function name, which sets the return value without leaving the
                            ' function, so control still passes through End With, End Try and End
                            ' Select before returning.
                            If LinkedToModel IsNot Nothing Then .LinkedToModel = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(LinkedToModel.PadRight(2), 2) Else .LinkedToModel = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)

                            ' Return structure...
                            AsString = .AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox shows the message and stack trace text in a modal dialog. The
                        ' Throw on the next line runs only after that dialog is closed.
                        MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text, and the original exception is not passed as its
                        ' inner exception. A caller catching by type therefore sees
                        ' ApplicationException whatever failed, whether a null array, an index out
                        ' of range or an error inside a conversion routine.
                        Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

                ' Case Else handles every other format name, including the empty string, and fills
                ' sHPInt. It is the only branch that writes DiNo2 and YrNo2, which the QDBI layout
                ' does not have.
                Case Else

                    ' Error handling matches the QDBI branch. A short or null array, or a failed
                    ' conversion, stops the fill partway, leaves the members of sHPInt assigned so
                    ' far changed, and ends in the Catch below.
                    Try
                        ' Nothing here resets sHPInt, so a member of it that this list does not
                        ' assign keeps its previous value between calls. DiNo, on the line below,
                        ' is a two-character string through VBStrToHPStr, not the three-character
                        ' InflateString form used in the QDBI branch. DiNo "7" arrives as "7" and
                        ' one space.
                        With sHPInt
                            ' Key
                            If DiNo IsNot Nothing Then .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' YrNo in this layout is a plain two-character string, not passed
                            ' through VBStrToQDBIYear. Because PadRight does not truncate, a
                            ' four-character value is passed whole to VBStrToHPStr with width 2,
                            ' while a one-character value gains one trailing space.
                            If YrNo IsNot Nothing Then .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Model is padded to two characters here, matching the width of 2 it
                            ' is given, whereas the QDBI branch pads it to only one.
                            If Model IsNot Nothing Then .Model = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2) Else .Model = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' DiNo2 and YrNo2 exist only in this layout. Both follow the
                            ' null-to-spaces rule at width 2, so a null DiNo2 or YrNo2 becomes two
                            ' spaces.
                            If DiNo2 IsNot Nothing Then .DiNo2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo2.PadRight(2), 2) Else .DiNo2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If YrNo2 IsNot Nothing Then .YrNo2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo2.PadRight(2), 2) Else .YrNo2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' ModelType is built identically in both layouts, at width 2.
                            If ModelType IsNot Nothing Then .ModelType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(ModelType.PadRight(2), 2) Else .ModelType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Desc is mapped as in the QDBI branch: ten elements of 30 characters,
                            ' with Desc(0) going to Desc_1 and so on up to Desc(9) going to
                            ' Desc_10.
                            If Desc(0) IsNot Nothing Then .Desc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(0).PadRight(30), 30) Else .Desc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(1) IsNot Nothing Then .Desc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(1).PadRight(30), 30) Else .Desc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(2) IsNot Nothing Then .Desc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(2).PadRight(30), 30) Else .Desc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(3) IsNot Nothing Then .Desc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(3).PadRight(30), 30) Else .Desc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(4) IsNot Nothing Then .Desc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(4).PadRight(30), 30) Else .Desc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(5) IsNot Nothing Then .Desc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(5).PadRight(30), 30) Else .Desc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(6) IsNot Nothing Then .Desc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(6).PadRight(30), 30) Else .Desc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(7) IsNot Nothing Then .Desc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(7).PadRight(30), 30) Else .Desc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(8) IsNot Nothing Then .Desc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(8).PadRight(30), 30) Else .Desc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Desc(9) IsNot Nothing Then .Desc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc(9).PadRight(30), 30) Else .Desc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' The twenty status flags are handled exactly as in the QDBI branch,
                            ' one character each. A flag such as "Y" passes unchanged, and a null
                            ' or empty flag becomes a single space.
                            If Status11 IsNot Nothing Then .Status11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status11.PadRight(1), 1) Else .Status11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status21 IsNot Nothing Then .Status21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status21.PadRight(1), 1) Else .Status21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status12 IsNot Nothing Then .Status12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status12.PadRight(1), 1) Else .Status12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status22 IsNot Nothing Then .Status22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status22.PadRight(1), 1) Else .Status22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status13 IsNot Nothing Then .Status13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status13.PadRight(1), 1) Else .Status13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status23 IsNot Nothing Then .Status23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status23.PadRight(1), 1) Else .Status23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status14 IsNot Nothing Then .Status14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status14.PadRight(1), 1) Else .Status14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status24 IsNot Nothing Then .Status24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status24.PadRight(1), 1) Else .Status24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status15 IsNot Nothing Then .Status15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status15.PadRight(1), 1) Else .Status15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status25 IsNot Nothing Then .Status25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status25.PadRight(1), 1) Else .Status25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status16 IsNot Nothing Then .Status16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status16.PadRight(1), 1) Else .Status16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status26 IsNot Nothing Then .Status26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status26.PadRight(1), 1) Else .Status26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status17 IsNot Nothing Then .Status17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status17.PadRight(1), 1) Else .Status17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status27 IsNot Nothing Then .Status27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status27.PadRight(1), 1) Else .Status27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status18 IsNot Nothing Then .Status18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status18.PadRight(1), 1) Else .Status18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status28 IsNot Nothing Then .Status28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status28.PadRight(1), 1) Else .Status28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status19 IsNot Nothing Then .Status19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status19.PadRight(1), 1) Else .Status19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status29 IsNot Nothing Then .Status29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status29.PadRight(1), 1) Else .Status29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status110 IsNot Nothing Then .Status110 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status110.PadRight(1), 1) Else .Status110 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Status210 IsNot Nothing Then .Status210 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status210.PadRight(1), 1) Else .Status210 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Counters use VarToCOMP with the same 4 and 0 given to
                            ' VarToHPUnsignedNum in the QDBI branch, so the arguments match
                            ' between layouts and only the routine differs.
                            .Counter_1 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(0), 4, 0)
                            .Counter_2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(1), 4, 0)
                            .Counter_3 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(2), 4, 0)
                            .Counter_4 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(3), 4, 0)
                            .Counter_5 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(4), 4, 0)
                            .Counter_6 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(5), 4, 0)
                            .Counter_7 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(6), 4, 0)
                            .Counter_8 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(7), 4, 0)
                            .Counter_9 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(8), 4, 0)
                            .Counter_10 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Counter(9), 4, 0)
                            ' SourceId keeps eight characters in this layout as well, with the
                            ' same null and padding rule.
                            If SourceId(0) IsNot Nothing Then .SourceId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(0).PadRight(8), 8) Else .SourceId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(1) IsNot Nothing Then .SourceId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(1).PadRight(8), 8) Else .SourceId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(2) IsNot Nothing Then .SourceId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(2).PadRight(8), 8) Else .SourceId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(3) IsNot Nothing Then .SourceId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(3).PadRight(8), 8) Else .SourceId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(4) IsNot Nothing Then .SourceId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(4).PadRight(8), 8) Else .SourceId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(5) IsNot Nothing Then .SourceId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(5).PadRight(8), 8) Else .SourceId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(6) IsNot Nothing Then .SourceId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(6).PadRight(8), 8) Else .SourceId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(7) IsNot Nothing Then .SourceId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(7).PadRight(8), 8) Else .SourceId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(8) IsNot Nothing Then .SourceId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(8).PadRight(8), 8) Else .SourceId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If SourceId(9) IsNot Nothing Then .SourceId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SourceId(9).PadRight(8), 8) Else .SourceId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' AuditId is four characters in this layout. PadRight(4) leaves a
                            ' five- to eight-character value at full length, so a value that fits
                            ' the QDBI width of 8 reaches VBStrToHPStr here longer than the width
                            ' of 4 it is given.
                            If AuditId(0) IsNot Nothing Then .AuditId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(0).PadRight(4), 4) Else .AuditId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(1) IsNot Nothing Then .AuditId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(1).PadRight(4), 4) Else .AuditId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(2) IsNot Nothing Then .AuditId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(2).PadRight(4), 4) Else .AuditId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(3) IsNot Nothing Then .AuditId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(3).PadRight(4), 4) Else .AuditId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(4) IsNot Nothing Then .AuditId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(4).PadRight(4), 4) Else .AuditId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(5) IsNot Nothing Then .AuditId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(5).PadRight(4), 4) Else .AuditId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(6) IsNot Nothing Then .AuditId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(6).PadRight(4), 4) Else .AuditId_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(7) IsNot Nothing Then .AuditId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(7).PadRight(4), 4) Else .AuditId_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(8) IsNot Nothing Then .AuditId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(8).PadRight(4), 4) Else .AuditId_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If AuditId(9) IsNot Nothing Then .AuditId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId(9).PadRight(4), 4) Else .AuditId_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' Dates go through VBDateToCOMP, again with no width argument, so how
                            ' each date is converted is decided entirely by that routine.
                            .AuditDate_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(0))
                            .AuditDate_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(1))
                            .AuditDate_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(2))
                            .AuditDate_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(3))
                            .AuditDate_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(4))
                            .AuditDate_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(5))
                            .AuditDate_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(6))
                            .AuditDate_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(7))
                            .AuditDate_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(8))
                            .AuditDate_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate(9))
                            ' AuditTime uses VarToCOMP with 8 and 0, the same arguments the QDBI
                            ' branch passes to its unsigned routine.
                            .AuditTime_1 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(0), 8, 0)
                            .AuditTime_2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(1), 8, 0)
                            .AuditTime_3 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(2), 8, 0)
                            .AuditTime_4 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(3), 8, 0)
                            .AuditTime_5 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(4), 8, 0)
                            .AuditTime_6 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(5), 8, 0)
                            .AuditTime_7 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(6), 8, 0)
                            .AuditTime_8 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(7), 8, 0)
                            .AuditTime_9 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(8), 8, 0)
                            .AuditTime_10 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime(9), 8, 0)
                            ' Expense and Revenue, together with Fte, are the only members in this
                            ' layout sent through VarToCOMP3 rather than VarToCOMP, each with 13
                            ' and 2.
                            .Expense = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Expense, 13, 2)
                            .Revenue = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Revenue, 13, 2)
                            ' Fte keeps its 3 and 4 pair here too, so both layouts give it the
                            ' same arguments as each other and different ones from the money
                            ' fields.
                            .Fte = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Fte, 3, 4)
                            ' AcCount, like the counters and times, goes through VarToCOMP. Being
                            ' a single value rather than an array element, it cannot raise an
                            ' index error.
                            .AcCount = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AcCount, 8, 0)
                            ' LinkedToModel, the last member, is filled the same way as in the
                            ' QDBI branch. The record's own AsString then produces the returned
                            ' string.
                            If LinkedToModel IsNot Nothing Then .LinkedToModel = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(LinkedToModel.PadRight(2), 2) Else .LinkedToModel = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)

                            ' Return structure...
                            AsString = .AsString
                        End With
                    Catch ex As Exception
                        ' This handler is identical to the QDBI branch's. Its text names BDEVOL
                        ' and D_MDL_CONTROL but not which layout was being built, so the message
                        ' alone does not show which branch failed.
                        MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        ' The error is rethrown as ApplicationException with text only. On either
                        ' branch the caller gets an exception once the dialog is closed, never a
                        ' partially built string.
                        Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

            End Select

        End Function

    End Structure

#End Region

End Class
