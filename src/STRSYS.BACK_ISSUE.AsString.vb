Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS
    Partial Public Structure BACK_ISSUE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Picks the record layout from DataFormatString after trimming and upper-casing it, so "
        ''' qdbi " selects QDBI. Any other value, including an empty one, writes the HP layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' strWrk holds the normalized format name and is read only by the Select Case below,
            ' so the raw DataFormatString is never compared directly.
            Dim strWrk As String
            Const StructName As String = "STRSYS>BACK_ISSUE"

            ' UCase runs before Trim, but for this comparison the order does not matter. " qdbi "
            ' and "QDBI" both become "QDBI", while "Q DBI" keeps its inner space and falls to Case
            ' Else.
            strWrk = Trim(UCase(DataFormatString))
            ' There are only two outcomes: exactly "QDBI" after normalizing, or the HP layout for
            ' everything else. A new format name needs its own Case placed before Case Else, or it
            ' will quietly produce an HP record.
            Select Case strWrk
                ' Case Is = "QDBI" behaves the same as Case "QDBI": one exact match against the
                ' normalized string.
                Case Is = "QDBI"
                    Try
                        ' The order of these assignments does not decide where each field sits in
                        ' the packed record. The declaration order of the record structure does,
                        ' so the assignments can be reordered without changing the output.
                        With sQDBIInt
                            ' Every text field follows the same rule. A Nothing value becomes
                            ' spaces of the field width, and anything else is padded on the right
                            ' to that width. PadRight never shortens, so a longer value reaches
                            ' the converter at full length with the width passed beside it.
                            If Not RefDiNo Is Nothing Then
                                ' The QDBI layout holds RefDiNo in 3 characters through
                                ' InflateString with "0", while the HP layout pads it to 2 with
                                ' VBStrToHPStr. A value must suit both widths if it is written in
                                ' both formats.
                                .RefDiNo = TELTANORNetBase.QSSHPNET.InflateString(RefDiNo.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing RefDiNo still goes through InflateString with three
                                ' spaces and the "0" argument. The blank case therefore follows
                                ' the same fill rule as a short value instead of skipping the
                                ' converter.
                                .RefDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Not RefWhNo Is Nothing Then
                                ' RefWhNo is packed by the same call with width 2 in both layouts,
                                ' so a value that fits one layout also fits the other.
                                .RefWhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2)
                            Else
                                .RefWhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RefYrNo Is Nothing Then
                                ' The QDBI year is 4 wide and goes through VBStrToQDBIYear with
                                ' "XXXX" as its second argument. The HP layout keeps RefYrNo as
                                ' plain 2-character text.
                                .RefYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(RefYrNo.PadRight(4), "XXXX")
                            Else
                                ' Even a blank year is sent through VBStrToQDBIYear as four spaces
                                ' with "XXXX". This field never has raw spaces assigned to it
                                ' directly.
                                .RefYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If Not IsNo Is Nothing Then
                                ' IsNo uses width 6 here and in the HP branch. For example, "123"
                                ' is passed as "123" plus three spaces, with 6 beside it.
                                .IsNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(IsNo.PadRight(6), 6)
                            Else
                                .IsNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not LineNo Is Nothing Then
                                ' LineNo is 4 wide in both layouts. A value such as "12" reaches
                                ' VBStrToHPStr as "12" plus two spaces.
                                .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                            Else
                                .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' SkNo, like IsNo and PlNo, is a 6-character field that both branches
                            ' handle the same way.
                            If Not SkNo Is Nothing Then
                                .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                            Else
                                .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' SiteNo is 4 wide in both layouts. The HP branch also writes SiDist
                            ' just before it, and SiDist has no QDBI counterpart.
                            If Not SiteNo Is Nothing Then
                                .SiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SiteNo.PadRight(4), 4)
                            Else
                                .SiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not PlNo Is Nothing Then
                                .PlNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PlNo.PadRight(6), 6)
                            Else
                                ' Each text field states its width three times: in PadRight, in
                                ' Space and as the converter argument. A width change must update
                                ' all three, or Nothing and non-Nothing values will reach the
                                ' converter at different lengths.
                                .PlNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' QDBI amounts are signed and take 9 and 2 as size arguments. The HP
                            ' branch passes the same amounts as unsigned with 6 and 0, so a value
                            ' written in both formats must satisfy the narrower call.
                            .OrderAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OrderAmt, 9, 2)
                            ' OrderRcv uses the same signed 9 and 2 as OrderAmt. Numeric fields
                            ' get no Nothing test and are passed to the converter as they are.
                            .OrderRcv = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OrderRcv, 9, 2)
                            If Not Desc Is Nothing Then
                                ' Desc is 30 wide in both layouts, so "Widget" reaches the
                                ' converter as "Widget" followed by 24 spaces.
                                .Desc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                            Else
                                .Desc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' UnitPrice and Surcharge take 7 and 4 in both layouts. Only the
                            ' encoder differs: a signed QDBI number here, COMP3 in the HP branch.
                            .UnitPrice = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UnitPrice, 7, 4)
                            If Not Acctclass Is Nothing Then
                                ' Acctclass is 50 wide in QDBI against 40 in HP. OprIdAdd and
                                ' OprIdChg are 8 wide here against 4 in HP.
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
                            Else
                                ' A Nothing Acctclass becomes 50 spaces here but 40 spaces in the
                                ' HP branch, so this blank field has a different length in each
                                ' format.
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            If Not CfFuNo Is Nothing Then
                                ' CfFuNo is 8 wide in both layouts. OprIdAdd and OprIdChg, by
                                ' contrast, shrink to 4 in HP.
                                .CfFuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CfFuNo.PadRight(8), 8)
                            Else
                                .CfFuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Surcharge is packed exactly like UnitPrice, with the signed QDBI
                            ' encoder and the sizes 7 and 4.
                            .Surcharge = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Surcharge, 7, 4)
                            ' CreditAmt and CancelAmt use the same 9 and 2 as the order amounts,
                            ' so all four money totals share one encoding in this layout.
                            .CreditAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CreditAmt, 9, 2)
                            .CancelAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CancelAmt, 9, 2)
                            If Not Status Is Nothing Then
                                ' Status is 2 wide in both layouts. A one-character status such as
                                ' "A" is passed as "A" plus one space.
                                .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2)
                            Else
                                .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' QDBI dates go through VBDateToHPUnsignedNum, while HP dates go
                            ' through VBDateToCOMP, so the two records do not share a date
                            ' encoding.
                            .DateStamp = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
                            ' DateAdded and DateChged go through the same encoder as DateStamp
                            ' with no Nothing check, so each value reaches the call as it stands.
                            .DateAdded = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
                            .DateChged = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateChged)
                            If Not OprIdAdd Is Nothing Then
                                ' An 8-character operator id fills this field exactly. The same id
                                ' reaches the HP converter at 8 characters with width 4, because
                                ' PadRight does not shorten it.
                                .OprIdAdd = TELTANORNetBase.QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                            Else
                                .OprIdAdd = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not OprIdChg Is Nothing Then
                                .OprIdChg = TELTANORNetBase.QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8)
                            Else
                                ' A Nothing OprIdChg becomes 8 spaces here and 4 spaces in the HP
                                ' branch.
                                .OprIdChg = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The QDBI TimeStamp uses the unsigned HP number encoder with 8 and 0,
                            ' while the HP branch uses VarToCOMP with the same sizes.
                            .TimeStamp = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                            ' Read only after every field above is set, because the shared buffer
                            ' still holds the previous record until each field is overwritten.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box blocks until the user dismisses it, so a failed
                        ' conversion stops here before the caller sees the exception.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace as text
                        ' only, built into the string passed to the constructor.
                        Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Case Else takes every other normalized value, for example "HP", an empty string
                ' or "QDBI2", and packs sHPInt instead of sQDBIInt.
                Case Else
                    ' This branch has its own Try, so a conversion failure here is reported by the
                    ' handler below and never by the QDBI handler.
                    Try
                        With sHPInt
                            ' Because RefDiNo goes through VBStrToHPStr here, the "0" fill
                            ' argument of the QDBI branch has no equivalent. For example, "7"
                            ' arrives as "7" plus one space.
                            If Not RefDiNo Is Nothing Then
                                .RefDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDiNo.PadRight(2), 2)
                            Else
                                .RefDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RefWhNo Is Nothing Then
                                .RefWhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2)
                            Else
                                .RefWhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RefYrNo Is Nothing Then
                                ' A four-character year value that suits QDBI reaches this call at
                                ' full length with width 2, since PadRight does not shorten it.
                                .RefYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefYrNo.PadRight(2), 2)
                            Else
                                .RefYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not IsNo Is Nothing Then
                                .IsNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(IsNo.PadRight(6), 6)
                            Else
                                .IsNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Zero, the fields ending in 1, DiNo, WhNo, YrNo, SkDiNo, SkWhNo,
                            ' SkYrNo, SiDist and RfuData are packed only in this branch. The QDBI
                            ' branch writes none of them.
                            If Not Zero Is Nothing Then
                                .Zero = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Zero.PadRight(4), 4)
                            Else
                                .Zero = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' RefDiNo1, RefWhNo1, RefYrNo1 and IsNo1 repeat the 2, 2, 2 and 6
                            ' widths of the first reference group in this branch.
                            If Not RefDiNo1 Is Nothing Then
                                .RefDiNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDiNo1.PadRight(2), 2)
                            Else
                                .RefDiNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RefWhNo1 Is Nothing Then
                                .RefWhNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefWhNo1.PadRight(2), 2)
                            Else
                                .RefWhNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RefYrNo1 Is Nothing Then
                                .RefYrNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefYrNo1.PadRight(2), 2)
                            Else
                                .RefYrNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not IsNo1 Is Nothing Then
                                .IsNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(IsNo1.PadRight(6), 6)
                            Else
                                .IsNo1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not LineNo Is Nothing Then
                                ' In this branch LineNo comes after the second reference group,
                                ' and its width of 4 matches the QDBI branch.
                                .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                            Else
                                .LineNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not DiNo Is Nothing Then
                                ' DiNo, WhNo and YrNo form a third group of 2-character fields,
                                ' and each Nothing becomes two spaces.
                                .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not WhNo Is Nothing Then
                                .WhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                            Else
                                .WhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not YrNo Is Nothing Then
                                .YrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                            Else
                                .YrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not SkDiNo Is Nothing Then
                                ' SkDiNo, SkWhNo and SkYrNo are also 2 wide each, followed by SkNo
                                ' at 6.
                                .SkDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkDiNo.PadRight(2), 2)
                            Else
                                .SkDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not SkWhNo Is Nothing Then
                                .SkWhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkWhNo.PadRight(2), 2)
                            Else
                                .SkWhNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not SkYrNo Is Nothing Then
                                .SkYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkYrNo.PadRight(2), 2)
                            Else
                                .SkYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not SkNo Is Nothing Then
                                .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                            Else
                                .SkNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not SiDist Is Nothing Then
                                ' SiDist is 2 wide and is written only to the HP record.
                                .SiDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SiDist.PadRight(2), 2)
                            Else
                                .SiDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not SiteNo Is Nothing Then
                                .SiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SiteNo.PadRight(4), 4)
                            Else
                                .SiteNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not PlNo Is Nothing Then
                                .PlNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PlNo.PadRight(6), 6)
                            Else
                                .PlNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .OrderAmt = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(OrderAmt, 6, 0)
                            ' OrderRcv, CreditAmt and CancelAmt follow OrderAmt with the same
                            ' unsigned 6 and 0, so all four amounts share one HP encoding.
                            .OrderRcv = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(OrderRcv, 6, 0)
                            If Not Desc Is Nothing Then
                                .Desc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                            Else
                                .Desc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' COMP3 is used only for the HP price fields. Changing these sizes
                            ' changes the HP record layout.
                            .UnitPrice = TELTANORNetBase.QSSHPNET.VarToCOMP3(UnitPrice, 7, 4)
                            If Not Acctclass Is Nothing Then
                                ' Acctclass is 40 wide here against 50 in QDBI. A 45-character
                                ' account class therefore reaches this call at 45 characters with
                                ' width 40.
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
                            Else
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            If Not CfFuNo Is Nothing Then
                                .CfFuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CfFuNo.PadRight(8), 8)
                            Else
                                .CfFuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Surcharge uses VarToCOMP3 with 7 and 4, exactly as UnitPrice does.
                            .Surcharge = TELTANORNetBase.QSSHPNET.VarToCOMP3(Surcharge, 7, 4)
                            .CreditAmt = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(CreditAmt, 6, 0)
                            .CancelAmt = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(CancelAmt, 6, 0)
                            If Not Status Is Nothing Then
                                ' Status keeps the same 2-character width as in the QDBI branch.
                                .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2)
                            Else
                                .Status = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' All three HP dates go through VBDateToCOMP with no Nothing test, so
                            ' the date values are passed as they stand.
                            .DateStamp = TELTANORNetBase.QSSHPNET.VBDateToCOMP(DateStamp)
                            .DateAdded = TELTANORNetBase.QSSHPNET.VBDateToCOMP(DateAdded)
                            .DateChged = TELTANORNetBase.QSSHPNET.VBDateToCOMP(DateChged)
                            If Not OprIdAdd Is Nothing Then
                                .OprIdAdd = TELTANORNetBase.QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                            Else
                                .OprIdAdd = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not OprIdChg Is Nothing Then
                                .OprIdChg = TELTANORNetBase.QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4)
                            Else
                                .OprIdChg = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' TimeStamp uses VarToCOMP with 8 and 0 and is the last numeric field
                            ' before RfuData.
                            .TimeStamp = TELTANORNetBase.QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                            If Not RfuData Is Nothing Then
                                ' RfuData is 40 wide and has no QDBI counterpart, so its contents
                                ' never appear in a QDBI record.
                                .RfuData = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RfuData.PadRight(40), 40)
                            Else
                                .RfuData = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            ' Read only after every HP field, including RfuData, has been
                            ' overwritten in the shared buffer.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same handling as the QDBI branch: the user is shown the error first,
                        ' then it is raised again as an ApplicationException.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Both branches throw with the same message text, naming STRSYS and
                        ' BACK_ISSUE, so the message alone does not show which layout was being
                        ' packed.
                        Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

    End Structure

End Class
