' Serializes one D_BEN_ROW_AMT record, held as strings, string arrays, decimal amounts, a date and
' a time, into a fixed-layout text image in one of two target layouts. The single AsString method
' picks the layout from a format name. It copies each record field through a converter into the
' matching member of an internal layout structure, then returns that structure's own AsString. The
' QDBI and HP3000 layouts share the row, flag and amount fields but differ in field widths, in the
' converters used for year, amounts, date and time, and in which key fields appear. Any failure is
' shown in a message box and then rethrown.
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class BDEVOL

    ''' <summary>
    ''' Defines the structure for table D_BEN_ROW_AMT
    ''' </summary>
    Partial Public Structure D_BEN_ROW_AMT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Structure Class Overrides"
        ''' <summary>
        ''' Builds the record image by filling either sQDBIInt or sHPInt and handing the final text
        ''' to that structure's AsString, so field order and total length come from the layout
        ''' structure, not from this method. Fields such as DiNo, OldFlag and NewDollar are only
        ''' read here. OldFlag, OldDollar, NewFlag and NewDollar must each be non-null arrays with
        ''' at least 20 elements, because indexes 0 to 19 are read directly; a missing or shorter
        ''' array raises an exception that the handlers below wrap and rethrow.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed before matching, so "qdbi" or " QDBI "
            ' selects the QDBI layout. Every other value, including an empty or null name, falls
            ' through to the HP3000 layout in Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Each branch has its own Try, and both handlers end by throwing, so the
                    ' method either returns a complete image or raises an exception; it never
                    ' returns a partly built result.
                    Try
                        ' sQDBIInt is filled member by member inside this With block, and each
                        ' member receives a Char array from a converter. The width given on each
                        ' line must therefore match the member size declared in the QDBI layout
                        ' structure.
                        With sQDBIInt
                            'GENERATE QDBI FORMATS
                            If Not (DiNo Is Nothing) Then .DiNo = CType(InflateString(DiNo.PadRight(3), 3, "0", False), Char()) Else .DiNo = CType(InflateString(Space(3), 3, "0", False), Char())
                            ' YrNo takes 4 positions in this layout, against 2 in the HP3000
                            ' branch. It goes through VBStrToQDBIYear with the pattern "XXXX"
                            ' rather than the plain string converter, and a null value becomes
                            ' four spaces before conversion.
                            If Not (YrNo Is Nothing) Then .YrNo = CType(VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char()) Else .YrNo = CType(VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            ' Row keeps the same 2-character width in both layouts; for example, a
                            ' Row of "5" is padded to "5 " before VBStrToHPStr is called with
                            ' width 2. This layout has no DiNo2 or YrNo2 members, so those two
                            ' record fields are written only by the HP3000 branch.
                            If Not (Row Is Nothing) Then .Row = CType(VBStrToHPStr(Row.PadRight(2), 2), Char()) Else .Row = CType(VBStrToHPStr(Space(2), 2), Char())
                            ' The 20 old flags map zero-based array slots to one-based member
                            ' names, so OldFlag(0) fills OldFlag_1 and OldFlag(19) fills
                            ' OldFlag_20. Each flag is one character wide, and a null slot becomes
                            ' a single space. Adding or removing a flag means changing the array
                            ' size, these lines and the layout structure together.
                            If Not (OldFlag(0) Is Nothing) Then .OldFlag_1 = CType(VBStrToHPStr(OldFlag(0).PadRight(1), 1), Char()) Else .OldFlag_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(1) Is Nothing) Then .OldFlag_2 = CType(VBStrToHPStr(OldFlag(1).PadRight(1), 1), Char()) Else .OldFlag_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(2) Is Nothing) Then .OldFlag_3 = CType(VBStrToHPStr(OldFlag(2).PadRight(1), 1), Char()) Else .OldFlag_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(3) Is Nothing) Then .OldFlag_4 = CType(VBStrToHPStr(OldFlag(3).PadRight(1), 1), Char()) Else .OldFlag_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(4) Is Nothing) Then .OldFlag_5 = CType(VBStrToHPStr(OldFlag(4).PadRight(1), 1), Char()) Else .OldFlag_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(5) Is Nothing) Then .OldFlag_6 = CType(VBStrToHPStr(OldFlag(5).PadRight(1), 1), Char()) Else .OldFlag_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(6) Is Nothing) Then .OldFlag_7 = CType(VBStrToHPStr(OldFlag(6).PadRight(1), 1), Char()) Else .OldFlag_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(7) Is Nothing) Then .OldFlag_8 = CType(VBStrToHPStr(OldFlag(7).PadRight(1), 1), Char()) Else .OldFlag_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(8) Is Nothing) Then .OldFlag_9 = CType(VBStrToHPStr(OldFlag(8).PadRight(1), 1), Char()) Else .OldFlag_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(9) Is Nothing) Then .OldFlag_10 = CType(VBStrToHPStr(OldFlag(9).PadRight(1), 1), Char()) Else .OldFlag_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(10) Is Nothing) Then .OldFlag_11 = CType(VBStrToHPStr(OldFlag(10).PadRight(1), 1), Char()) Else .OldFlag_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(11) Is Nothing) Then .OldFlag_12 = CType(VBStrToHPStr(OldFlag(11).PadRight(1), 1), Char()) Else .OldFlag_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(12) Is Nothing) Then .OldFlag_13 = CType(VBStrToHPStr(OldFlag(12).PadRight(1), 1), Char()) Else .OldFlag_13 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(13) Is Nothing) Then .OldFlag_14 = CType(VBStrToHPStr(OldFlag(13).PadRight(1), 1), Char()) Else .OldFlag_14 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(14) Is Nothing) Then .OldFlag_15 = CType(VBStrToHPStr(OldFlag(14).PadRight(1), 1), Char()) Else .OldFlag_15 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(15) Is Nothing) Then .OldFlag_16 = CType(VBStrToHPStr(OldFlag(15).PadRight(1), 1), Char()) Else .OldFlag_16 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(16) Is Nothing) Then .OldFlag_17 = CType(VBStrToHPStr(OldFlag(16).PadRight(1), 1), Char()) Else .OldFlag_17 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(17) Is Nothing) Then .OldFlag_18 = CType(VBStrToHPStr(OldFlag(17).PadRight(1), 1), Char()) Else .OldFlag_18 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(18) Is Nothing) Then .OldFlag_19 = CType(VBStrToHPStr(OldFlag(18).PadRight(1), 1), Char()) Else .OldFlag_19 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(19) Is Nothing) Then .OldFlag_20 = CType(VBStrToHPStr(OldFlag(19).PadRight(1), 1), Char()) Else .OldFlag_20 = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' Old amounts are encoded with VarToQDBISignedNum, passing the same
                            ' arguments 5 and 2 for every slot and again shifting index 0 to
                            ' member _1. There is no null test here, so the converter decides how
                            ' an empty slot is handled.
                            .OldDollar_1 = CType(VarToQDBISignedNum(OldDollar(0), 5, 2), Char())
                            .OldDollar_2 = CType(VarToQDBISignedNum(OldDollar(1), 5, 2), Char())
                            .OldDollar_3 = CType(VarToQDBISignedNum(OldDollar(2), 5, 2), Char())
                            .OldDollar_4 = CType(VarToQDBISignedNum(OldDollar(3), 5, 2), Char())
                            .OldDollar_5 = CType(VarToQDBISignedNum(OldDollar(4), 5, 2), Char())
                            .OldDollar_6 = CType(VarToQDBISignedNum(OldDollar(5), 5, 2), Char())
                            .OldDollar_7 = CType(VarToQDBISignedNum(OldDollar(6), 5, 2), Char())
                            .OldDollar_8 = CType(VarToQDBISignedNum(OldDollar(7), 5, 2), Char())
                            .OldDollar_9 = CType(VarToQDBISignedNum(OldDollar(8), 5, 2), Char())
                            .OldDollar_10 = CType(VarToQDBISignedNum(OldDollar(9), 5, 2), Char())
                            .OldDollar_11 = CType(VarToQDBISignedNum(OldDollar(10), 5, 2), Char())
                            .OldDollar_12 = CType(VarToQDBISignedNum(OldDollar(11), 5, 2), Char())
                            .OldDollar_13 = CType(VarToQDBISignedNum(OldDollar(12), 5, 2), Char())
                            .OldDollar_14 = CType(VarToQDBISignedNum(OldDollar(13), 5, 2), Char())
                            .OldDollar_15 = CType(VarToQDBISignedNum(OldDollar(14), 5, 2), Char())
                            .OldDollar_16 = CType(VarToQDBISignedNum(OldDollar(15), 5, 2), Char())
                            .OldDollar_17 = CType(VarToQDBISignedNum(OldDollar(16), 5, 2), Char())
                            .OldDollar_18 = CType(VarToQDBISignedNum(OldDollar(17), 5, 2), Char())
                            .OldDollar_19 = CType(VarToQDBISignedNum(OldDollar(18), 5, 2), Char())
                            .OldDollar_20 = CType(VarToQDBISignedNum(OldDollar(19), 5, 2), Char())
                            ' New flags follow the same one-character, null-to-space rule and
                            ' index shift as the old flags above, so the two groups stay parallel
                            ' slot for slot.
                            If Not (NewFlag(0) Is Nothing) Then .NewFlag_1 = CType(VBStrToHPStr(NewFlag(0).PadRight(1), 1), Char()) Else .NewFlag_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(1) Is Nothing) Then .NewFlag_2 = CType(VBStrToHPStr(NewFlag(1).PadRight(1), 1), Char()) Else .NewFlag_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(2) Is Nothing) Then .NewFlag_3 = CType(VBStrToHPStr(NewFlag(2).PadRight(1), 1), Char()) Else .NewFlag_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(3) Is Nothing) Then .NewFlag_4 = CType(VBStrToHPStr(NewFlag(3).PadRight(1), 1), Char()) Else .NewFlag_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(4) Is Nothing) Then .NewFlag_5 = CType(VBStrToHPStr(NewFlag(4).PadRight(1), 1), Char()) Else .NewFlag_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(5) Is Nothing) Then .NewFlag_6 = CType(VBStrToHPStr(NewFlag(5).PadRight(1), 1), Char()) Else .NewFlag_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(6) Is Nothing) Then .NewFlag_7 = CType(VBStrToHPStr(NewFlag(6).PadRight(1), 1), Char()) Else .NewFlag_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(7) Is Nothing) Then .NewFlag_8 = CType(VBStrToHPStr(NewFlag(7).PadRight(1), 1), Char()) Else .NewFlag_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(8) Is Nothing) Then .NewFlag_9 = CType(VBStrToHPStr(NewFlag(8).PadRight(1), 1), Char()) Else .NewFlag_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(9) Is Nothing) Then .NewFlag_10 = CType(VBStrToHPStr(NewFlag(9).PadRight(1), 1), Char()) Else .NewFlag_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(10) Is Nothing) Then .NewFlag_11 = CType(VBStrToHPStr(NewFlag(10).PadRight(1), 1), Char()) Else .NewFlag_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(11) Is Nothing) Then .NewFlag_12 = CType(VBStrToHPStr(NewFlag(11).PadRight(1), 1), Char()) Else .NewFlag_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(12) Is Nothing) Then .NewFlag_13 = CType(VBStrToHPStr(NewFlag(12).PadRight(1), 1), Char()) Else .NewFlag_13 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(13) Is Nothing) Then .NewFlag_14 = CType(VBStrToHPStr(NewFlag(13).PadRight(1), 1), Char()) Else .NewFlag_14 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(14) Is Nothing) Then .NewFlag_15 = CType(VBStrToHPStr(NewFlag(14).PadRight(1), 1), Char()) Else .NewFlag_15 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(15) Is Nothing) Then .NewFlag_16 = CType(VBStrToHPStr(NewFlag(15).PadRight(1), 1), Char()) Else .NewFlag_16 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(16) Is Nothing) Then .NewFlag_17 = CType(VBStrToHPStr(NewFlag(16).PadRight(1), 1), Char()) Else .NewFlag_17 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(17) Is Nothing) Then .NewFlag_18 = CType(VBStrToHPStr(NewFlag(17).PadRight(1), 1), Char()) Else .NewFlag_18 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(18) Is Nothing) Then .NewFlag_19 = CType(VBStrToHPStr(NewFlag(18).PadRight(1), 1), Char()) Else .NewFlag_19 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(19) Is Nothing) Then .NewFlag_20 = CType(VBStrToHPStr(NewFlag(19).PadRight(1), 1), Char()) Else .NewFlag_20 = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' New amounts use the same QDBI signed encoder and arguments as the
                            ' old amounts, so an old and a new amount in the same slot are encoded
                            ' alike. A change to the arguments should be made in both groups.
                            .NewDollar_1 = CType(VarToQDBISignedNum(NewDollar(0), 5, 2), Char())
                            .NewDollar_2 = CType(VarToQDBISignedNum(NewDollar(1), 5, 2), Char())
                            .NewDollar_3 = CType(VarToQDBISignedNum(NewDollar(2), 5, 2), Char())
                            .NewDollar_4 = CType(VarToQDBISignedNum(NewDollar(3), 5, 2), Char())
                            .NewDollar_5 = CType(VarToQDBISignedNum(NewDollar(4), 5, 2), Char())
                            .NewDollar_6 = CType(VarToQDBISignedNum(NewDollar(5), 5, 2), Char())
                            .NewDollar_7 = CType(VarToQDBISignedNum(NewDollar(6), 5, 2), Char())
                            .NewDollar_8 = CType(VarToQDBISignedNum(NewDollar(7), 5, 2), Char())
                            .NewDollar_9 = CType(VarToQDBISignedNum(NewDollar(8), 5, 2), Char())
                            .NewDollar_10 = CType(VarToQDBISignedNum(NewDollar(9), 5, 2), Char())
                            .NewDollar_11 = CType(VarToQDBISignedNum(NewDollar(10), 5, 2), Char())
                            .NewDollar_12 = CType(VarToQDBISignedNum(NewDollar(11), 5, 2), Char())
                            .NewDollar_13 = CType(VarToQDBISignedNum(NewDollar(12), 5, 2), Char())
                            .NewDollar_14 = CType(VarToQDBISignedNum(NewDollar(13), 5, 2), Char())
                            .NewDollar_15 = CType(VarToQDBISignedNum(NewDollar(14), 5, 2), Char())
                            .NewDollar_16 = CType(VarToQDBISignedNum(NewDollar(15), 5, 2), Char())
                            .NewDollar_17 = CType(VarToQDBISignedNum(NewDollar(16), 5, 2), Char())
                            .NewDollar_18 = CType(VarToQDBISignedNum(NewDollar(17), 5, 2), Char())
                            .NewDollar_19 = CType(VarToQDBISignedNum(NewDollar(18), 5, 2), Char())
                            .NewDollar_20 = CType(VarToQDBISignedNum(NewDollar(19), 5, 2), Char())
                            ' AuditId is 8 characters wide in this layout but 4 in the HP3000
                            ' branch. For instance, "AB" is padded with six spaces here and with
                            ' two spaces there, and a null AuditId becomes eight spaces here.
                            If Not (AuditId Is Nothing) Then .AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char()) Else .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            ' The audit date goes through VBDateToHPUnsignedNum here but through
                            ' VBDateToCOMP in the HP3000 branch, so the same date is encoded
                            ' differently in the two layouts.
                            .AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
                            ' The audit time is passed with arguments 8 and 0 to
                            ' VarToHPUnsignedNum here, while the HP3000 branch passes the same
                            ' arguments to VarToCOMP. The return below runs from inside the With
                            ' block, so the Catch is reached only if a conversion or the layout's
                            ' AsString throws.
                            .AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())

                            'RETURN RESULT
                            Return .AsString
                        End With
                    Catch ex As Exception
                        ' Any exception from a converter, from a null or short array, or from the
                        ' layout's AsString lands here. The message and stack trace are first
                        ' shown in a modal message box, and execution waits until the user closes
                        ' it.
                        MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & _
                               ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The same text is then thrown as a new ApplicationException. The caller
                        ' receives the original message and stack trace only as part of this
                        ' string, because the caught exception is not passed as an inner
                        ' exception.
                        Throw New System.ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & _
                                                              ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Used for every format name other than QDBI. This layout carries two extra key
                ' fields, DiNo2 and YrNo2, and encodes amounts, date and time with the COMP and
                ' COMP3 converters instead of the QDBI ones.
                Case Else
                    Try
                        ' sHPInt is a separate layout structure from sQDBIInt, so this branch
                        ' writes and returns only its own members.
                        With sHPInt
                            'GENERATE HP3000 FORMATS
                            If Not (DiNo Is Nothing) Then .DiNo = CType(VBStrToHPStr(DiNo.PadRight(2), 2), Char()) Else .DiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            ' YrNo is also 2 characters here and skips the year conversion that
                            ' the QDBI branch applies.
                            If Not (YrNo Is Nothing) Then .YrNo = CType(VBStrToHPStr(YrNo.PadRight(2), 2), Char()) Else .YrNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            ' DiNo2 and YrNo2 exist only in this layout. Each is padded to 2
                            ' characters, and a null value becomes two spaces, like the other
                            ' string fields.
                            If Not (DiNo2 Is Nothing) Then .DiNo2 = CType(VBStrToHPStr(DiNo2.PadRight(2), 2), Char()) Else .DiNo2 = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not (YrNo2 Is Nothing) Then .YrNo2 = CType(VBStrToHPStr(YrNo2.PadRight(2), 2), Char()) Else .YrNo2 = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not (Row Is Nothing) Then .Row = CType(VBStrToHPStr(Row.PadRight(2), 2), Char()) Else .Row = CType(VBStrToHPStr(Space(2), 2), Char())
                            ' Flags are converted by the same VBStrToHPStr call as in the QDBI
                            ' branch, one character each with the index shifted by one. A given
                            ' flag value therefore produces the same text in both layouts.
                            If Not (OldFlag(0) Is Nothing) Then .OldFlag_1 = CType(VBStrToHPStr(OldFlag(0).PadRight(1), 1), Char()) Else .OldFlag_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(1) Is Nothing) Then .OldFlag_2 = CType(VBStrToHPStr(OldFlag(1).PadRight(1), 1), Char()) Else .OldFlag_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(2) Is Nothing) Then .OldFlag_3 = CType(VBStrToHPStr(OldFlag(2).PadRight(1), 1), Char()) Else .OldFlag_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(3) Is Nothing) Then .OldFlag_4 = CType(VBStrToHPStr(OldFlag(3).PadRight(1), 1), Char()) Else .OldFlag_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(4) Is Nothing) Then .OldFlag_5 = CType(VBStrToHPStr(OldFlag(4).PadRight(1), 1), Char()) Else .OldFlag_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(5) Is Nothing) Then .OldFlag_6 = CType(VBStrToHPStr(OldFlag(5).PadRight(1), 1), Char()) Else .OldFlag_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(6) Is Nothing) Then .OldFlag_7 = CType(VBStrToHPStr(OldFlag(6).PadRight(1), 1), Char()) Else .OldFlag_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(7) Is Nothing) Then .OldFlag_8 = CType(VBStrToHPStr(OldFlag(7).PadRight(1), 1), Char()) Else .OldFlag_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(8) Is Nothing) Then .OldFlag_9 = CType(VBStrToHPStr(OldFlag(8).PadRight(1), 1), Char()) Else .OldFlag_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(9) Is Nothing) Then .OldFlag_10 = CType(VBStrToHPStr(OldFlag(9).PadRight(1), 1), Char()) Else .OldFlag_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(10) Is Nothing) Then .OldFlag_11 = CType(VBStrToHPStr(OldFlag(10).PadRight(1), 1), Char()) Else .OldFlag_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(11) Is Nothing) Then .OldFlag_12 = CType(VBStrToHPStr(OldFlag(11).PadRight(1), 1), Char()) Else .OldFlag_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(12) Is Nothing) Then .OldFlag_13 = CType(VBStrToHPStr(OldFlag(12).PadRight(1), 1), Char()) Else .OldFlag_13 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(13) Is Nothing) Then .OldFlag_14 = CType(VBStrToHPStr(OldFlag(13).PadRight(1), 1), Char()) Else .OldFlag_14 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(14) Is Nothing) Then .OldFlag_15 = CType(VBStrToHPStr(OldFlag(14).PadRight(1), 1), Char()) Else .OldFlag_15 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(15) Is Nothing) Then .OldFlag_16 = CType(VBStrToHPStr(OldFlag(15).PadRight(1), 1), Char()) Else .OldFlag_16 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(16) Is Nothing) Then .OldFlag_17 = CType(VBStrToHPStr(OldFlag(16).PadRight(1), 1), Char()) Else .OldFlag_17 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(17) Is Nothing) Then .OldFlag_18 = CType(VBStrToHPStr(OldFlag(17).PadRight(1), 1), Char()) Else .OldFlag_18 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(18) Is Nothing) Then .OldFlag_19 = CType(VBStrToHPStr(OldFlag(18).PadRight(1), 1), Char()) Else .OldFlag_19 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (OldFlag(19) Is Nothing) Then .OldFlag_20 = CType(VBStrToHPStr(OldFlag(19).PadRight(1), 1), Char()) Else .OldFlag_20 = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' Old amounts here use VarToCOMP3 with the same arguments 5 and 2 that
                            ' the QDBI encoder receives. Only the encoder changes between the two
                            ' layouts, not its arguments, and there is still no null test per
                            ' slot.
                            .OldDollar_1 = CType(VarToCOMP3(OldDollar(0), 5, 2), Char())
                            .OldDollar_2 = CType(VarToCOMP3(OldDollar(1), 5, 2), Char())
                            .OldDollar_3 = CType(VarToCOMP3(OldDollar(2), 5, 2), Char())
                            .OldDollar_4 = CType(VarToCOMP3(OldDollar(3), 5, 2), Char())
                            .OldDollar_5 = CType(VarToCOMP3(OldDollar(4), 5, 2), Char())
                            .OldDollar_6 = CType(VarToCOMP3(OldDollar(5), 5, 2), Char())
                            .OldDollar_7 = CType(VarToCOMP3(OldDollar(6), 5, 2), Char())
                            .OldDollar_8 = CType(VarToCOMP3(OldDollar(7), 5, 2), Char())
                            .OldDollar_9 = CType(VarToCOMP3(OldDollar(8), 5, 2), Char())
                            .OldDollar_10 = CType(VarToCOMP3(OldDollar(9), 5, 2), Char())
                            .OldDollar_11 = CType(VarToCOMP3(OldDollar(10), 5, 2), Char())
                            .OldDollar_12 = CType(VarToCOMP3(OldDollar(11), 5, 2), Char())
                            .OldDollar_13 = CType(VarToCOMP3(OldDollar(12), 5, 2), Char())
                            .OldDollar_14 = CType(VarToCOMP3(OldDollar(13), 5, 2), Char())
                            .OldDollar_15 = CType(VarToCOMP3(OldDollar(14), 5, 2), Char())
                            .OldDollar_16 = CType(VarToCOMP3(OldDollar(15), 5, 2), Char())
                            .OldDollar_17 = CType(VarToCOMP3(OldDollar(16), 5, 2), Char())
                            .OldDollar_18 = CType(VarToCOMP3(OldDollar(17), 5, 2), Char())
                            .OldDollar_19 = CType(VarToCOMP3(OldDollar(18), 5, 2), Char())
                            .OldDollar_20 = CType(VarToCOMP3(OldDollar(19), 5, 2), Char())
                            ' New flags mirror the old flags: each is one character, a null slot
                            ' becomes a single space, and NewFlag(0) through NewFlag(19) fill
                            ' NewFlag_1 through NewFlag_20.
                            If Not (NewFlag(0) Is Nothing) Then .NewFlag_1 = CType(VBStrToHPStr(NewFlag(0).PadRight(1), 1), Char()) Else .NewFlag_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(1) Is Nothing) Then .NewFlag_2 = CType(VBStrToHPStr(NewFlag(1).PadRight(1), 1), Char()) Else .NewFlag_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(2) Is Nothing) Then .NewFlag_3 = CType(VBStrToHPStr(NewFlag(2).PadRight(1), 1), Char()) Else .NewFlag_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(3) Is Nothing) Then .NewFlag_4 = CType(VBStrToHPStr(NewFlag(3).PadRight(1), 1), Char()) Else .NewFlag_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(4) Is Nothing) Then .NewFlag_5 = CType(VBStrToHPStr(NewFlag(4).PadRight(1), 1), Char()) Else .NewFlag_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(5) Is Nothing) Then .NewFlag_6 = CType(VBStrToHPStr(NewFlag(5).PadRight(1), 1), Char()) Else .NewFlag_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(6) Is Nothing) Then .NewFlag_7 = CType(VBStrToHPStr(NewFlag(6).PadRight(1), 1), Char()) Else .NewFlag_7 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(7) Is Nothing) Then .NewFlag_8 = CType(VBStrToHPStr(NewFlag(7).PadRight(1), 1), Char()) Else .NewFlag_8 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(8) Is Nothing) Then .NewFlag_9 = CType(VBStrToHPStr(NewFlag(8).PadRight(1), 1), Char()) Else .NewFlag_9 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(9) Is Nothing) Then .NewFlag_10 = CType(VBStrToHPStr(NewFlag(9).PadRight(1), 1), Char()) Else .NewFlag_10 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(10) Is Nothing) Then .NewFlag_11 = CType(VBStrToHPStr(NewFlag(10).PadRight(1), 1), Char()) Else .NewFlag_11 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(11) Is Nothing) Then .NewFlag_12 = CType(VBStrToHPStr(NewFlag(11).PadRight(1), 1), Char()) Else .NewFlag_12 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(12) Is Nothing) Then .NewFlag_13 = CType(VBStrToHPStr(NewFlag(12).PadRight(1), 1), Char()) Else .NewFlag_13 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(13) Is Nothing) Then .NewFlag_14 = CType(VBStrToHPStr(NewFlag(13).PadRight(1), 1), Char()) Else .NewFlag_14 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(14) Is Nothing) Then .NewFlag_15 = CType(VBStrToHPStr(NewFlag(14).PadRight(1), 1), Char()) Else .NewFlag_15 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(15) Is Nothing) Then .NewFlag_16 = CType(VBStrToHPStr(NewFlag(15).PadRight(1), 1), Char()) Else .NewFlag_16 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(16) Is Nothing) Then .NewFlag_17 = CType(VBStrToHPStr(NewFlag(16).PadRight(1), 1), Char()) Else .NewFlag_17 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(17) Is Nothing) Then .NewFlag_18 = CType(VBStrToHPStr(NewFlag(17).PadRight(1), 1), Char()) Else .NewFlag_18 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(18) Is Nothing) Then .NewFlag_19 = CType(VBStrToHPStr(NewFlag(18).PadRight(1), 1), Char()) Else .NewFlag_19 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not (NewFlag(19) Is Nothing) Then .NewFlag_20 = CType(VBStrToHPStr(NewFlag(19).PadRight(1), 1), Char()) Else .NewFlag_20 = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' New amounts use VarToCOMP3 just as the old amounts do in this
                            ' branch. Keeping both groups on the same encoder and arguments means
                            ' an old and a new amount in the same slot are encoded alike.
                            .NewDollar_1 = CType(VarToCOMP3(NewDollar(0), 5, 2), Char())
                            .NewDollar_2 = CType(VarToCOMP3(NewDollar(1), 5, 2), Char())
                            .NewDollar_3 = CType(VarToCOMP3(NewDollar(2), 5, 2), Char())
                            .NewDollar_4 = CType(VarToCOMP3(NewDollar(3), 5, 2), Char())
                            .NewDollar_5 = CType(VarToCOMP3(NewDollar(4), 5, 2), Char())
                            .NewDollar_6 = CType(VarToCOMP3(NewDollar(5), 5, 2), Char())
                            .NewDollar_7 = CType(VarToCOMP3(NewDollar(6), 5, 2), Char())
                            .NewDollar_8 = CType(VarToCOMP3(NewDollar(7), 5, 2), Char())
                            .NewDollar_9 = CType(VarToCOMP3(NewDollar(8), 5, 2), Char())
                            .NewDollar_10 = CType(VarToCOMP3(NewDollar(9), 5, 2), Char())
                            .NewDollar_11 = CType(VarToCOMP3(NewDollar(10), 5, 2), Char())
                            .NewDollar_12 = CType(VarToCOMP3(NewDollar(11), 5, 2), Char())
                            .NewDollar_13 = CType(VarToCOMP3(NewDollar(12), 5, 2), Char())
                            .NewDollar_14 = CType(VarToCOMP3(NewDollar(13), 5, 2), Char())
                            .NewDollar_15 = CType(VarToCOMP3(NewDollar(14), 5, 2), Char())
                            .NewDollar_16 = CType(VarToCOMP3(NewDollar(15), 5, 2), Char())
                            .NewDollar_17 = CType(VarToCOMP3(NewDollar(16), 5, 2), Char())
                            .NewDollar_18 = CType(VarToCOMP3(NewDollar(17), 5, 2), Char())
                            .NewDollar_19 = CType(VarToCOMP3(NewDollar(18), 5, 2), Char())
                            .NewDollar_20 = CType(VarToCOMP3(NewDollar(19), 5, 2), Char())
                            ' AuditId gets a 4-character field here, against 8 in the QDBI branch.
                            ' A null AuditId becomes four spaces.
                            If Not (AuditId Is Nothing) Then .AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char()) Else .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' The date is passed to VBDateToCOMP with no size arguments, so its
                            ' width is set by that converter alone.
                            .AuditDate = CType(VBDateToCOMP(AuditDate), Char())
                            ' The time uses VarToCOMP with arguments 8 and 0, the same arguments
                            ' the QDBI branch passes to its unsigned converter.
                            .AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())

                            'RETURN RESULT
                            Return .AsString
                        End With
                    Catch ex As Exception
                        ' This handler works like the QDBI one: the message box shows the error
                        ' text and waits for the user to close it before the exception is
                        ' rethrown.
                        MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & _
                               ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The rethrown ApplicationException carries the same text format as in the
                        ' QDBI branch, so callers handle a failure in either layout in the same
                        ' way.
                        Throw New System.ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & _
                                                              ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
#End Region
    End Structure
End Class
