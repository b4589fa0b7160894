Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class PERPAY
    Partial Structure D_AT_BATCH_TRAN
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Builds one fixed-width record from this transaction. "QDBI" selects the sQDBIInt layout.
        ''' Every other code, whatever its text, takes the sHPInt layout in Case Else, so a mistyped
        ''' code yields the other layout rather than an error. The returned text is whatever the
        ''' chosen layout's own AsString produces from the fields set here.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The code is upper-cased and trimmed before the match, so "qdbi", " QDBI " and "Qdbi"
            ' all choose the first branch. This Select expression is evaluated outside both Try
            ' blocks, so an error raised while evaluating it skips the message box and reaches the
            ' caller unchanged.
            Select Case Trim(UCase(DataFormatString))
                ' Each branch has its own Try and its own With target, so the two layouts never
                ' share an assignment. A change to a field that both layouts carry has to be made
                ' in both branches.
                Case "QDBI"
                    ' This Try covers all 89 assignments of the branch: 8 leading fields, 3 arrays
                    ' of 25 entries and 6 trailing fields. Any failure in array indexing or in a
                    ' converter call, anywhere among them, ends in the single handler below.
                    Try
                        ' With writes into sQDBIInt field by field, and the record text is read
                        ' only after the last assignment. If a step throws partway, the fields
                        ' assigned before it already hold their new values.
                        With sQDBIInt
                            ' Each converter in this method returns a string, and ToCharArray
                            ' turns it into the character array stored in the layout field.
                            ' DatDiSsn here is the only field in the whole method routed through
                            ' InflateString, with "0" as its third argument and False as its
                            ' fourth.
                            If DatDiSsn Is Nothing Then
                                ' This layout writes DatDiSsn as 3 characters through
                                ' InflateString with "0". The other layout writes it as 2
                                ' characters through VBStrToHPStr. A Nothing value becomes 3
                                ' spaces, so the call always gets a string of at least the field
                                ' width.
                                .DatDiSsn = InflateString(Space(3), 3, "0", False).ToCharArray
                            Else
                                ' PadRight only lengthens: "7" becomes "7  ". A value longer than
                                ' 3 reaches InflateString at full length, so how an overlong value
                                ' is cut is up to that function. The same holds for every PadRight
                                ' below.
                                .DatDiSsn = InflateString(DatDiSsn.PadRight(3), 3, "0", False).ToCharArray
                            End If
                            ' Numeric fields such as DatSsn have no Nothing check here. Width 9
                            ' and 0 decimals are passed as they are, and unset values are left to
                            ' VarToHPUnsignedNum.
                            .DatSsn = VarToHPUnsignedNum(DatSsn, 9, 0).ToCharArray
                            ' DatRefYear is the only field converted by VBStrToQDBIYear. The
                            ' literal "XXXX" is passed as the second argument whether or not the
                            ' year is set, so the two arms differ only in their first argument.
                            If DatRefYear Is Nothing Then
                                ' The year is padded to 4 characters and passed with "XXXX" to
                                ' VBStrToQDBIYear. The other layout pads the same DatRefYear only
                                ' to 2, so one value feeds two different widths.
                                .DatRefYear = VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                            Else
                                ' A one-character year "7" is passed as "7   " (four characters).
                                ' A value of five or more characters reaches VBStrToQDBIYear at
                                ' its full length.
                                .DatRefYear = VBStrToQDBIYear(DatRefYear.PadRight(4), "XXXX").ToCharArray
                            End If
                            If DatNo Is Nothing Then
                                ' Each text field follows one rule: Nothing becomes spaces of the
                                ' field width, otherwise the value is right-padded with spaces to
                                ' that width. For example, DatNo "12" is passed as "12  " (4
                                ' characters).
                                .DatNo = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                ' VBStrToHPStr receives the padded value, not the original. "AB"
                                ' reaches it as "AB  ", so the width argument 4 matches the padded
                                ' length for any value of four characters or fewer.
                                .DatNo = VBStrToHPStr(DatNo.PadRight(4), 4).ToCharArray
                            End If
                            ' DatSite has the same 4-character width and the same Nothing handling
                            ' in both branches, so the two layouts receive identical arguments for
                            ' it.
                            If DatSite Is Nothing Then
                                .DatSite = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                .DatSite = VBStrToHPStr(DatSite.PadRight(4), 4).ToCharArray
                            End If
                            ' DatFormNo is numeric and has no Nothing arm. Its place among the
                            ' text fields is only source order: each assignment targets a named
                            ' field, and the layout's own AsString builds the record from those
                            ' fields.
                            .DatFormNo = VarToHPUnsignedNum(DatFormNo, 6, 0).ToCharArray
                            ' DatFormSeqNo is handled as text of width 4, not as a number. A value
                            ' such as "12" is padded with trailing spaces to "12  " before
                            ' conversion.
                            If DatFormSeqNo Is Nothing Then
                                .DatFormSeqNo = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                .DatFormSeqNo = VBStrToHPStr(DatFormSeqNo.PadRight(4), 4).ToCharArray
                            End If
                            ' DatPppSeqNo is 2 characters wide in both layouts, so "5" is passed
                            ' as "5 ".
                            If DatPppSeqNo Is Nothing Then
                                .DatPppSeqNo = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatPppSeqNo = VBStrToHPStr(DatPppSeqNo.PadRight(2), 2).ToCharArray
                            End If
                            ' DatArNo, DatHoursAbsent and DatDateAbsent are read at indexes 0 to
                            ' 24 into slots _1 to _25, so each array must hold at least 25
                            ' entries. A shorter or unset array throws inside the Try. The caller
                            ' then gets the ApplicationException below, after the message box.
                            ' Entries past index 24 are never written.
                            If DatArNo(0) Is Nothing Then
                                ' The Nothing test runs per entry. An array with only some of its
                                ' first 25 entries set still yields two spaces for each unset
                                ' entry, and its neighbours are not affected.
                                .DatArNo_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' Index and slot number differ by one. For example, DatArNo(0) =
                                ' "3" is passed as "3 " into DatArNo_1.
                                .DatArNo_1 = VBStrToHPStr(DatArNo(0).PadRight(2), 2).ToCharArray
                            End If
                            ' DatArNo(1) feeds DatArNo_2. If entries are added or reordered, keep
                            ' this offset of one; a shifted index would put each code into the
                            ' wrong slot.
                            If DatArNo(1) Is Nothing Then
                                .DatArNo_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_2 = VBStrToHPStr(DatArNo(1).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(2) Is Nothing Then
                                .DatArNo_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_3 = VBStrToHPStr(DatArNo(2).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(3) Is Nothing Then
                                .DatArNo_4 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_4 = VBStrToHPStr(DatArNo(3).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(4) Is Nothing Then
                                .DatArNo_5 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_5 = VBStrToHPStr(DatArNo(4).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(5) Is Nothing Then
                                .DatArNo_6 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_6 = VBStrToHPStr(DatArNo(5).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(6) Is Nothing Then
                                .DatArNo_7 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_7 = VBStrToHPStr(DatArNo(6).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(7) Is Nothing Then
                                .DatArNo_8 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_8 = VBStrToHPStr(DatArNo(7).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(8) Is Nothing Then
                                .DatArNo_9 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_9 = VBStrToHPStr(DatArNo(8).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(9) Is Nothing Then
                                .DatArNo_10 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' Index 9 feeds slot _10. The rule throughout is slot number =
                                ' index + 1, so DatArNo(14) goes to _15.
                                .DatArNo_10 = VBStrToHPStr(DatArNo(9).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(10) Is Nothing Then
                                .DatArNo_11 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_11 = VBStrToHPStr(DatArNo(10).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(11) Is Nothing Then
                                .DatArNo_12 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_12 = VBStrToHPStr(DatArNo(11).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(12) Is Nothing Then
                                .DatArNo_13 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_13 = VBStrToHPStr(DatArNo(12).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(13) Is Nothing Then
                                .DatArNo_14 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_14 = VBStrToHPStr(DatArNo(13).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(14) Is Nothing Then
                                .DatArNo_15 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_15 = VBStrToHPStr(DatArNo(14).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(15) Is Nothing Then
                                .DatArNo_16 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_16 = VBStrToHPStr(DatArNo(15).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(16) Is Nothing Then
                                .DatArNo_17 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_17 = VBStrToHPStr(DatArNo(16).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(17) Is Nothing Then
                                .DatArNo_18 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_18 = VBStrToHPStr(DatArNo(17).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(18) Is Nothing Then
                                .DatArNo_19 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_19 = VBStrToHPStr(DatArNo(18).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(19) Is Nothing Then
                                .DatArNo_20 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_20 = VBStrToHPStr(DatArNo(19).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(20) Is Nothing Then
                                .DatArNo_21 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_21 = VBStrToHPStr(DatArNo(20).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(21) Is Nothing Then
                                .DatArNo_22 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_22 = VBStrToHPStr(DatArNo(21).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(22) Is Nothing Then
                                .DatArNo_23 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_23 = VBStrToHPStr(DatArNo(22).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(23) Is Nothing Then
                                .DatArNo_24 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_24 = VBStrToHPStr(DatArNo(23).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(24) Is Nothing Then
                                .DatArNo_25 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' This is the last DatArNo entry read, so an array declared with
                                ' upper bound 24 (25 entries) is the smallest that lets the branch
                                ' finish.
                                .DatArNo_25 = VBStrToHPStr(DatArNo(24).PadRight(2), 2).ToCharArray
                            End If
                            ' Hours use width 5 and 2 decimals in both layouts; only the converter
                            ' differs (VarToQDBISignedNum here, VarToCOMP3 in the other). Change
                            ' both branches together so the layouts keep the same digit count and
                            ' scale.
                            .DatHoursAbsent_1 = VarToQDBISignedNum(DatHoursAbsent(0), 5, 2).ToCharArray
                            ' Unlike DatArNo, the hours entries get no Nothing test in this code.
                            ' Each element goes straight to VarToQDBISignedNum, so how an unset
                            ' entry is written depends on that converter.
                            .DatHoursAbsent_2 = VarToQDBISignedNum(DatHoursAbsent(1), 5, 2).ToCharArray
                            .DatHoursAbsent_3 = VarToQDBISignedNum(DatHoursAbsent(2), 5, 2).ToCharArray
                            .DatHoursAbsent_4 = VarToQDBISignedNum(DatHoursAbsent(3), 5, 2).ToCharArray
                            .DatHoursAbsent_5 = VarToQDBISignedNum(DatHoursAbsent(4), 5, 2).ToCharArray
                            ' DatHoursAbsent(5) goes to _6, the same index-plus-one mapping used
                            ' for DatArNo.
                            .DatHoursAbsent_6 = VarToQDBISignedNum(DatHoursAbsent(5), 5, 2).ToCharArray
                            .DatHoursAbsent_7 = VarToQDBISignedNum(DatHoursAbsent(6), 5, 2).ToCharArray
                            .DatHoursAbsent_8 = VarToQDBISignedNum(DatHoursAbsent(7), 5, 2).ToCharArray
                            .DatHoursAbsent_9 = VarToQDBISignedNum(DatHoursAbsent(8), 5, 2).ToCharArray
                            .DatHoursAbsent_10 = VarToQDBISignedNum(DatHoursAbsent(9), 5, 2).ToCharArray
                            .DatHoursAbsent_11 = VarToQDBISignedNum(DatHoursAbsent(10), 5, 2).ToCharArray
                            .DatHoursAbsent_12 = VarToQDBISignedNum(DatHoursAbsent(11), 5, 2).ToCharArray
                            ' All 25 hours slots use the same 5 and 2 arguments. Changing them for
                            ' one slot only would give the slots of one record different widths or
                            ' scales.
                            .DatHoursAbsent_13 = VarToQDBISignedNum(DatHoursAbsent(12), 5, 2).ToCharArray
                            .DatHoursAbsent_14 = VarToQDBISignedNum(DatHoursAbsent(13), 5, 2).ToCharArray
                            .DatHoursAbsent_15 = VarToQDBISignedNum(DatHoursAbsent(14), 5, 2).ToCharArray
                            .DatHoursAbsent_16 = VarToQDBISignedNum(DatHoursAbsent(15), 5, 2).ToCharArray
                            .DatHoursAbsent_17 = VarToQDBISignedNum(DatHoursAbsent(16), 5, 2).ToCharArray
                            .DatHoursAbsent_18 = VarToQDBISignedNum(DatHoursAbsent(17), 5, 2).ToCharArray
                            .DatHoursAbsent_19 = VarToQDBISignedNum(DatHoursAbsent(18), 5, 2).ToCharArray
                            .DatHoursAbsent_20 = VarToQDBISignedNum(DatHoursAbsent(19), 5, 2).ToCharArray
                            .DatHoursAbsent_21 = VarToQDBISignedNum(DatHoursAbsent(20), 5, 2).ToCharArray
                            .DatHoursAbsent_22 = VarToQDBISignedNum(DatHoursAbsent(21), 5, 2).ToCharArray
                            .DatHoursAbsent_23 = VarToQDBISignedNum(DatHoursAbsent(22), 5, 2).ToCharArray
                            .DatHoursAbsent_24 = VarToQDBISignedNum(DatHoursAbsent(23), 5, 2).ToCharArray
                            ' Index 24 is the last hours entry read, which matches the DatArNo
                            ' range, so DatHoursAbsent also needs at least 25 entries.
                            .DatHoursAbsent_25 = VarToQDBISignedNum(DatHoursAbsent(24), 5, 2).ToCharArray
                            ' Dates go through VBDateToHPUnsignedNum here and VBDateToCOMP in the
                            ' other layout. No width is passed, so the field size is set inside
                            ' each converter.
                            .DatDateAbsent_1 = VBDateToHPUnsignedNum(DatDateAbsent(0)).ToCharArray
                            ' Date entries also get no Nothing test here. Each DatDateAbsent
                            ' element goes to VBDateToHPUnsignedNum as it is, so a default or
                            ' unset value is written however that converter treats it.
                            .DatDateAbsent_2 = VBDateToHPUnsignedNum(DatDateAbsent(1)).ToCharArray
                            .DatDateAbsent_3 = VBDateToHPUnsignedNum(DatDateAbsent(2)).ToCharArray
                            .DatDateAbsent_4 = VBDateToHPUnsignedNum(DatDateAbsent(3)).ToCharArray
                            .DatDateAbsent_5 = VBDateToHPUnsignedNum(DatDateAbsent(4)).ToCharArray
                            .DatDateAbsent_6 = VBDateToHPUnsignedNum(DatDateAbsent(5)).ToCharArray
                            .DatDateAbsent_7 = VBDateToHPUnsignedNum(DatDateAbsent(6)).ToCharArray
                            .DatDateAbsent_8 = VBDateToHPUnsignedNum(DatDateAbsent(7)).ToCharArray
                            .DatDateAbsent_9 = VBDateToHPUnsignedNum(DatDateAbsent(8)).ToCharArray
                            .DatDateAbsent_10 = VBDateToHPUnsignedNum(DatDateAbsent(9)).ToCharArray
                            .DatDateAbsent_11 = VBDateToHPUnsignedNum(DatDateAbsent(10)).ToCharArray
                            .DatDateAbsent_12 = VBDateToHPUnsignedNum(DatDateAbsent(11)).ToCharArray
                            ' DatDateAbsent(11) feeds _12, keeping the index-plus-one mapping used
                            ' for the other two arrays.
                            .DatDateAbsent_13 = VBDateToHPUnsignedNum(DatDateAbsent(12)).ToCharArray
                            .DatDateAbsent_14 = VBDateToHPUnsignedNum(DatDateAbsent(13)).ToCharArray
                            .DatDateAbsent_15 = VBDateToHPUnsignedNum(DatDateAbsent(14)).ToCharArray
                            .DatDateAbsent_16 = VBDateToHPUnsignedNum(DatDateAbsent(15)).ToCharArray
                            .DatDateAbsent_17 = VBDateToHPUnsignedNum(DatDateAbsent(16)).ToCharArray
                            .DatDateAbsent_18 = VBDateToHPUnsignedNum(DatDateAbsent(17)).ToCharArray
                            .DatDateAbsent_19 = VBDateToHPUnsignedNum(DatDateAbsent(18)).ToCharArray
                            .DatDateAbsent_20 = VBDateToHPUnsignedNum(DatDateAbsent(19)).ToCharArray
                            .DatDateAbsent_21 = VBDateToHPUnsignedNum(DatDateAbsent(20)).ToCharArray
                            .DatDateAbsent_22 = VBDateToHPUnsignedNum(DatDateAbsent(21)).ToCharArray
                            .DatDateAbsent_23 = VBDateToHPUnsignedNum(DatDateAbsent(22)).ToCharArray
                            .DatDateAbsent_24 = VBDateToHPUnsignedNum(DatDateAbsent(23)).ToCharArray
                            ' Index 24 is the last date entry read. DatArNo, DatHoursAbsent and
                            ' DatDateAbsent must all reach that index for this branch to return a
                            ' record.
                            .DatDateAbsent_25 = VBDateToHPUnsignedNum(DatDateAbsent(24)).ToCharArray
                            ' DatNoAbsence and Filler are the only width-1 text fields in this
                            ' branch. Each becomes one space when Nothing and is otherwise padded
                            ' to one character.
                            If DatNoAbsence Is Nothing Then
                                ' DatNoAbsence is a single character. A longer value passes
                                ' PadRight(1) unchanged and goes to VBStrToHPStr whole.
                                .DatNoAbsence = VBStrToHPStr(Space(1), 1).ToCharArray
                            Else
                                .DatNoAbsence = VBStrToHPStr(DatNoAbsence.PadRight(1), 1).ToCharArray
                            End If
                            If Filler Is Nothing Then
                                ' Filler is written from the Filler member, not forced to a blank,
                                ' so any value set on it reaches the record.
                                .Filler = VBStrToHPStr(Space(1), 1).ToCharArray
                            Else
                                .Filler = VBStrToHPStr(Filler.PadRight(1), 1).ToCharArray
                            End If
                            ' DatPostedDate uses the same converter as the 25 absence dates, so
                            ' every date in this layout goes through VBDateToHPUnsignedNum.
                            .DatPostedDate = VBDateToHPUnsignedNum(DatPostedDate).ToCharArray
                            ' DatAuditDate is converted like DatPostedDate. Neither has a Nothing
                            ' arm, unlike the text fields around them.
                            .DatAuditDate = VBDateToHPUnsignedNum(DatAuditDate).ToCharArray
                            ' DatAuditTime is written as 8 digits with no decimals in both
                            ' layouts.
                            .DatAuditTime = VarToHPUnsignedNum(DatAuditTime, 8, 0).ToCharArray
                            ' The audit id is 8 characters here but only 4 in the other layout.
                            If DatAuditId Is Nothing Then
                                ' A missing id becomes eight spaces.
                                .DatAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                            Else
                                ' An id shorter than 8 characters is right-padded, so "AB12"
                                ' reaches VBStrToHPStr as "AB12    " (eight characters).
                                .DatAuditId = VBStrToHPStr(DatAuditId.PadRight(8), 8).ToCharArray
                            End If
                            ' Returns the text the sQDBIInt layout builds from the fields assigned
                            ' above.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox blocks until someone dismisses it. In a run with nobody at the
                        ' screen, the call waits here before the rethrow.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception carries the first error's message and stack trace only
                        ' as text. The original exception is not attached as InnerException, so
                        ' callers cannot catch by the first error's type or inspect its
                        ' properties.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for every code other than QDBI. This layout adds fields the QDBI branch
                ' never writes: DatSsn0, DatDiSsn2, DatSsn02, DatSsn2, DatDiSsn3 and DatRefYear3.
                ' Setting them on the structure has no effect on a QDBI record.
                Case Else
                    ' This branch mirrors the QDBI branch's shape with its own Try. Its handler
                    ' builds the same message text as the QDBI handler, so the text alone does not
                    ' say which layout was being built when the error occurred.
                    Try
                        ' Only sHPInt is written in this branch and sQDBIInt is not touched.
                        ' Likewise the QDBI branch never writes sHPInt.
                        With sHPInt
                            If DatDiSsn Is Nothing Then
                                ' Two characters here, with spaces from PadRight rather than the
                                ' "0" passed to InflateString in the QDBI branch.
                                .DatDiSsn = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' A value of "5" is passed as "5 ". A three-character value sized
                                ' for the QDBI layout passes PadRight(2) unchanged and is left to
                                ' VBStrToHPStr.
                                .DatDiSsn = VBStrToHPStr(DatDiSsn.PadRight(2), 2).ToCharArray
                            End If
                            ' DatSsn0 and DatSsn02 are single-digit fields (width 1, 0 decimals).
                            .DatSsn0 = VarToHPUnsignedNum(DatSsn0, 1, 0).ToCharArray
                            ' DatSsn, DatSsn2 and DatFormNo still go through VarToHPUnsignedNum as
                            ' in the QDBI branch. Hours, dates and the audit time in this branch
                            ' use the COMP converters instead.
                            .DatSsn = VarToHPUnsignedNum(DatSsn, 9, 0).ToCharArray
                            ' DatDiSsn2, DatSsn02 and DatSsn2 follow the DatDiSsn, DatSsn0 and
                            ' DatSsn pattern with the same widths of 2, 1 and 9. The first two use
                            ' the same converter as their counterparts, while DatSsn2 uses the
                            ' same converter and arguments as DatSsn.
                            If DatDiSsn2 Is Nothing Then
                                .DatDiSsn2 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatDiSsn2 = VBStrToHPStr(DatDiSsn2.PadRight(2), 2).ToCharArray
                            End If
                            .DatSsn02 = VarToHPUnsignedNum(DatSsn02, 1, 0).ToCharArray
                            ' DatSsn2 gets the same 9 and 0 arguments as DatSsn, so both values
                            ' are written at the same width and with no decimals.
                            .DatSsn2 = VarToHPUnsignedNum(DatSsn2, 9, 0).ToCharArray
                            If DatRefYear Is Nothing Then
                                ' DatRefYear is padded only to 2 here. A 4-character year, as the
                                ' QDBI branch expects, reaches VBStrToHPStr at full length.
                                .DatRefYear = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatRefYear = VBStrToHPStr(DatRefYear.PadRight(2), 2).ToCharArray
                            End If
                            ' DatNo, DatSite, DatFormNo, DatFormSeqNo and DatPppSeqNo get the same
                            ' converter calls and arguments as in the QDBI branch. For these
                            ' fields, only where the layout places them differs between the two
                            ' records.
                            If DatNo Is Nothing Then
                                .DatNo = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                .DatNo = VBStrToHPStr(DatNo.PadRight(4), 4).ToCharArray
                            End If
                            If DatSite Is Nothing Then
                                .DatSite = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                .DatSite = VBStrToHPStr(DatSite.PadRight(4), 4).ToCharArray
                            End If
                            ' DatDiSsn3 and DatRefYear3 are 2-character text fields written only
                            ' in this layout. Like the other text fields, each becomes two spaces
                            ' when Nothing.
                            If DatDiSsn3 Is Nothing Then
                                .DatDiSsn3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatDiSsn3 = VBStrToHPStr(DatDiSsn3.PadRight(2), 2).ToCharArray
                            End If
                            If DatRefYear3 Is Nothing Then
                                .DatRefYear3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' A one-character value such as "7" is passed as "7 ".
                                .DatRefYear3 = VBStrToHPStr(DatRefYear3.PadRight(2), 2).ToCharArray
                            End If
                            ' DatFormNo is 6 digits with no decimals in both layouts.
                            .DatFormNo = VarToHPUnsignedNum(DatFormNo, 6, 0).ToCharArray
                            If DatFormSeqNo Is Nothing Then
                                .DatFormSeqNo = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                .DatFormSeqNo = VBStrToHPStr(DatFormSeqNo.PadRight(4), 4).ToCharArray
                            End If
                            If DatPppSeqNo Is Nothing Then
                                .DatPppSeqNo = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatPppSeqNo = VBStrToHPStr(DatPppSeqNo.PadRight(2), 2).ToCharArray
                            End If
                            ' Same 25-entry rule as in the QDBI branch: indexes 0 to 24 map to
                            ' slots _1 to _25.
                            If DatArNo(0) Is Nothing Then
                                ' This DatArNo block has the same arguments and padding as the
                                ' QDBI branch's block. Change the two blocks together so both
                                ' layouts write the codes the same way.
                                .DatArNo_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_1 = VBStrToHPStr(DatArNo(0).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(1) Is Nothing Then
                                .DatArNo_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_2 = VBStrToHPStr(DatArNo(1).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(2) Is Nothing Then
                                .DatArNo_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_3 = VBStrToHPStr(DatArNo(2).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(3) Is Nothing Then
                                .DatArNo_4 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_4 = VBStrToHPStr(DatArNo(3).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(4) Is Nothing Then
                                .DatArNo_5 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_5 = VBStrToHPStr(DatArNo(4).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(5) Is Nothing Then
                                .DatArNo_6 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_6 = VBStrToHPStr(DatArNo(5).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(6) Is Nothing Then
                                .DatArNo_7 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_7 = VBStrToHPStr(DatArNo(6).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(7) Is Nothing Then
                                .DatArNo_8 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_8 = VBStrToHPStr(DatArNo(7).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(8) Is Nothing Then
                                .DatArNo_9 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_9 = VBStrToHPStr(DatArNo(8).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(9) Is Nothing Then
                                .DatArNo_10 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' DatArNo(9) feeds _10, the same index-plus-one rule as in the
                                ' QDBI branch.
                                .DatArNo_10 = VBStrToHPStr(DatArNo(9).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(10) Is Nothing Then
                                .DatArNo_11 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_11 = VBStrToHPStr(DatArNo(10).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(11) Is Nothing Then
                                .DatArNo_12 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_12 = VBStrToHPStr(DatArNo(11).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(12) Is Nothing Then
                                .DatArNo_13 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_13 = VBStrToHPStr(DatArNo(12).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(13) Is Nothing Then
                                .DatArNo_14 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_14 = VBStrToHPStr(DatArNo(13).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(14) Is Nothing Then
                                .DatArNo_15 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_15 = VBStrToHPStr(DatArNo(14).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(15) Is Nothing Then
                                .DatArNo_16 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_16 = VBStrToHPStr(DatArNo(15).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(16) Is Nothing Then
                                .DatArNo_17 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_17 = VBStrToHPStr(DatArNo(16).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(17) Is Nothing Then
                                .DatArNo_18 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_18 = VBStrToHPStr(DatArNo(17).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(18) Is Nothing Then
                                .DatArNo_19 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_19 = VBStrToHPStr(DatArNo(18).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(19) Is Nothing Then
                                .DatArNo_20 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_20 = VBStrToHPStr(DatArNo(19).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(20) Is Nothing Then
                                .DatArNo_21 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_21 = VBStrToHPStr(DatArNo(20).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(21) Is Nothing Then
                                .DatArNo_22 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_22 = VBStrToHPStr(DatArNo(21).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(22) Is Nothing Then
                                .DatArNo_23 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_23 = VBStrToHPStr(DatArNo(22).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(23) Is Nothing Then
                                .DatArNo_24 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                .DatArNo_24 = VBStrToHPStr(DatArNo(23).PadRight(2), 2).ToCharArray
                            End If
                            If DatArNo(24) Is Nothing Then
                                .DatArNo_25 = VBStrToHPStr(Space(2), 2).ToCharArray
                            Else
                                ' Index 24 is the last DatArNo entry read in this branch too, so
                                ' the same 25-entry minimum applies.
                                .DatArNo_25 = VBStrToHPStr(DatArNo(24).PadRight(2), 2).ToCharArray
                            End If
                            ' Same width 5 and 2 decimals as the QDBI branch; only the converter
                            ' differs.
                            .DatHoursAbsent_1 = VarToCOMP3(DatHoursAbsent(0), 5, 2).ToCharArray
                            ' As in the QDBI branch, the hours entries have no Nothing test here.
                            ' Each one goes directly to VarToCOMP3, which decides how an unset
                            ' value is written.
                            .DatHoursAbsent_2 = VarToCOMP3(DatHoursAbsent(1), 5, 2).ToCharArray
                            .DatHoursAbsent_3 = VarToCOMP3(DatHoursAbsent(2), 5, 2).ToCharArray
                            .DatHoursAbsent_4 = VarToCOMP3(DatHoursAbsent(3), 5, 2).ToCharArray
                            .DatHoursAbsent_5 = VarToCOMP3(DatHoursAbsent(4), 5, 2).ToCharArray
                            .DatHoursAbsent_6 = VarToCOMP3(DatHoursAbsent(5), 5, 2).ToCharArray
                            .DatHoursAbsent_7 = VarToCOMP3(DatHoursAbsent(6), 5, 2).ToCharArray
                            .DatHoursAbsent_8 = VarToCOMP3(DatHoursAbsent(7), 5, 2).ToCharArray
                            .DatHoursAbsent_9 = VarToCOMP3(DatHoursAbsent(8), 5, 2).ToCharArray
                            .DatHoursAbsent_10 = VarToCOMP3(DatHoursAbsent(9), 5, 2).ToCharArray
                            .DatHoursAbsent_11 = VarToCOMP3(DatHoursAbsent(10), 5, 2).ToCharArray
                            .DatHoursAbsent_12 = VarToCOMP3(DatHoursAbsent(11), 5, 2).ToCharArray
                            .DatHoursAbsent_13 = VarToCOMP3(DatHoursAbsent(12), 5, 2).ToCharArray
                            .DatHoursAbsent_14 = VarToCOMP3(DatHoursAbsent(13), 5, 2).ToCharArray
                            ' DatHoursAbsent(14) goes to _15.
                            .DatHoursAbsent_15 = VarToCOMP3(DatHoursAbsent(14), 5, 2).ToCharArray
                            .DatHoursAbsent_16 = VarToCOMP3(DatHoursAbsent(15), 5, 2).ToCharArray
                            .DatHoursAbsent_17 = VarToCOMP3(DatHoursAbsent(16), 5, 2).ToCharArray
                            .DatHoursAbsent_18 = VarToCOMP3(DatHoursAbsent(17), 5, 2).ToCharArray
                            .DatHoursAbsent_19 = VarToCOMP3(DatHoursAbsent(18), 5, 2).ToCharArray
                            .DatHoursAbsent_20 = VarToCOMP3(DatHoursAbsent(19), 5, 2).ToCharArray
                            .DatHoursAbsent_21 = VarToCOMP3(DatHoursAbsent(20), 5, 2).ToCharArray
                            .DatHoursAbsent_22 = VarToCOMP3(DatHoursAbsent(21), 5, 2).ToCharArray
                            .DatHoursAbsent_23 = VarToCOMP3(DatHoursAbsent(22), 5, 2).ToCharArray
                            .DatHoursAbsent_24 = VarToCOMP3(DatHoursAbsent(23), 5, 2).ToCharArray
                            ' Index 24 is the last hours entry read in this layout, so
                            ' DatHoursAbsent needs 25 entries here as well.
                            .DatHoursAbsent_25 = VarToCOMP3(DatHoursAbsent(24), 5, 2).ToCharArray
                            ' VBDateToCOMP takes no width, so the date field size comes from the
                            ' converter, as in the QDBI branch.
                            .DatDateAbsent_1 = VBDateToCOMP(DatDateAbsent(0)).ToCharArray
                            ' The absence dates here and the posted and audit dates below all use
                            ' VBDateToCOMP, so every date in this layout shares one converter.
                            .DatDateAbsent_2 = VBDateToCOMP(DatDateAbsent(1)).ToCharArray
                            .DatDateAbsent_3 = VBDateToCOMP(DatDateAbsent(2)).ToCharArray
                            .DatDateAbsent_4 = VBDateToCOMP(DatDateAbsent(3)).ToCharArray
                            .DatDateAbsent_5 = VBDateToCOMP(DatDateAbsent(4)).ToCharArray
                            .DatDateAbsent_6 = VBDateToCOMP(DatDateAbsent(5)).ToCharArray
                            .DatDateAbsent_7 = VBDateToCOMP(DatDateAbsent(6)).ToCharArray
                            .DatDateAbsent_8 = VBDateToCOMP(DatDateAbsent(7)).ToCharArray
                            .DatDateAbsent_9 = VBDateToCOMP(DatDateAbsent(8)).ToCharArray
                            .DatDateAbsent_10 = VBDateToCOMP(DatDateAbsent(9)).ToCharArray
                            .DatDateAbsent_11 = VBDateToCOMP(DatDateAbsent(10)).ToCharArray
                            .DatDateAbsent_12 = VBDateToCOMP(DatDateAbsent(11)).ToCharArray
                            ' DatDateAbsent(12) goes to _13.
                            .DatDateAbsent_13 = VBDateToCOMP(DatDateAbsent(12)).ToCharArray
                            .DatDateAbsent_14 = VBDateToCOMP(DatDateAbsent(13)).ToCharArray
                            .DatDateAbsent_15 = VBDateToCOMP(DatDateAbsent(14)).ToCharArray
                            .DatDateAbsent_16 = VBDateToCOMP(DatDateAbsent(15)).ToCharArray
                            .DatDateAbsent_17 = VBDateToCOMP(DatDateAbsent(16)).ToCharArray
                            .DatDateAbsent_18 = VBDateToCOMP(DatDateAbsent(17)).ToCharArray
                            .DatDateAbsent_19 = VBDateToCOMP(DatDateAbsent(18)).ToCharArray
                            .DatDateAbsent_20 = VBDateToCOMP(DatDateAbsent(19)).ToCharArray
                            .DatDateAbsent_21 = VBDateToCOMP(DatDateAbsent(20)).ToCharArray
                            .DatDateAbsent_22 = VBDateToCOMP(DatDateAbsent(21)).ToCharArray
                            .DatDateAbsent_23 = VBDateToCOMP(DatDateAbsent(22)).ToCharArray
                            .DatDateAbsent_24 = VBDateToCOMP(DatDateAbsent(23)).ToCharArray
                            ' Index 24 is the last date entry read. After it, only the six
                            ' trailing fields remain before the record is built.
                            .DatDateAbsent_25 = VBDateToCOMP(DatDateAbsent(24)).ToCharArray
                            ' DatNoAbsence is width 1 in both layouts, and a Nothing value becomes
                            ' a single space.
                            If DatNoAbsence Is Nothing Then
                                .DatNoAbsence = VBStrToHPStr(Space(1), 1).ToCharArray
                            Else
                                .DatNoAbsence = VBStrToHPStr(DatNoAbsence.PadRight(1), 1).ToCharArray
                            End If
                            If Filler Is Nothing Then
                                .Filler = VBStrToHPStr(Space(1), 1).ToCharArray
                            Else
                                .Filler = VBStrToHPStr(Filler.PadRight(1), 1).ToCharArray
                            End If
                            ' DatPostedDate and DatAuditDate have no Nothing arm here either. Each
                            ' goes to VBDateToCOMP as it is.
                            .DatPostedDate = VBDateToCOMP(DatPostedDate).ToCharArray
                            .DatAuditDate = VBDateToCOMP(DatAuditDate).ToCharArray
                            ' Same width 8 and 0 decimals as the QDBI branch, but through
                            ' VarToCOMP rather than VarToHPUnsignedNum.
                            .DatAuditTime = VarToCOMP(DatAuditTime, 8, 0).ToCharArray
                            ' A missing id becomes four spaces here, while the QDBI branch gives
                            ' eight spaces for the same missing id.
                            If DatAuditId Is Nothing Then
                                ' Only 4 characters are reserved here, against 8 in the QDBI
                                ' layout. An id of 5 to 8 characters passes PadRight(4) unchanged
                                ' and is left to VBStrToHPStr.
                                .DatAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                            Else
                                ' A short id is right-padded to four, so "AB" is passed as "AB  ".
                                .DatAuditId = VBStrToHPStr(DatAuditId.PadRight(4), 4).ToCharArray
                            End If
                            ' Returns the text the sHPInt layout builds from the fields assigned
                            ' above.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same handling as the QDBI branch: a blocking message box first, then an
                        ' ApplicationException with the details as text only.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The handler leaves the function with no return value, so the caller gets
                        ' either a complete sHPInt record or this ApplicationException, never a
                        ' partial string. The same text is built once for the box and once for the
                        ' exception, so if either string is edited, keep the two alike.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
