' Turns an ISSUE_ITEM's fields into one fixed-layout record string, in one of two layouts chosen
' by a format name. The "QDBI" layout fills sQDBIInt, and every other name fills sHPInt. Each text
' field is padded to its width, with Nothing turned into spaces, then passed to a converter from
' the imported libraries. Numbers and dates go straight to converters. The filled record's own
' AsString then builds the returned text. Both branches handle errors the same way: they show a
' message box and then throw an ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.MSSocket

Partial Public Class STRSYS
#Region " STRUCTURES "
    Partial Public Structure ISSUE_ITEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed before matching, so " qdbi " selects the
            ' QDBI layout. Any other value, including an empty string, falls to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' PadRight only lengthens, so "7" becomes "7  " but a longer value
                            ' stays long, and the width limit is left to the converter. RefDiNo is
                            ' the one field here sent to InflateString with "0" and False rather
                            ' than VBStrToHPStr.
                            .RefDiNo = InflateString(If(RefDiNo IsNot Nothing, RefDiNo.PadRight(3), Space(3)), 3, "0", False)
                            .RefWhNo = VBStrToHPStr(If(RefWhNo IsNot Nothing, RefWhNo.PadRight(2), Space(2)), 2)
                            ' The year is 4 characters wide in this layout and goes through
                            ' VBStrToQDBIYear with "XXXX". The default layout gives it 2
                            ' characters and uses VBStrToHPStr.
                            .RefYrNo = VBStrToQDBIYear(If(RefYrNo IsNot Nothing, RefYrNo.PadRight(4), Space(4)), "XXXX")
                            .IsNo = VBStrToHPStr(If(IsNo IsNot Nothing, IsNo.PadRight(6), Space(6)), 6)
                            .LineNo = VBStrToHPStr(If(LineNo IsNot Nothing, LineNo.PadRight(4), Space(4)), 4)
                            .SkNo = VBStrToHPStr(If(SkNo IsNot Nothing, SkNo.PadRight(6), Space(6)), 6)
                            .SiteNo = VBStrToHPStr(If(SiteNo IsNot Nothing, SiteNo.PadRight(4), Space(4)), 4)
                            .PlNo = VBStrToHPStr(If(PlNo IsNot Nothing, PlNo.PadRight(6), Space(6)), 6)
                            ' Numeric fields take two integer arguments that differ per field and
                            ' per layout. For example, OrderAmt uses 9 and 2 here but
                            ' VarToHPUnsignedNum with 6 and 0 in the default layout.
                            .OrderAmt = VarToQDBISignedNum(OrderAmt, 9, 2)
                            .UnitPrice = VarToQDBISignedNum(UnitPrice, 7, 4)
                            .Surcharge = VarToQDBISignedNum(Surcharge, 7, 4)
                            .AddCharge = VarToQDBISignedNum(AddCharge, 6, 2)
                            ' Account class fields are 50 characters wide in this layout and 40 in
                            ' the default one.
                            .Acctclass = VBStrToHPStr(If(Acctclass IsNot Nothing, Acctclass.PadRight(50), Space(50)), 50)
                            .WhScPer = VarToQDBISignedNum(WhScPer, 3, 4)
                            .WhScAcctclass = VBStrToHPStr(If(WhScAcctclass IsNot Nothing, WhScAcctclass.PadRight(50), Space(50)), 50)
                            .ScScPer = VarToQDBISignedNum(ScScPer, 3, 4)
                            .ScScAcctclass = VBStrToHPStr(If(ScScAcctclass IsNot Nothing, ScScAcctclass.PadRight(50), Space(50)), 50)
                            .SkScPer = VarToQDBISignedNum(SkScPer, 3, 4)
                            .SkScAcctclass = VBStrToHPStr(If(SkScAcctclass IsNot Nothing, SkScAcctclass.PadRight(50), Space(50)), 50)
                            .CreditAmt = VarToQDBISignedNum(CreditAmt, 9, 2)
                            .CancelAmt = VarToQDBISignedNum(CancelAmt, 9, 2)
                            .Status = VBStrToHPStr(If(Status IsNot Nothing, Status.PadRight(2), Space(2)), 2)
                            ' Dates are not padded or checked for Nothing here. They go straight
                            ' to VBDateToHPUnsignedNum.
                            .DateAdded = VBDateToHPUnsignedNum(DateAdded)
                            .DateChged = VBDateToHPUnsignedNum(DateChged)
                            .OprIdAdd = VBStrToHPStr(If(OprIdAdd IsNot Nothing, OprIdAdd.PadRight(8), Space(8)), 8)
                            .OprIdChg = VBStrToHPStr(If(OprIdChg IsNot Nothing, OprIdChg.PadRight(8), Space(8)), 8)
                            .TimeStamp = VarToHPUnsignedNum(TimeStamp, 8, 0)
                            ' Returning from inside the With and Try is the only way out on
                            ' success. Any exception from a converter or from AsString is caught
                            ' below.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The error is shown to the user first and then thrown again. The new
                        ' ApplicationException carries the message and stack trace only as text,
                        ' because no InnerException is passed.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" +
                        ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" +
                        ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' This layout holds fields that QDBI lacks: Zero, the "1"-suffixed reference set,
                ' DiNo/WhNo/YrNo, the Sk reference fields, SiDist and RfuData. RefDiNo is also
                ' only 2 wide here, against 3 in QDBI.
                Case Else
                    Try
                        With sHPInt
                            .RefDiNo = VBStrToHPStr(If(RefDiNo IsNot Nothing, RefDiNo.PadRight(2), Space(2)), 2)
                            .RefWhNo = VBStrToHPStr(If(RefWhNo IsNot Nothing, RefWhNo.PadRight(2), Space(2)), 2)
                            .RefYrNo = VBStrToHPStr(If(RefYrNo IsNot Nothing, RefYrNo.PadRight(2), Space(2)), 2)
                            .IsNo = VBStrToHPStr(If(IsNo IsNot Nothing, IsNo.PadRight(6), Space(6)), 6)
                            .Zero = VBStrToHPStr(If(Zero IsNot Nothing, Zero.PadRight(4), Space(4)), 4)
                            .RefDiNo1 = VBStrToHPStr(If(RefDiNo1 IsNot Nothing, RefDiNo1.PadRight(2), Space(2)), 2)
                            .RefWhNo1 = VBStrToHPStr(If(RefWhNo1 IsNot Nothing, RefWhNo1.PadRight(2), Space(2)), 2)
                            .RefYrNo1 = VBStrToHPStr(If(RefYrNo1 IsNot Nothing, RefYrNo1.PadRight(2), Space(2)), 2)
                            .IsNo1 = VBStrToHPStr(If(IsNo1 IsNot Nothing, IsNo1.PadRight(6), Space(6)), 6)
                            .LineNo = VBStrToHPStr(If(LineNo IsNot Nothing, LineNo.PadRight(4), Space(4)), 4)
                            .DiNo = VBStrToHPStr(If(DiNo IsNot Nothing, DiNo.PadRight(2), Space(2)), 2)
                            .WhNo = VBStrToHPStr(If(WhNo IsNot Nothing, WhNo.PadRight(2), Space(2)), 2)
                            .YrNo = VBStrToHPStr(If(YrNo IsNot Nothing, YrNo.PadRight(2), Space(2)), 2)
                            .SkDiNo = VBStrToHPStr(If(SkDiNo IsNot Nothing, SkDiNo.PadRight(2), Space(2)), 2)
                            .SkWhNo = VBStrToHPStr(If(SkWhNo IsNot Nothing, SkWhNo.PadRight(2), Space(2)), 2)
                            .SkYrNo = VBStrToHPStr(If(SkYrNo IsNot Nothing, SkYrNo.PadRight(2), Space(2)), 2)
                            .SkNo = VBStrToHPStr(If(SkNo IsNot Nothing, SkNo.PadRight(6), Space(6)), 6)
                            .SiDist = VBStrToHPStr(If(SiDist IsNot Nothing, SiDist.PadRight(2), Space(2)), 2)
                            .SiteNo = VBStrToHPStr(If(SiteNo IsNot Nothing, SiteNo.PadRight(4), Space(4)), 4)
                            .PlNo = VBStrToHPStr(If(PlNo IsNot Nothing, PlNo.PadRight(6), Space(6)), 6)
                            ' OrderAmt, CreditAmt and CancelAmt use VarToHPUnsignedNum with 6 and
                            ' 0. Prices, charges and percentages use VarToCOMP3.
                            .OrderAmt = VarToHPUnsignedNum(OrderAmt, 6, 0)
                            .UnitPrice = VarToCOMP3(UnitPrice, 7, 4)
                            .Surcharge = VarToCOMP3(Surcharge, 7, 4)
                            .AddCharge = VarToCOMP3(AddCharge, 5, 2)
                            .Acctclass = VBStrToHPStr(If(Acctclass IsNot Nothing, Acctclass.PadRight(40), Space(40)), 40)
                            ' Each percentage takes 3 and 4 in both layouts, so only the converter
                            ' changes between QDBI and this one.
                            .WhScPer = VarToCOMP3(WhScPer, 3, 4)
                            .WhScAcctclass = VBStrToHPStr(If(WhScAcctclass IsNot Nothing, WhScAcctclass.PadRight(40), Space(40)), 40)
                            .ScScPer = VarToCOMP3(ScScPer, 3, 4)
                            .ScScAcctclass = VBStrToHPStr(If(ScScAcctclass IsNot Nothing, ScScAcctclass.PadRight(40), Space(40)), 40)
                            .SkScPer = VarToCOMP3(SkScPer, 3, 4)
                            .SkScAcctclass = VBStrToHPStr(If(SkScAcctclass IsNot Nothing, SkScAcctclass.PadRight(40), Space(40)), 40)
                            .CreditAmt = VarToHPUnsignedNum(CreditAmt, 6, 0)
                            .CancelAmt = VarToHPUnsignedNum(CancelAmt, 6, 0)
                            .Status = VBStrToHPStr(If(Status IsNot Nothing, Status.PadRight(2), Space(2)), 2)
                            ' Both dates go through VBDateToCOMP in this layout instead of
                            ' VBDateToHPUnsignedNum.
                            .DateAdded = VBDateToCOMP(DateAdded)
                            .DateChged = VBDateToCOMP(DateChged)
                            ' Operator ids are 4 characters wide here against 8 in QDBI, so longer
                            ' ids depend on how VBStrToHPStr handles the width.
                            .OprIdAdd = VBStrToHPStr(If(OprIdAdd IsNot Nothing, OprIdAdd.PadRight(4), Space(4)), 4)
                            .OprIdChg = VBStrToHPStr(If(OprIdChg IsNot Nothing, OprIdChg.PadRight(4), Space(4)), 4)
                            ' TimeStamp keeps the 8 and 0 arguments used in QDBI but goes through
                            ' VarToCOMP instead of VarToHPUnsignedNum.
                            .TimeStamp = VarToCOMP(TimeStamp, 8, 0)
                            ' RfuData is set only in this layout and is padded to 40 characters
                            ' like the account class fields.
                            .RfuData = VBStrToHPStr(If(RfuData IsNot Nothing, RfuData.PadRight(40), Space(40)), 40)
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The handling matches the QDBI branch, so callers get the same message
                        ' text whichever layout failed.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" +
                        ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" +
                        ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
#End Region

End Class
