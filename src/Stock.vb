' Turns one STOCK record into a fixed-width record string in one of two layouts, chosen by the
' format name passed to AsString. "QDBI" fills the sQDBIInt buffer; any other name fills the
' sHPInt buffer. Each value is normalised before it is copied into the buffer: text is padded,
' with Nothing replaced by spaces; numbers go through signed, COMP or COMP3 converters with the
' sizes shown; dates go through their own converters. The buffer's own AsString then produces the
' result. On any failure a message box is shown and an ApplicationException is thrown, so a call
' either returns a full record or raises.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class STRSYS

    Partial Public Structure STOCK
        Implements IMasterfileRetriever
        '-------------------------------------------------------------------------------------------------
        'PUBLIC FUNCTIONS
        '-------------------------------------------------------------------------------------------------

        '-------------------------
        'Current Version (QDBI)
        '-------------------------
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed, so "qdbi" and " QDBI " both pick the
            ' QDBI layout. Every other value, including an empty string or a misspelling, falls
            ' through to the default layout rather than raising an error.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' All of the QDBI conversions sit inside one Try. An exception from any
                    ' helper, or from indexing the arrays below, stops the copy and goes to the
                    ' Catch. The partly filled buffer is then never returned.
                    Try
                        ' Every field of the QDBI buffer is assigned on each call. Values left
                        ' from an earlier call are therefore overwritten and never leak into the
                        ' new record.
                        With sQDBIInt
                            ' In QDBI the district key is three characters wide and goes through
                            ' InflateString rather than VBStrToHPStr. The default layout keeps it
                            ' at two characters. PadRight only lengthens, so "7" becomes "7  ",
                            ' while a longer value is passed on whole.
                            If DiNo Is Nothing = False Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                            ' The two tests on each field are complements, so exactly one
                            ' assignment runs. A Nothing property becomes blanks of the field's
                            ' width instead of raising a NullReferenceException on PadRight.
                            If DiNo Is Nothing = True Then .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' Text fields follow one pattern: pad on the right with spaces to the
                            ' layout width, then convert at that width. For example, a warehouse
                            ' of "5" becomes "5 " before VBStrToHPStr(…, 2).
                            If WhNo Is Nothing = False Then .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2)
                            If WhNo Is Nothing = True Then .WhNo = VBStrToHPStr(Space(2), 2)
                            ' The year is four characters wide in QDBI, converted by
                            ' VBStrToQDBIYear with the "XXXX" argument as shown. The default
                            ' layout stores YrNo as a plain two-character string.
                            If YrNo Is Nothing = False Then .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                            If YrNo Is Nothing = True Then .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            If No Is Nothing = False Then .No = VBStrToHPStr(No.PadRight(3), 6)
                            If No Is Nothing = True Then .No = VBStrToHPStr(Space(3), 6)
                            If ScNo Is Nothing = False Then .ScNo = VBStrToHPStr(ScNo.PadRight(2), 2)
                            If ScNo Is Nothing = True Then .ScNo = VBStrToHPStr(Space(2), 2)
                            ' WlNo and the ten additional numbers below are all eight characters
                            ' wide in both layouts.
                            If WlNo Is Nothing = False Then .WlNo = VBStrToHPStr(WlNo.PadRight(8), 8)
                            If WlNo Is Nothing = True Then .WlNo = VBStrToHPStr(Space(8), 8)
                            ' AddWlNo is read by index 0 through 9 into AddWlNo_1 through
                            ' AddWlNo_10. The array must exist and hold at least ten elements. A
                            ' Nothing array or a shorter one raises here, and the Catch turns that
                            ' into an ApplicationException. Nothing elements are allowed and
                            ' become eight spaces.
                            If AddWlNo(0) Is Nothing = False Then .AddWlNo_1 = VBStrToHPStr(AddWlNo(0).PadRight(8), 8)
                            If AddWlNo(0) Is Nothing = True Then .AddWlNo_1 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(1) Is Nothing = False Then .AddWlNo_2 = VBStrToHPStr(AddWlNo(1).PadRight(8), 8)
                            If AddWlNo(1) Is Nothing = True Then .AddWlNo_2 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(2) Is Nothing = False Then .AddWlNo_3 = VBStrToHPStr(AddWlNo(2).PadRight(8), 8)
                            If AddWlNo(2) Is Nothing = True Then .AddWlNo_3 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(3) Is Nothing = False Then .AddWlNo_4 = VBStrToHPStr(AddWlNo(3).PadRight(8), 8)
                            If AddWlNo(3) Is Nothing = True Then .AddWlNo_4 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(4) Is Nothing = False Then .AddWlNo_5 = VBStrToHPStr(AddWlNo(4).PadRight(8), 8)
                            If AddWlNo(4) Is Nothing = True Then .AddWlNo_5 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(5) Is Nothing = False Then .AddWlNo_6 = VBStrToHPStr(AddWlNo(5).PadRight(8), 8)
                            If AddWlNo(5) Is Nothing = True Then .AddWlNo_6 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(6) Is Nothing = False Then .AddWlNo_7 = VBStrToHPStr(AddWlNo(6).PadRight(8), 8)
                            If AddWlNo(6) Is Nothing = True Then .AddWlNo_7 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(7) Is Nothing = False Then .AddWlNo_8 = VBStrToHPStr(AddWlNo(7).PadRight(8), 8)
                            If AddWlNo(7) Is Nothing = True Then .AddWlNo_8 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(8) Is Nothing = False Then .AddWlNo_9 = VBStrToHPStr(AddWlNo(8).PadRight(8), 8)
                            If AddWlNo(8) Is Nothing = True Then .AddWlNo_9 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(9) Is Nothing = False Then .AddWlNo_10 = VBStrToHPStr(AddWlNo(9).PadRight(8), 8)
                            If AddWlNo(9) Is Nothing = True Then .AddWlNo_10 = VBStrToHPStr(Space(8), 8)
                            ' Desc is padded to 40 characters and DescShort to 24, the same widths
                            ' as the default layout. A 45-character description keeps all 45
                            ' characters after PadRight; only the converter sees the width limit.
                            If Desc Is Nothing = False Then .Desc = VBStrToHPStr(Desc.PadRight(40), 40)
                            If Desc Is Nothing = True Then .Desc = VBStrToHPStr(Space(40), 40)
                            If DescShort Is Nothing = False Then .DescShort = VBStrToHPStr(DescShort.PadRight(24), 24)
                            If DescShort Is Nothing = True Then .DescShort = VBStrToHPStr(Space(24), 24)
                            If UnitIssue Is Nothing = False Then .UnitIssue = VBStrToHPStr(UnitIssue.PadRight(8), 8)
                            If UnitIssue Is Nothing = True Then .UnitIssue = VBStrToHPStr(Space(8), 8)
                            If UnitOrder Is Nothing = False Then .UnitOrder = VBStrToHPStr(UnitOrder.PadRight(8), 8)
                            If UnitOrder Is Nothing = True Then .UnitOrder = VBStrToHPStr(Space(8), 8)
                            ' Numeric fields are not tested for Nothing here; the raw property
                            ' goes straight to VarToQDBISignedNum. Quantity-type fields are passed
                            ' the size pair 9, 2. The default layout gives the same properties
                            ' different size pairs.
                            .RatioUoo = VarToQDBISignedNum(RatioUoo, 9, 2)
                            .RatioUoi = VarToQDBISignedNum(RatioUoi, 9, 2)
                            If CatFlag Is Nothing = False Then .CatFlag = VBStrToHPStr(CatFlag.PadRight(2), 2)
                            If CatFlag Is Nothing = True Then .CatFlag = VBStrToHPStr(Space(2), 2)
                            If Status Is Nothing = False Then .Status = VBStrToHPStr(Status.PadRight(2), 2)
                            If Status Is Nothing = True Then .Status = VBStrToHPStr(Space(2), 2)
                            ' ReOrder through IssuedBissue all use the 9, 2 pair. InitAup is the
                            ' exception in this run and uses 7, 4 like the unit prices further
                            ' down.
                            .ReOrder = VarToQDBISignedNum(ReOrder, 9, 2)
                            .MaxOnhand = VarToQDBISignedNum(MaxOnhand, 9, 2)
                            .LowIssue = VarToQDBISignedNum(LowIssue, 9, 2)
                            .HighIssue = VarToQDBISignedNum(HighIssue, 9, 2)
                            .MaxIssue = VarToQDBISignedNum(MaxIssue, 9, 2)
                            .MaxIbissue = VarToQDBISignedNum(MaxIbissue, 9, 2)
                            .MaxOborder = VarToQDBISignedNum(MaxOborder, 9, 2)
                            .InitInventory = VarToQDBISignedNum(InitInventory, 9, 2)
                            .InitValue = VarToQDBISignedNum(InitValue, 9, 2)
                            ' InitAup shares the 7, 4 pair with AvgUnitPrice, ChgUnitPrice,
                            ' LastOrderPrice and LastRecPrice. Changing one of these sizes without
                            ' the others would make the price fields inconsistent within the
                            ' record.
                            .InitAup = VarToQDBISignedNum(InitAup, 7, 4)
                            .Adjustments = VarToQDBISignedNum(Adjustments, 9, 2)
                            .Credits = VarToQDBISignedNum(Credits, 9, 2)
                            .Orders = VarToQDBISignedNum(Orders, 9, 2)
                            .ReceiptsUoo = VarToQDBISignedNum(ReceiptsUoo, 9, 2)
                            .ReceiptsUoi = VarToQDBISignedNum(ReceiptsUoi, 9, 2)
                            .Damaged = VarToQDBISignedNum(Damaged, 9, 2)
                            .OnOrder = VarToQDBISignedNum(OnOrder, 9, 2)
                            .OnBorder = VarToQDBISignedNum(OnBorder, 9, 2)
                            .Issued = VarToQDBISignedNum(Issued, 9, 2)
                            .IssuedBissue = VarToQDBISignedNum(IssuedBissue, 9, 2)
                            ' The three surcharge flags, RestockFeeInd, CalcCup and ScAcct are
                            ' two-character codes. They are padded and blank-filled the same way
                            ' in both layouts.
                            If AddWhSurcharge Is Nothing = False Then .AddWhSurcharge = VBStrToHPStr(AddWhSurcharge.PadRight(2), 2)
                            If AddWhSurcharge Is Nothing = True Then .AddWhSurcharge = VBStrToHPStr(Space(2), 2)
                            If AddScSurcharge Is Nothing = False Then .AddScSurcharge = VBStrToHPStr(AddScSurcharge.PadRight(2), 2)
                            If AddScSurcharge Is Nothing = True Then .AddScSurcharge = VBStrToHPStr(Space(2), 2)
                            If AddSkSurcharge Is Nothing = False Then .AddSkSurcharge = VBStrToHPStr(AddSkSurcharge.PadRight(2), 2)
                            If AddSkSurcharge Is Nothing = True Then .AddSkSurcharge = VBStrToHPStr(Space(2), 2)
                            ' SurchgPer and RestockFee use the 3, 4 pair, the smallest numeric
                            ' size in the record. The default layout passes the same pair to
                            ' VarToCOMP3.
                            .SurchgPer = VarToQDBISignedNum(SurchgPer, 3, 4)
                            .RestockFee = VarToQDBISignedNum(RestockFee, 3, 4)
                            If RestockFeeInd Is Nothing = False Then .RestockFeeInd = VBStrToHPStr(RestockFeeInd.PadRight(2), 2)
                            If RestockFeeInd Is Nothing = True Then .RestockFeeInd = VBStrToHPStr(Space(2), 2)
                            If CalcCup Is Nothing = False Then .CalcCup = VBStrToHPStr(CalcCup.PadRight(2), 2)
                            If CalcCup Is Nothing = True Then .CalcCup = VBStrToHPStr(Space(2), 2)
                            If ScAcct Is Nothing = False Then .ScAcct = VBStrToHPStr(ScAcct.PadRight(2), 2)
                            If ScAcct Is Nothing = True Then .ScAcct = VBStrToHPStr(Space(2), 2)
                            .AvgUnitPrice = VarToQDBISignedNum(AvgUnitPrice, 7, 4)
                            .ChgUnitPrice = VarToQDBISignedNum(ChgUnitPrice, 7, 4)
                            ' Dates in the QDBI layout go through VBDateToHPUnsignedNum, not a
                            ' QDBI-named helper. Each date field is passed straight through with
                            ' no test for Nothing.
                            .LastOrderDate = VBDateToHPUnsignedNum(LastOrderDate)
                            .LastOrderPrice = VarToQDBISignedNum(LastOrderPrice, 7, 4)
                            .LastRecDate = VBDateToHPUnsignedNum(LastRecDate)
                            .LastRecPrice = VarToQDBISignedNum(LastRecPrice, 7, 4)
                            If LastPoNo Is Nothing = False Then .LastPoNo = VBStrToHPStr(LastPoNo.PadRight(6), 6)
                            If LastPoNo Is Nothing = True Then .LastPoNo = VBStrToHPStr(Space(6), 6)
                            If LastVendor Is Nothing = False Then .LastVendor = VBStrToHPStr(LastVendor.PadRight(6), 6)
                            If LastVendor Is Nothing = True Then .LastVendor = VBStrToHPStr(Space(6), 6)
                            ' EndInventory, EndValue and the encumbrance and cancellation totals
                            ' follow the same 9, 2 rule as the opening quantities above.
                            .EndInventory = VarToQDBISignedNum(EndInventory, 9, 2)
                            .EndValue = VarToQDBISignedNum(EndValue, 9, 2)
                            .EncIssues = VarToQDBISignedNum(EncIssues, 9, 2)
                            .EncBissues = VarToQDBISignedNum(EncBissues, 9, 2)
                            .Cancelled = VarToQDBISignedNum(Cancelled, 9, 2)
                            .DateAdded = VBDateToHPUnsignedNum(DateAdded)
                            .DateChged = VBDateToHPUnsignedNum(DateChged)
                            ' Operator IDs are eight characters wide in QDBI. The default layout
                            ' cuts the padded width to four, so an ID such as "ABCDEFGH" is handed
                            ' to the converter whole in both layouts, but padded to different
                            ' widths.
                            If OprIdAdd Is Nothing = False Then .OprIdAdd = VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                            If OprIdAdd Is Nothing = True Then .OprIdAdd = VBStrToHPStr(Space(8), 8)
                            If OprIdChg Is Nothing = False Then .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(8), 8)
                            If OprIdChg Is Nothing = True Then .OprIdChg = VBStrToHPStr(Space(8), 8)
                            ' TimeStamp is the only value in this layout converted as unsigned,
                            ' with the size pair 8, 0. The default layout passes the same 8, 0 to
                            ' VarToCOMP.
                            .TimeStamp = VarToHPUnsignedNum(TimeStamp, 8, 0)
                            .DateUsed = VBDateToHPUnsignedNum(DateUsed)
                            If OprIdUse Is Nothing = False Then .OprIdUse = VBStrToHPStr(OprIdUse.PadRight(8), 8)
                            If OprIdUse Is Nothing = True Then .OprIdUse = VBStrToHPStr(Space(8), 8)
                            If LastTransType Is Nothing = False Then .LastTransType = VBStrToHPStr(LastTransType.PadRight(2), 2)
                            If LastTransType Is Nothing = True Then .LastTransType = VBStrToHPStr(Space(2), 2)
                            If LastTransNo Is Nothing = False Then .LastTransNo = VBStrToHPStr(LastTransNo.PadRight(6), 6)
                            If LastTransNo Is Nothing = True Then .LastTransNo = VBStrToHPStr(Space(6), 6)
                            ' PriorFyNetIssues is read by index 0 through 4 into fields _1 through
                            ' _5. The array must hold at least five elements, or the indexing
                            ' raises and the Catch reports it.
                            .PriorFyNetIssues_1 = VarToQDBISignedNum(PriorFyNetIssues(0), 9, 2)
                            .PriorFyNetIssues_2 = VarToQDBISignedNum(PriorFyNetIssues(1), 9, 2)
                            .PriorFyNetIssues_3 = VarToQDBISignedNum(PriorFyNetIssues(2), 9, 2)
                            .PriorFyNetIssues_4 = VarToQDBISignedNum(PriorFyNetIssues(3), 9, 2)
                            .PriorFyNetIssues_5 = VarToQDBISignedNum(PriorFyNetIssues(4), 9, 2)
                            ' Return sits inside the With and the Try. It hands back the buffer's
                            ' own serialisation once every field above has been set, and the Catch
                            ' is skipped.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The error text joins the method name, the exception message and the
                        ' stack trace. It is shown in a modal message box first and then thrown.
                        ' The original exception is not attached as InnerException, so callers see
                        ' only its text, inside an ApplicationException.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' Throwing after the message box means the caller still has to handle the
                        ' failure. No partial record string is ever returned.
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                ' The default branch covers every format name other than "QDBI". Its fields carry
                ' offset notes, and it writes several fields that the QDBI branch never sets:
                ' Dist, Whouse, Year, SkDiNo, SkWhNo, SkNo, DistNo and Rfu.
                Case Else
                    '-----------------------------------
                    'Default:
                    '  Version 6 (HP) System: TELTANOR_...
                    '    * RECORD $000001
                    '    * LENGTH 300 BYTES
                    '    * DATA BITS 2400
                    '-----------------------------------
                    Try
                        ' As in the QDBI branch, each field of this buffer is assigned on every
                        ' call. A record built after an earlier call therefore contains only this
                        ' instance's values.
                        With sHPInt
                            ' Here the district key is a plain two-character string; the
                            ' three-character InflateString form is used only in QDBI. Nothing
                            ' becomes two spaces.
                            If DiNo Is Nothing = False Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)            'ALPHA, 2, ZONED 9(02), OFFSET 1, LENGTH 2
                            If DiNo Is Nothing = True Then .DiNo = VBStrToHPStr(Space(2), 2)
                            If WhNo Is Nothing = False Then .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2)            'ALPHA, 2, ZONED 9(02), OFFSET 3, LENGTH 2
                            If WhNo Is Nothing = True Then .WhNo = VBStrToHPStr(Space(2), 2)
                            ' YrNo is kept as two characters in this layout, so a four-character
                            ' year is not padded down. It is handed to VBStrToHPStr whole, with
                            ' width 2.
                            If YrNo Is Nothing = False Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)            'ALPHA, 2, ZONED 9(02), OFFSET 5, LENGTH 2
                            If YrNo Is Nothing = True Then .YrNo = VBStrToHPStr(Space(2), 2)
                            If No Is Nothing = False Then .No = VBStrToHPStr(No.PadRight(6), 6)                'ALPHA, 6, ZONED 9(06), OFFSET 7, LENGTH 6
                            If No Is Nothing = True Then .No = VBStrToHPStr(Space(6), 6)
                            ' Dist, Whouse and Year exist only in this layout. They are separate
                            ' properties from DiNo, WhNo and YrNo, and both sets are written.
                            If Dist Is Nothing = False Then .Dist = VBStrToHPStr(Dist.PadRight(2), 2)           'ALPHA, 2
                            If Dist Is Nothing = True Then .Dist = VBStrToHPStr(Space(2), 2)
                            If Whouse Is Nothing = False Then .Whouse = VBStrToHPStr(Whouse.PadRight(2), 2)     'ALPHA, 2
                            If Whouse Is Nothing = True Then .Whouse = VBStrToHPStr(Space(2), 2)
                            If Year Is Nothing = False Then .Year = VBStrToHPStr(Year.PadRight(2), 2)           'ALPHA, 2
                            If Year Is Nothing = True Then .Year = VBStrToHPStr(Space(2), 2)
                            ' The three Sk fields are assigned after Dist, Whouse and Year. If
                            ' they share storage with those fields, the Sk values are the ones
                            ' left in the buffer. Reordering these lines would change which values
                            ' survive.
                            If SkDiNo Is Nothing = False Then .SkDiNo = VBStrToHPStr(SkDiNo.PadRight(2), 2)     '126list field - occupied by Dist
                            If SkDiNo Is Nothing = True Then .SkDiNo = VBStrToHPStr(Space(2), 2)
                            If SkWhNo Is Nothing = False Then .SkWhNo = VBStrToHPStr(SkWhNo.PadRight(2), 2)     '126list field - occupied by Whouse
                            If SkWhNo Is Nothing = True Then .SkWhNo = VBStrToHPStr(Space(2), 2)
                            ' SkNo is six characters wide, like No, rather than the two characters
                            ' of the Year field it is noted against.
                            If SkNo Is Nothing = False Then .SkNo = VBStrToHPStr(SkNo.PadRight(6), 6)           '126list field - occupied by Year
                            If SkNo Is Nothing = True Then .SkNo = VBStrToHPStr(Space(6), 6)
                            'Cursor fields
                            If DistNo Is Nothing = False Then .DistNo = VBStrToHPStr(DistNo.PadRight(2), 2)     'ALPHA, 2, ZONED 9(02), OFFSET  7, LENGTH 2
                            If DistNo Is Nothing = True Then .DistNo = VBStrToHPStr(Space(2), 2)                'used for SKDINO
                            ' From ScNo through UnitOrder the widths and the null handling match
                            ' the QDBI branch. Only the buffer that receives them differs.
                            If ScNo Is Nothing = False Then .ScNo = VBStrToHPStr(ScNo.PadRight(2), 2)         'ALPHA, 2, ZONED 9(02), OFFSET 9, LENGTH 2
                            If ScNo Is Nothing = True Then .ScNo = VBStrToHPStr(Space(2), 2)
                            If WlNo Is Nothing = False Then .WlNo = VBStrToHPStr(WlNo.PadRight(8), 8)             'ALPHA, 8, ZONED 9(08), OFFSET  11, LENGTH 8
                            If WlNo Is Nothing = True Then .WlNo = VBStrToHPStr(Space(8), 8)
                            ' Same indexing rule as in QDBI: AddWlNo must be a non-null array of
                            ' at least ten elements, and element n goes to AddWlNo_(n+1).
                            If AddWlNo(0) Is Nothing = False Then .AddWlNo_1 = VBStrToHPStr(AddWlNo(0).PadRight(8), 8)       '---ALPHA, 8, ZONED 9(08), OFFSET 19, LENGTH 8
                            If AddWlNo(0) Is Nothing = True Then .AddWlNo_1 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(1) Is Nothing = False Then .AddWlNo_2 = VBStrToHPStr(AddWlNo(1).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 27, LENGTH 8
                            If AddWlNo(1) Is Nothing = True Then .AddWlNo_2 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(2) Is Nothing = False Then .AddWlNo_3 = VBStrToHPStr(AddWlNo(2).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 35, LENGTH 8
                            If AddWlNo(2) Is Nothing = True Then .AddWlNo_3 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(3) Is Nothing = False Then .AddWlNo_4 = VBStrToHPStr(AddWlNo(3).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 43, LENGTH 8
                            If AddWlNo(3) Is Nothing = True Then .AddWlNo_4 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(4) Is Nothing = False Then .AddWlNo_5 = VBStrToHPStr(AddWlNo(4).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 51, LENGTH 8
                            If AddWlNo(4) Is Nothing = True Then .AddWlNo_5 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(5) Is Nothing = False Then .AddWlNo_6 = VBStrToHPStr(AddWlNo(5).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 59, LENGTH 8
                            If AddWlNo(5) Is Nothing = True Then .AddWlNo_6 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(6) Is Nothing = False Then .AddWlNo_7 = VBStrToHPStr(AddWlNo(6).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 67, LENGTH 8
                            If AddWlNo(6) Is Nothing = True Then .AddWlNo_7 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(7) Is Nothing = False Then .AddWlNo_8 = VBStrToHPStr(AddWlNo(7).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 75, LENGTH 8
                            If AddWlNo(7) Is Nothing = True Then .AddWlNo_8 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(8) Is Nothing = False Then .AddWlNo_9 = VBStrToHPStr(AddWlNo(8).PadRight(8), 8)       '  ALPHA, 8, ZONED 9(08), OFFSET 83, LENGTH 8
                            If AddWlNo(8) Is Nothing = True Then .AddWlNo_9 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(9) Is Nothing = False Then .AddWlNo_10 = VBStrToHPStr(AddWlNo(9).PadRight(8), 8)     '  ALPHA, 8, ZONED 9(08), OFFSET 91, LENGTH 8
                            If AddWlNo(9) Is Nothing = True Then .AddWlNo_10 = VBStrToHPStr(Space(8), 8)
                            ' Description widths are the same in both layouts, so a description
                            ' that fits one fits the other.
                            If Desc Is Nothing = False Then .Desc = VBStrToHPStr(Desc.PadRight(40), 40)             'ALPHA, 40, ZONED 9(40), OFFSET  99, LENGTH 40
                            If Desc Is Nothing = True Then .Desc = VBStrToHPStr(Space(40), 40)
                            If DescShort Is Nothing = False Then .DescShort = VBStrToHPStr(DescShort.PadRight(24), 24)      'ALPHA, 24, ZONED 9(24), OFFSET 139, LENGTH 24
                            If DescShort Is Nothing = True Then .DescShort = VBStrToHPStr(Space(24), 24)
                            If UnitIssue Is Nothing = False Then .UnitIssue = VBStrToHPStr(UnitIssue.PadRight(8), 8)      'ALPHA, 8, ZONED 9(08), OFFSET 163, LENGTH 8
                            If UnitIssue Is Nothing = True Then .UnitIssue = VBStrToHPStr(Space(8), 8)
                            If UnitOrder Is Nothing = False Then .UnitOrder = VBStrToHPStr(UnitOrder.PadRight(8), 8)     'ALPHA, 8, ZONED 9(08), OFFSET 171, LENGTH 8
                            If UnitOrder Is Nothing = True Then .UnitOrder = VBStrToHPStr(Space(8), 8)
                            ' The unit ratios go through VarToCOMP with the size pair 6, 0, where
                            ' QDBI passes 9, 2 to the signed converter. The same property can
                            ' therefore be encoded differently in the two records.
                            .RatioUoo = VarToCOMP(RatioUoo, 6, 0)  '179--'COMP, 6, ZONED 9(06), OFFSET 179, LENGTH 6
                            .RatioUoi = VarToCOMP(RatioUoi, 6, 0)  '185--'COMP, 6, ZONED 9(06), OFFSET 185, LENGTH 6
                            If CatFlag Is Nothing = False Then .CatFlag = VBStrToHPStr(CatFlag.PadRight(2), 2)         'ALPHA, 2, ZONED 9(02), OFFSET 191, LENGTH 2
                            If CatFlag Is Nothing = True Then .CatFlag = VBStrToHPStr(Space(2), 2)
                            If Status Is Nothing = False Then .Status = VBStrToHPStr(Status.PadRight(2), 2)            'ALPHA, 2, ZONED 9(02), OFFSET 193, LENGTH 2
                            If Status Is Nothing = True Then .Status = VBStrToHPStr(Space(2), 2)
                            ' Counts in this layout use VarToCOMP with zero as the second size,
                            ' where QDBI passes 2. Money and price fields below switch to
                            ' VarToCOMP3 instead.
                            .ReOrder = VarToCOMP(ReOrder, 9, 0)  '195--'COMP3, 9, ZONED 9(09), OFFSET 195, LENGTH 5
                            .MaxOnhand = VarToCOMP(MaxOnhand, 9, 0)  '200--'COMP3, 9, ZONED 9(09), OFFSET 200, LENGTH 5
                            .LowIssue = VarToCOMP(LowIssue, 9, 0)  '205--'COMP3, 9, ZONED 9(09), OFFSET 205, LENGTH 5
                            .HighIssue = VarToCOMP(HighIssue, 9, 0)  '210--'COMP3, 9, ZONED 9(09), OFFSET 210, LENGTH 5
                            .MaxIssue = VarToCOMP(MaxIssue, 9, 0)  '215--'COMP3, 9, ZONED 9(09), OFFSET 215, LENGTH 5
                            .MaxIbissue = VarToCOMP(MaxIbissue, 9, 0)  '220--'COMP3, 9, ZONED 9(09), OFFSET 220, LENGTH 5
                            .MaxOborder = VarToCOMP(MaxOborder, 9, 0)  '225--'COMP3, 9, ZONED 9(09), OFFSET 225, LENGTH 5
                            .InitInventory = VarToCOMP(InitInventory, 9, 0)  '230--'COMP3, 9, ZONED 9(09), OFFSET 230, LENGTH 5
                            ' InitValue is the first field in this run to use VarToCOMP3, with the
                            ' pair 9, 2. EndValue below uses the same converter and pair, which
                            ' keeps the opening and closing values alike.
                            .InitValue = VarToCOMP3(InitValue, 9, 2)  '235--'COMP3, 9, ZONED 9(09), OFFSET 235, LENGTH 5
                            ' InitAup uses VarToCOMP3 with 7, 4, matching the other unit-price
                            ' fields in this layout, just as it does in QDBI.
                            .InitAup = VarToCOMP3(InitAup, 7, 4)  '249--'COMP3, 7, ZONED 9(07), OFFSET 249, LENGTH XX
                            ' Adjustments through IssuedBissue go back to VarToCOMP with 9, 0, the
                            ' same treatment as ReOrder and the other quantity fields.
                            .Adjustments = VarToCOMP(Adjustments, 9, 0)  '253--'COMP3, 9, ZONED 9(09), OFFSET 253, LENGTH 5
                            .Credits = VarToCOMP(Credits, 9, 0)  '258--'COMP3, 9, ZONED 9(09), OFFSET 258, LENGTH 5
                            .Orders = VarToCOMP(Orders, 9, 0)  '263--'COMP3, 9, ZONED 9(09), OFFSET 263, LENGTH 5
                            .ReceiptsUoo = VarToCOMP(ReceiptsUoo, 9, 0)  '268--'COMP3, 9, ZONED 9(09), OFFSET 268, LENGTH 5
                            .ReceiptsUoi = VarToCOMP(ReceiptsUoi, 9, 0)  '273--'COMP3, 9, ZONED 9(09), OFFSET 273, LENGTH 5
                            .Damaged = VarToCOMP(Damaged, 9, 0)  '278--'COMP3, 9, ZONED 9(09), OFFSET 278, LENGTH 5
                            .OnOrder = VarToCOMP(OnOrder, 9, 0)  '283--'COMP3, 9, ZONED 9(09), OFFSET 283, LENGTH 5
                            .OnBorder = VarToCOMP(OnBorder, 9, 0)  '288--'COMP3, 9, ZONED 9(09), OFFSET 288, LENGTH 5
                            .Issued = VarToCOMP(Issued, 9, 0)  '293--'COMP3, 9, ZONED 9(09), OFFSET 293, LENGTH 5
                            .IssuedBissue = VarToCOMP(IssuedBissue, 9, 0)  '298--'COMP3, 9, ZONED 9(09), OFFSET 298, LENGTH 5
                            ' The surcharge codes are two-character text, padded and blank-filled
                            ' exactly as in QDBI.
                            If AddWhSurcharge Is Nothing = False Then .AddWhSurcharge = VBStrToHPStr(AddWhSurcharge.PadRight(2), 2)    'ALPHA, 2, ZONED 9(02), OFFSET 303, LENGTH 2
                            If AddWhSurcharge Is Nothing = True Then .AddWhSurcharge = VBStrToHPStr(Space(2), 2)
                            If AddScSurcharge Is Nothing = False Then .AddScSurcharge = VBStrToHPStr(AddScSurcharge.PadRight(2), 2)    'ALPHA, 2, ZONED 9(02), OFFSET 305, LENGTH 2
                            If AddScSurcharge Is Nothing = True Then .AddScSurcharge = VBStrToHPStr(Space(2), 2)
                            If AddSkSurcharge Is Nothing = False Then .AddSkSurcharge = VBStrToHPStr(AddSkSurcharge.PadRight(2), 2)    'ALPHA, 2, ZONED 9(02), OFFSET 307, LENGTH 2
                            If AddSkSurcharge Is Nothing = True Then .AddSkSurcharge = VBStrToHPStr(Space(2), 2)
                            ' SurchgPer and RestockFee keep the 3, 4 pair, now passed to
                            ' VarToCOMP3 instead of the QDBI signed converter.
                            .SurchgPer = VarToCOMP3(SurchgPer, 3, 4)  '309--'COMP3, 3, ZONED 9(03), OFFSET 309, LENGTH XX
                            .RestockFee = VarToCOMP3(RestockFee, 3, 4)  '314--'COMP3, 3, ZONED 9(03), OFFSET 314, LENGTH XX
                            If RestockFeeInd Is Nothing = False Then .RestockFeeInd = VBStrToHPStr(RestockFeeInd.PadRight(2), 2)     'ALPHA, 2, ZONED 9(02), OFFSET 319, LENGTH 2
                            If RestockFeeInd Is Nothing = True Then .RestockFeeInd = VBStrToHPStr(Space(2), 2)
                            If CalcCup Is Nothing = False Then .CalcCup = VBStrToHPStr(CalcCup.PadRight(2), 2)            'ALPHA, 2, ZONED 9(02), OFFSET 321, LENGTH 2
                            If CalcCup Is Nothing = True Then .CalcCup = VBStrToHPStr(Space(2), 2)
                            If ScAcct Is Nothing = False Then .ScAcct = VBStrToHPStr(ScAcct.PadRight(2), 2)             'ALPHA, 2, ZONED 9(02), OFFSET 323, LENGTH 2
                            If ScAcct Is Nothing = True Then .ScAcct = VBStrToHPStr(Space(2), 2)
                            ' The four price fields use VarToCOMP3 with 7, 4, and the date fields
                            ' between them go through VBDateToCOMP.
                            .AvgUnitPrice = VarToCOMP3(AvgUnitPrice, 7, 4)  '327--'COMP3, 7, ZONED 9(07), OFFSET 325, LENGTH XX
                            .ChgUnitPrice = VarToCOMP3(ChgUnitPrice, 7, 4)  '331--'COMP3, 7, ZONED 9(07), OFFSET 331, LENGTH XX
                            ' Dates in this layout go through VBDateToCOMP, whereas QDBI uses
                            ' VBDateToHPUnsignedNum. As before, no test for Nothing is made here.
                            .LastOrderDate = VBDateToCOMP(LastOrderDate)  '3S--'COMP3, 5, ZONED 9(04)V99, OFFSET 337, LENGTH 3
                            .LastOrderPrice = VarToCOMP3(LastOrderPrice, 7, 4)  '340--'COMP3, 7, ZONED 9(07), OFFSET 340, LENGTH XX
                            .LastRecDate = VBDateToCOMP(LastRecDate)  '3S--'COMP3, 5, ZONED 9(04)V99, OFFSET 344, LENGTH 3
                            .LastRecPrice = VarToCOMP3(LastRecPrice, 7, 4)  '347--'COMP3, 7, ZONED 9(07), OFFSET 347, LENGTH XX
                            ' LastPoNo and LastVendor are six characters wide in both layouts.
                            If LastPoNo Is Nothing = False Then .LastPoNo = VBStrToHPStr(LastPoNo.PadRight(6), 6)          'ALPHA, 6, ZONED 9(06), OFFSET 353, LENGTH 6
                            If LastPoNo Is Nothing = True Then .LastPoNo = VBStrToHPStr(Space(6), 6)
                            If LastVendor Is Nothing = False Then .LastVendor = VBStrToHPStr(LastVendor.PadRight(6), 6)      'ALPHA, 6, ZONED 9(06), OFFSET 359, LENGTH 6
                            If LastVendor Is Nothing = True Then .LastVendor = VBStrToHPStr(Space(6), 6)
                            ' EndInventory is a count and goes through VarToCOMP with 9, 0.
                            ' EndValue on the next line is money and uses VarToCOMP3 with 9, 2.
                            .EndInventory = VarToCOMP(EndInventory, 9, 0)  '365--'COMP3, 9, ZONED 9(09), OFFSET 365, LENGTH 5
                            .EndValue = VarToCOMP3(EndValue, 9, 2)  '370--'COMP3, 9, ZONED 9(09), OFFSET 370, LENGTH XX
                            ' EncIssues, EncBissues and Cancelled follow the count rule: VarToCOMP
                            ' with 9, 0.
                            .EncIssues = VarToCOMP(EncIssues, 9, 0)  '375--'COMP3, 9, ZONED 9(09), OFFSET 375, LENGTH 5
                            .EncBissues = VarToCOMP(EncBissues, 9, 0)  '380--'COMP3, 9, ZONED 9(09), OFFSET 380, LENGTH 5
                            .Cancelled = VarToCOMP(Cancelled, 9, 0)  '385--'COMP3, 9, ZONED 9(09), OFFSET 385, LENGTH 5
                            ' DateAdded and DateChged use the same date converter as the order and
                            ' receipt dates above.
                            .DateAdded = VBDateToCOMP(DateAdded)  '2S--'COMP3, 5, ZONED 9(04)V99, OFFSET 390, LENGTH 3
                            .DateChged = VBDateToCOMP(DateChged)  '2S--'COMP3, 5, ZONED 9(04)V99, OFFSET 393, LENGTH 3
                            ' Operator IDs are padded to four characters here, against eight in
                            ' QDBI. A one-character ID "J" becomes "J   " before conversion.
                            If OprIdAdd Is Nothing = False Then .OprIdAdd = VBStrToHPStr(OprIdAdd.PadRight(4), 4)          'ALPHA, 4, ZONED 9(08), OFFSET 396, LENGTH 4
                            If OprIdAdd Is Nothing = True Then .OprIdAdd = VBStrToHPStr(Space(4), 4)
                            If OprIdChg Is Nothing = False Then .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(4), 4)          'ALPHA, 4, ZONED 9(08), OFFSET 400, LENGTH 4
                            If OprIdChg Is Nothing = True Then .OprIdChg = VBStrToHPStr(Space(4), 4)
                            ' TimeStamp uses VarToCOMP with 8, 0, the same pair QDBI passes to its
                            ' unsigned converter.
                            .TimeStamp = VarToCOMP(TimeStamp, 8, 0)  '406--'COMP, 8, ZONED 9(8), OFFSET 404, LENGTH 4
                            .DateUsed = VBDateToCOMP(DateUsed)  '2S--'COMP3, 5, ZONED 9(04)V99, OFFSET 408, LENGTH 3
                            ' OprIdUse follows the four-character rule of the other operator IDs
                            ' in this layout.
                            If OprIdUse Is Nothing = False Then .OprIdUse = VBStrToHPStr(OprIdUse.PadRight(4), 4)          'ALPHA, 4, ZONED 9(08), OFFSET 411, LENGTH 4
                            If OprIdUse Is Nothing = True Then .OprIdUse = VBStrToHPStr(Space(4), 4)
                            ' LastTransType and LastTransNo keep their widths of 2 and 6 in both
                            ' layouts.
                            If LastTransType Is Nothing = False Then .LastTransType = VBStrToHPStr(LastTransType.PadRight(2), 2)    'ALPHA, 2, ZONED 9(02), OFFSET 415, LENGTH 2
                            If LastTransType Is Nothing = True Then .LastTransType = VBStrToHPStr(Space(2), 2)
                            If LastTransNo Is Nothing = False Then .LastTransNo = VBStrToHPStr(LastTransNo.PadRight(6), 6)      'ALPHA, 6, ZONED 9(06), OFFSET 417, LENGTH 6
                            If LastTransNo Is Nothing = True Then .LastTransNo = VBStrToHPStr(Space(6), 6)
                            ' As in QDBI, PriorFyNetIssues must hold at least five elements. Here
                            ' they are stored as counts with VarToCOMP and 9, 0.
                            .PriorFyNetIssues_1 = VarToCOMP(PriorFyNetIssues(0), 9, 0)  '423--'COMP3, 9, ZONED 9(09), OFFSET 423, LENGTH 5
                            .PriorFyNetIssues_2 = VarToCOMP(PriorFyNetIssues(1), 9, 0)  '428--'COMP3, 9, ZONED 9(09), OFFSET 428, LENGTH 5
                            .PriorFyNetIssues_3 = VarToCOMP(PriorFyNetIssues(2), 9, 0)  '433--'COMP3, 9, ZONED 9(09), OFFSET 433, LENGTH 5
                            .PriorFyNetIssues_4 = VarToCOMP(PriorFyNetIssues(3), 9, 0)  '438--'COMP3, 9, ZONED 9(09), OFFSET 438, LENGTH 5
                            .PriorFyNetIssues_5 = VarToCOMP(PriorFyNetIssues(4), 9, 0)  '443--'COMP3, 9, ZONED 9(09), OFFSET 443, LENGTH 5
                            ' Rfu is written only in this layout: 20 characters, padded, or 20
                            ' spaces when the property is Nothing.
                            If Rfu Is Nothing = False Then .Rfu = VBStrToHPStr(Rfu.PadRight(20), 20)               '448--ALPHA, 20, ZONED 9(20), OFFSET 448, LENGTH 20
                            If Rfu Is Nothing = True Then .Rfu = VBStrToHPStr(Space(20), 20)
                            ' Returns the default-layout buffer's serialisation. It is reached
                            ' only when every conversion above has succeeded.
                            Return sHPInt.AsString

                        End With
                    Catch ex As Exception
                        ' Error handling matches the QDBI branch: a message box with the message
                        ' and stack trace, then an ApplicationException carrying the same text but
                        ' not the original exception.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

            End Select
        End Function


        '-------------------------------------------------------------------------------------------------
        'PRIVATE FUNCTIONS
        'None...
        '-------------------------------------------------------------------------------------------------


    End Structure


End Class
