Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.CommonRoutines
Imports Microsoft.VisualBasic
Partial Public Class GLDSYS
    ''' <summary>
    ''' HP3000 Masterfile definition for the TRAVEL_CLAIM_FILE dataset.
    ''' </summary>
    Partial Public Structure TRAVEL_CLAIM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Checks to see which formatting method is needed based on database output and returns data from hold area as formated string
        ''' </summary>
        ''' <param name="DataFormatString">HP or QDBI</param>
        ''' <returns>Record in String Format</returns>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only "QDBI", in any letter case and with surrounding spaces allowed, selects the
            ' QDBI layout. Every other value, including an empty or misspelled one, falls through
            ' to the HP layout rather than failing, so a typo quietly produces the other record
            ' shape.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Holds the finished record text. Its value comes only from the last statement of
                ' the With block, so the Return after the Try is reached only once it has been
                ' set.
                Dim lTmpData As String
                ' Every field conversion and the final AsString call share this Try. A converter
                ' failure, an array that is Nothing or too short, or a failing AsString leaves
                ' through the single Catch, so a partly built record is never returned.
                Try
                    ' The two layouts do not share widths. This branch writes RefDist at 3,
                    ' RefYear at 4, each Acctclass at 50, DescRfu at 20 and AuditId at 8, where
                    ' the HP branch uses 2, 2, 40, 1 and 4. It also writes none of DiNo, YrNo,
                    ' ViDi, ViVe, ViInv or the XDd fields. Keep each width in step with its own
                    ' layout rather than copying it from the other branch.
                    With sQDBIInt
                        ' Every text field follows one pattern. A null value becomes spaces of the
                        ' full column width, so every later field keeps its offset, and PadRight
                        ' fills short values out to that width. PadRight never shortens, so a
                        ' value longer than the column reaches the converter at its full length.
                        If RefDist IsNot Nothing Then
                            ' RefDist alone goes through InflateString with a "0" fill, unlike the
                            ' plain text columns. The HP branch stores it as plain 2-character
                            ' text.
                            .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            ' A missing RefDist still passes through InflateString with the same
                            ' width and "0" fill. The null case thus uses the same conversion as a
                            ' filled value instead of storing raw spaces.
                            .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        ' Both outcomes feed VBStrToQDBIYear, so this column is produced by the
                        ' same converter whether or not a value is present.
                        If RefYear IsNot Nothing Then
                            ' RefYear uses a year-specific converter with its own "XXXX" argument
                            ' and a 4-wide input. The HP branch keeps it as 2 characters of plain
                            ' text, so this field is not interchangeable between layouts.
                            .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX").ToCharArray
                        Else
                            ' Four spaces take the place of a missing value, and whatever the
                            ' converter returns for blanks becomes the column.
                            .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        End If
                        If No IsNot Nothing Then
                            ' No keeps 6 characters in both layouts, so "A12" is sent as "A12"
                            ' followed by three spaces.
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6).ToCharArray
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        ' Dates and numbers go straight to their converters with no null branch.
                        ' In this layout every date, including PaymentDueDate and AuditDate, uses
                        ' the same unsigned-number conversion.
                        .DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt).ToCharArray
                        ' No check precedes the date conversions, so a default value is handed to
                        ' the converter as it is.
                        .DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid).ToCharArray
                        If WrNo IsNot Nothing Then
                            ' WrNo is 8 wide in both layouts, so "W1" is sent as "W1" plus six
                            ' spaces.
                            .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8).ToCharArray
                        Else
                            .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' InvDate uses the same unsigned-number date converter as DateEnt and
                        ' DatePaid.
                        .InvDate = QSSHPNET.VBDateToHPUnsignedNum(InvDate).ToCharArray
                        If InvNo IsNot Nothing Then
                            ' InvNo is 30 wide in both layouts, so "INV-7" is sent as its 5
                            ' characters followed by 25 spaces.
                            .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30).ToCharArray
                        Else
                            .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If VeNo IsNot Nothing Then
                            ' VeNo keeps the same 6-character width in both branches.
                            .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6).ToCharArray
                        Else
                            .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Acctclass1 IsNot Nothing Then
                            ' A 3-character class such as "ABC" becomes "ABC" plus 47 spaces here,
                            ' against 37 spaces in the HP branch.
                            .Acctclass1 = QSSHPNET.VBStrToHPStr(Acctclass1.PadRight(50), 50).ToCharArray
                        Else
                            .Acctclass1 = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                        End If
                        ' Every amount here gets the pair 13 and 2. The same pair goes to
                        ' VarToCOMP3 in the HP branch, so the amount columns keep one shape while
                        ' their encoding differs.
                        .Amount1 = QSSHPNET.VarToQDBISignedNum(Amount1, 13, 2).ToCharArray
                        If Acctclass2 IsNot Nothing Then
                            ' Acctclass2 to Acctclass4 repeat the 50-character width of
                            ' Acctclass1. Each is followed by the amount assigned just after it.
                            .Acctclass2 = QSSHPNET.VBStrToHPStr(Acctclass2.PadRight(50), 50).ToCharArray
                        Else
                            .Acctclass2 = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                        End If
                        ' Amount2 to Amount4 reuse the 13 and 2 pair given to Amount1.
                        .Amount2 = QSSHPNET.VarToQDBISignedNum(Amount2, 13, 2).ToCharArray
                        If Acctclass3 IsNot Nothing Then
                            .Acctclass3 = QSSHPNET.VBStrToHPStr(Acctclass3.PadRight(50), 50).ToCharArray
                        Else
                            .Acctclass3 = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                        End If
                        .Amount3 = QSSHPNET.VarToQDBISignedNum(Amount3, 13, 2).ToCharArray
                        If Acctclass4 IsNot Nothing Then
                            .Acctclass4 = QSSHPNET.VBStrToHPStr(Acctclass4.PadRight(50), 50).ToCharArray
                        Else
                            .Acctclass4 = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                        End If
                        .Amount4 = QSSHPNET.VarToQDBISignedNum(Amount4, 13, 2).ToCharArray
                        ' Batch keeps the pair 4 and 0 in both layouts; only the encoding call
                        ' changes.
                        .Batch = QSSHPNET.VarToHPUnsignedNum(Batch, 4, 0).ToCharArray
                        If Flag IsNot Nothing Then
                            ' PadRight(1) turns an empty string into one space, so "" and Nothing
                            ' both reach the converter as " ".
                            .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1).ToCharArray
                        Else
                            .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Hold IsNot Nothing Then
                            .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1).ToCharArray
                        Else
                            .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If TransSeq IsNot Nothing Then
                            ' TransSeq is left-aligned text, so "7" is sent as "7" with a trailing
                            ' space, not as "07".
                            .TransSeq = QSSHPNET.VBStrToHPStr(TransSeq.PadRight(2), 2).ToCharArray
                        Else
                            .TransSeq = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Only the array elements are checked for null. UFlag, UTrate, UAmount,
                        ' Tc1099, OverrideTrans, Velposted and DiscountFlag must themselves exist
                        ' and hold at least four elements. Otherwise indexing raises an exception
                        ' that ends in the Catch below, and no string is returned.
                        If UFlag(0) IsNot Nothing Then
                            ' Index 0 feeds the field suffixed _1, and so on up to index 3 and _4.
                            ' Elements past index 3 are never read.
                            .UFlag_1 = QSSHPNET.VBStrToHPStr(UFlag(0).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If UFlag(1) IsNot Nothing Then
                            .UFlag_2 = QSSHPNET.VBStrToHPStr(UFlag(1).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If UFlag(2) IsNot Nothing Then
                            .UFlag_3 = QSSHPNET.VBStrToHPStr(UFlag(2).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If UFlag(3) IsNot Nothing Then
                            .UFlag_4 = QSSHPNET.VBStrToHPStr(UFlag(3).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' UTrate takes 2 and 4 here but 1 and 3 in the HP branch, and DiscountPct
                        ' takes 2 and 2 here against 0 and 2 there. These pairs belong to each
                        ' layout and must not be copied across.
                        .UTrate_1 = QSSHPNET.VarToQDBISignedNum(UTrate(0), 2, 4).ToCharArray
                        ' Each UTrate element gets the same 2 and 4 pair, so all four rate columns
                        ' share one shape.
                        .UTrate_2 = QSSHPNET.VarToQDBISignedNum(UTrate(1), 2, 4).ToCharArray
                        .UTrate_3 = QSSHPNET.VarToQDBISignedNum(UTrate(2), 2, 4).ToCharArray
                        .UTrate_4 = QSSHPNET.VarToQDBISignedNum(UTrate(3), 2, 4).ToCharArray
                        ' UAmount elements take the same 13 and 2 pair as Amount1 to Amount4.
                        .UAmount_1 = QSSHPNET.VarToQDBISignedNum(UAmount(0), 13, 2).ToCharArray
                        .UAmount_2 = QSSHPNET.VarToQDBISignedNum(UAmount(1), 13, 2).ToCharArray
                        .UAmount_3 = QSSHPNET.VarToQDBISignedNum(UAmount(2), 13, 2).ToCharArray
                        .UAmount_4 = QSSHPNET.VarToQDBISignedNum(UAmount(3), 13, 2).ToCharArray
                        ' The UOb fields are assigned in the order 41, 21, 42, 22, 43, 23, 44, 24.
                        ' This order does not decide where a field lands in the record. Each
                        ' statement writes a named field, and the structure's declaration order
                        ' sets the byte positions, so reordering these statements leaves the
                        ' record unchanged.
                        If UOb41 IsNot Nothing Then
                            ' Every UOb field is 8 wide in both layouts, so "X" is sent as "X"
                            ' plus seven spaces.
                            .UOb41 = QSSHPNET.VBStrToHPStr(UOb41.PadRight(8), 8).ToCharArray
                        Else
                            .UOb41 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb21 IsNot Nothing Then
                            .UOb21 = QSSHPNET.VBStrToHPStr(UOb21.PadRight(8), 8).ToCharArray
                        Else
                            .UOb21 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb42 IsNot Nothing Then
                            .UOb42 = QSSHPNET.VBStrToHPStr(UOb42.PadRight(8), 8).ToCharArray
                        Else
                            .UOb42 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb22 IsNot Nothing Then
                            .UOb22 = QSSHPNET.VBStrToHPStr(UOb22.PadRight(8), 8).ToCharArray
                        Else
                            .UOb22 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb43 IsNot Nothing Then
                            .UOb43 = QSSHPNET.VBStrToHPStr(UOb43.PadRight(8), 8).ToCharArray
                        Else
                            .UOb43 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb23 IsNot Nothing Then
                            .UOb23 = QSSHPNET.VBStrToHPStr(UOb23.PadRight(8), 8).ToCharArray
                        Else
                            .UOb23 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb44 IsNot Nothing Then
                            .UOb44 = QSSHPNET.VBStrToHPStr(UOb44.PadRight(8), 8).ToCharArray
                        Else
                            .UOb44 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb24 IsNot Nothing Then
                            .UOb24 = QSSHPNET.VBStrToHPStr(UOb24.PadRight(8), 8).ToCharArray
                        Else
                            .UOb24 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Tc1099(0) IsNot Nothing Then
                            ' The four Tc1099 elements map to four single-character columns, and a
                            ' Nothing element becomes one space.
                            .Tc1099_1 = QSSHPNET.VBStrToHPStr(Tc1099(0).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Tc1099(1) IsNot Nothing Then
                            .Tc1099_2 = QSSHPNET.VBStrToHPStr(Tc1099(1).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Tc1099(2) IsNot Nothing Then
                            .Tc1099_3 = QSSHPNET.VBStrToHPStr(Tc1099(2).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Tc1099(3) IsNot Nothing Then
                            .Tc1099_4 = QSSHPNET.VBStrToHPStr(Tc1099(3).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        .DiscountPct = QSSHPNET.VarToQDBISignedNum(DiscountPct, 2, 2).ToCharArray
                        If OverrideTrans(0) IsNot Nothing Then
                            ' Follows the same one-character, four-element pattern as UFlag and
                            ' Tc1099, so OverrideTrans needs at least four elements.
                            .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(OverrideTrans(0).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If OverrideTrans(1) IsNot Nothing Then
                            .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(OverrideTrans(1).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If OverrideTrans(2) IsNot Nothing Then
                            .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(OverrideTrans(2).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If OverrideTrans(3) IsNot Nothing Then
                            .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(OverrideTrans(3).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(0) IsNot Nothing Then
                            ' Velposted follows the same rule, giving four one-character columns
                            ' from indexes 0 to 3.
                            .Velposted_1 = QSSHPNET.VBStrToHPStr(Velposted(0).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(1) IsNot Nothing Then
                            .Velposted_2 = QSSHPNET.VBStrToHPStr(Velposted(1).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(2) IsNot Nothing Then
                            .Velposted_3 = QSSHPNET.VBStrToHPStr(Velposted(2).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(3) IsNot Nothing Then
                            .Velposted_4 = QSSHPNET.VBStrToHPStr(Velposted(3).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(0) IsNot Nothing Then
                            ' DiscountFlag is the last of the four-element flag groups. It is
                            ' separate from the numeric DiscountPct converted above.
                            .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(DiscountFlag(0).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(1) IsNot Nothing Then
                            .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(DiscountFlag(1).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(2) IsNot Nothing Then
                            .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(DiscountFlag(2).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(3) IsNot Nothing Then
                            .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(DiscountFlag(3).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If VeAddrNo IsNot Nothing Then
                            ' VeAddrNo is 2 wide in both layouts, so "1" is sent as "1" with one
                            ' trailing space.
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2).ToCharArray
                        Else
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate).ToCharArray
                        ' DescRfu is 20 wide in this layout but a single character in the HP
                        ' branch.
                        If DescRfu IsNot Nothing Then
                            ' A 3-character value such as "abc" gains 17 spaces here before
                            ' conversion.
                            .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(20), 20).ToCharArray
                        Else
                            .DescRfu = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                        End If
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate).ToCharArray
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' AuditTime keeps 8 and 0 in both layouts, while the HP-only XDdAuditTime
                        ' uses 6 and 0.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
                        ' This must stay last in the block, so the string reflects every
                        ' assignment above it.
                        lTmpData = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    'Returned exception if it occurs.  Use to trace in debugger
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    ' The message box blocks until the user dismisses it, so the caller sees the
                    ' failure only after that. The new ApplicationException carries the original
                    ' message and stack trace as text, not as an InnerException, so callers cannot
                    ' inspect the original exception type.
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' This line is reached only when the Try completed. Any failure leaves through the
                ' Throw above.
                Return lTmpData
            Else
                ' Separate local for the HP branch. As in the QDBI branch, only the final AsString
                ' call sets it.
                Dim lTmpData As String
                ' One Catch covers every field of this layout, as in the QDBI branch.
                Try
                    ' The HP layout covers the same fields plus DiNo, YrNo, ViDi, ViVe, ViInv and
                    ' the XDd group. Numbers use VarToCOMP and VarToCOMP3 in place of the QDBI
                    ' converters, and widths differ as listed at the QDBI branch.
                    With sHPInt
                        ' RefDist is plain text here, so "5" is sent as "5" with one trailing
                        ' space rather than being filled with zeros.
                        If RefDist IsNot Nothing Then
                            .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2).ToCharArray
                        Else
                            .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' RefYear goes through the ordinary string converter in this layout,
                        ' padded to 2 characters.
                        If RefYear IsNot Nothing Then
                            .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2).ToCharArray
                        Else
                            .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If No IsNot Nothing Then
                            ' No keeps 6 characters, as in the QDBI branch.
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6).ToCharArray
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        ' DiNo and YrNo follow No and are each 2 wide, so "3" becomes "3" with a
                        ' trailing space.
                        If DiNo IsNot Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' DateEnt, DatePaid, InvDate and AuditDate use VBDateToCOMP in this
                        ' layout. PaymentDueDate and XDdAuditDate use VBDateToHPUnsignedNum
                        ' instead. Each date must keep the conversion of its own column.
                        .DateEnt = QSSHPNET.VBDateToCOMP(DateEnt).ToCharArray
                        .DatePaid = QSSHPNET.VBDateToCOMP(DatePaid).ToCharArray
                        If WrNo IsNot Nothing Then
                            ' WrNo keeps 8 characters here too.
                            .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8).ToCharArray
                        Else
                            .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .InvDate = QSSHPNET.VBDateToCOMP(InvDate).ToCharArray
                        If InvNo IsNot Nothing Then
                            ' InvNo keeps 30 characters, matching the QDBI branch.
                            .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30).ToCharArray
                        Else
                            .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If VeNo IsNot Nothing Then
                            .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6).ToCharArray
                        Else
                            .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Acctclass1 IsNot Nothing Then
                            ' All four Acctclass columns share the 40-character width in this
                            ' layout, so "ABC" gains 37 spaces.
                            .Acctclass1 = QSSHPNET.VBStrToHPStr(Acctclass1.PadRight(40), 40).ToCharArray
                        Else
                            .Acctclass1 = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        ' Amounts switch to VarToCOMP3 but keep the same 13 and 2 pair used for
                        ' QDBI.
                        .Amount1 = QSSHPNET.VarToCOMP3(Amount1, 13, 2).ToCharArray
                        If Acctclass2 IsNot Nothing Then
                            .Acctclass2 = QSSHPNET.VBStrToHPStr(Acctclass2.PadRight(40), 40).ToCharArray
                        Else
                            .Acctclass2 = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        .Amount2 = QSSHPNET.VarToCOMP3(Amount2, 13, 2).ToCharArray
                        If Acctclass3 IsNot Nothing Then
                            .Acctclass3 = QSSHPNET.VBStrToHPStr(Acctclass3.PadRight(40), 40).ToCharArray
                        Else
                            .Acctclass3 = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        .Amount3 = QSSHPNET.VarToCOMP3(Amount3, 13, 2).ToCharArray
                        If Acctclass4 IsNot Nothing Then
                            .Acctclass4 = QSSHPNET.VBStrToHPStr(Acctclass4.PadRight(40), 40).ToCharArray
                        Else
                            .Acctclass4 = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        .Amount4 = QSSHPNET.VarToCOMP3(Amount4, 13, 2).ToCharArray
                        ' Batch goes through VarToCOMP with 4 and 0, where the QDBI branch uses
                        ' VarToHPUnsignedNum with the same pair.
                        .Batch = QSSHPNET.VarToCOMP(Batch, 4, 0).ToCharArray
                        If Flag IsNot Nothing Then
                            ' One-character flags behave as in the QDBI branch, with "" and
                            ' Nothing both becoming " ".
                            .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1).ToCharArray
                        Else
                            .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Hold IsNot Nothing Then
                            .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1).ToCharArray
                        Else
                            .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If TransSeq IsNot Nothing Then
                            .TransSeq = QSSHPNET.VBStrToHPStr(TransSeq.PadRight(2), 2).ToCharArray
                        Else
                            .TransSeq = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' As in the QDBI branch, UFlag must exist and hold at least four elements,
                        ' or control reaches the Catch below.
                        If UFlag(0) IsNot Nothing Then
                            .UFlag_1 = QSSHPNET.VBStrToHPStr(UFlag(0).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If UFlag(1) IsNot Nothing Then
                            .UFlag_2 = QSSHPNET.VBStrToHPStr(UFlag(1).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If UFlag(2) IsNot Nothing Then
                            .UFlag_3 = QSSHPNET.VBStrToHPStr(UFlag(2).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If UFlag(3) IsNot Nothing Then
                            .UFlag_4 = QSSHPNET.VBStrToHPStr(UFlag(3).PadRight(1), 1).ToCharArray
                        Else
                            .UFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' UTrate takes 1 and 3 here, against 2 and 4 in the QDBI branch.
                        .UTrate_1 = QSSHPNET.VarToCOMP(UTrate(0), 1, 3).ToCharArray
                        .UTrate_2 = QSSHPNET.VarToCOMP(UTrate(1), 1, 3).ToCharArray
                        .UTrate_3 = QSSHPNET.VarToCOMP(UTrate(2), 1, 3).ToCharArray
                        .UTrate_4 = QSSHPNET.VarToCOMP(UTrate(3), 1, 3).ToCharArray
                        ' UAmount uses VarToCOMP3 with the same 13 and 2 pair as Amount1 to
                        ' Amount4.
                        .UAmount_1 = QSSHPNET.VarToCOMP3(UAmount(0), 13, 2).ToCharArray
                        .UAmount_2 = QSSHPNET.VarToCOMP3(UAmount(1), 13, 2).ToCharArray
                        .UAmount_3 = QSSHPNET.VarToCOMP3(UAmount(2), 13, 2).ToCharArray
                        .UAmount_4 = QSSHPNET.VarToCOMP3(UAmount(3), 13, 2).ToCharArray
                        ' The UOb fields use the same interleaved assignment order and 8-character
                        ' width as in the QDBI branch.
                        If UOb41 IsNot Nothing Then
                            .UOb41 = QSSHPNET.VBStrToHPStr(UOb41.PadRight(8), 8).ToCharArray
                        Else
                            .UOb41 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb21 IsNot Nothing Then
                            .UOb21 = QSSHPNET.VBStrToHPStr(UOb21.PadRight(8), 8).ToCharArray
                        Else
                            .UOb21 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb42 IsNot Nothing Then
                            .UOb42 = QSSHPNET.VBStrToHPStr(UOb42.PadRight(8), 8).ToCharArray
                        Else
                            .UOb42 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb22 IsNot Nothing Then
                            .UOb22 = QSSHPNET.VBStrToHPStr(UOb22.PadRight(8), 8).ToCharArray
                        Else
                            .UOb22 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb43 IsNot Nothing Then
                            .UOb43 = QSSHPNET.VBStrToHPStr(UOb43.PadRight(8), 8).ToCharArray
                        Else
                            .UOb43 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb23 IsNot Nothing Then
                            .UOb23 = QSSHPNET.VBStrToHPStr(UOb23.PadRight(8), 8).ToCharArray
                        Else
                            .UOb23 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb44 IsNot Nothing Then
                            .UOb44 = QSSHPNET.VBStrToHPStr(UOb44.PadRight(8), 8).ToCharArray
                        Else
                            .UOb44 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If UOb24 IsNot Nothing Then
                            .UOb24 = QSSHPNET.VBStrToHPStr(UOb24.PadRight(8), 8).ToCharArray
                        Else
                            .UOb24 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Tc1099(0) IsNot Nothing Then
                            ' Tc1099 keeps four one-character columns in this layout as well.
                            .Tc1099_1 = QSSHPNET.VBStrToHPStr(Tc1099(0).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Tc1099(1) IsNot Nothing Then
                            .Tc1099_2 = QSSHPNET.VBStrToHPStr(Tc1099(1).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Tc1099(2) IsNot Nothing Then
                            .Tc1099_3 = QSSHPNET.VBStrToHPStr(Tc1099(2).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Tc1099(3) IsNot Nothing Then
                            .Tc1099_4 = QSSHPNET.VBStrToHPStr(Tc1099(3).PadRight(1), 1).ToCharArray
                        Else
                            .Tc1099_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' DiscountPct takes 0 and 2 here, against 2 and 2 in the QDBI branch.
                        .DiscountPct = QSSHPNET.VarToCOMP(DiscountPct, 0, 2).ToCharArray
                        If OverrideTrans(0) IsNot Nothing Then
                            ' OverrideTrans, Velposted and DiscountFlag keep the same
                            ' four-element, one-character shape here as in the QDBI branch.
                            .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(OverrideTrans(0).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If OverrideTrans(1) IsNot Nothing Then
                            .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(OverrideTrans(1).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If OverrideTrans(2) IsNot Nothing Then
                            .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(OverrideTrans(2).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If OverrideTrans(3) IsNot Nothing Then
                            .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(OverrideTrans(3).PadRight(1), 1).ToCharArray
                        Else
                            .OverrideTrans_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(0) IsNot Nothing Then
                            .Velposted_1 = QSSHPNET.VBStrToHPStr(Velposted(0).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(1) IsNot Nothing Then
                            .Velposted_2 = QSSHPNET.VBStrToHPStr(Velposted(1).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(2) IsNot Nothing Then
                            .Velposted_3 = QSSHPNET.VBStrToHPStr(Velposted(2).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Velposted(3) IsNot Nothing Then
                            .Velposted_4 = QSSHPNET.VBStrToHPStr(Velposted(3).PadRight(1), 1).ToCharArray
                        Else
                            .Velposted_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(0) IsNot Nothing Then
                            .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(DiscountFlag(0).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(1) IsNot Nothing Then
                            .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(DiscountFlag(1).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(2) IsNot Nothing Then
                            .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(DiscountFlag(2).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If DiscountFlag(3) IsNot Nothing Then
                            .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(DiscountFlag(3).PadRight(1), 1).ToCharArray
                        Else
                            .DiscountFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' ViDi, ViVe and ViInv exist only in this layout. ViInv is 30 wide, the
                        ' same as InvNo.
                        If ViDi IsNot Nothing Then
                            ' ViDi is 2 wide and ViVe is 6 wide, the same widths as DiNo and VeNo.
                            .ViDi = QSSHPNET.VBStrToHPStr(ViDi.PadRight(2), 2).ToCharArray
                        Else
                            .ViDi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If ViVe IsNot Nothing Then
                            .ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6).ToCharArray
                        Else
                            .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If ViInv IsNot Nothing Then
                            .ViInv = QSSHPNET.VBStrToHPStr(ViInv.PadRight(30), 30).ToCharArray
                        Else
                            .ViInv = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If VeAddrNo IsNot Nothing Then
                            ' VeAddrNo keeps 2 characters, as in the QDBI branch.
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2).ToCharArray
                        Else
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' PaymentDueDate uses the unsigned-number conversion, unlike the dates
                        ' around it that go through VBDateToCOMP.
                        .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate).ToCharArray
                        ' The XDd fields are written only in this layout. XDdAuditId is 4 wide,
                        ' matching AuditId in this branch.
                        If XDdStatus IsNot Nothing Then
                            ' XDdStatus is one character, so "" and Nothing both go in as " ".
                            .XDdStatus = QSSHPNET.VBStrToHPStr(XDdStatus.PadRight(1), 1).ToCharArray
                        Else
                            .XDdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If XDdAuditId IsNot Nothing Then
                            ' A short value such as "AB" is sent as "AB" followed by two spaces.
                            .XDdAuditId = QSSHPNET.VBStrToHPStr(XDdAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .XDdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' XDdAuditDate gets the unsigned-number date conversion.
                        .XDdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(XDdAuditDate).ToCharArray
                        ' XDdAuditTime takes 6 and 0, two fewer than the 8 of AuditTime.
                        .XDdAuditTime = QSSHPNET.VarToHPUnsignedNum(XDdAuditTime, 6, 0).ToCharArray
                        If DescRfu IsNot Nothing Then
                            ' DescRfu is a single character here. Longer text still passes at full
                            ' length, because PadRight only lengthens.
                            .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(1), 1).ToCharArray
                        Else
                            .DescRfu = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' AuditDate returns to VBDateToCOMP, while XDdAuditDate just above uses
                        ' the unsigned-number conversion.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate).ToCharArray
                        If AuditId IsNot Nothing Then
                            ' AuditId is 4 wide here, so "AB" gains two spaces, while the QDBI
                            ' branch pads the same value to 8.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' AuditTime keeps 8 and 0 but goes through VarToCOMP here, where the QDBI
                        ' branch uses VarToHPUnsignedNum.
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0).ToCharArray
                        ' With targets sHPInt itself, so the assignments above change it in place
                        ' and this call reads all of them. It must therefore stay after the last
                        ' field is written.
                        lTmpData = sHPInt.AsString
                    End With
                Catch ex As Exception
                    'Returned exception if it occurs.  Use to trace in debugger
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    ' This applies the same handling as the QDBI branch: the user is shown the
                    ' error first, then it is raised again with the original details only as text.
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' As in the QDBI branch, this line is reached only when every conversion above
                ' succeeded.
                Return lTmpData
            End If
        End Function
    End Structure
End Class
