' Builds a fixed-width text image of a STORES_SYSTEM record in one of two layouts, chosen by the
' format name passed to AsString. A name of QDBI, in any case and with surrounding blanks ignored,
' fills the sQDBIInt buffer, and every other name, including an empty one, fills sHPInt. Each
' member is padded or converted by a QSSHPNET helper, cast to a Char array and stored in the
' buffer field of the same name. The buffer's own AsString then supplies the return value. The two
' layouts share most widths but differ in the division number, year, account-class, offset-account
' and operator-id widths, and in the numeric and date converters. Any failure is shown in a
' message box and then raised again as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Partial Public Class STRSYS
    Partial Public Structure STORES_SYSTEM
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the retriever interface's AsString. The return value comes entirely from
        ''' whichever layout buffer is filled. The structure's own members are only read here, but
        ''' the chosen buffer keeps the values this call writes into it.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' strReturn is assigned only as the last step inside each Try. When a conversion
            ' throws, the Catch rethrows before the Return is reached, so no partial string is
            ' ever returned.
            Dim strReturn As String
            Dim TempString As String

            ' Normalising before the comparison means " qdbi ", "Qdbi" and "QDBI" all select the
            ' QDBI layout. A name such as "HP" or an empty string falls through to the Else
            ' branch.
            TempString = Trim(UCase(DataFormatString))

            ' Only this exact normalised value picks the QDBI layout. There is no list of accepted
            ' names, so any other value, recognised elsewhere or not, produces the sHPInt layout.
            If (TempString = "QDBI") Then
                Try
                    ' The fields assigned below are overwritten on every call, so values left from
                    ' an earlier call do not carry into them.
                    With sQDBIInt
                        ' Every text member follows this pattern. A Nothing member is replaced by
                        ' blanks of the field width; otherwise the value is right-padded with
                        ' blanks to that width. PadRight never shortens, so a value longer than
                        ' the width reaches the converter at full length, and any cutting is left
                        ' to the helper.
                        If Not DiNo Is Nothing Then
                            ' In this layout the division number is the one text member sent
                            ' through InflateString rather than VBStrToHPStr, with width 3, fill
                            ' "0" and False. For example, DiNo "7" is first padded to "7  " before
                            ' the call. The sHPInt branch gives the same member only two
                            ' characters.
                            .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Not WhNo Is Nothing Then
                            .WhNo = CType(QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2), Char())
                        Else
                            .WhNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not YrNo Is Nothing Then
                            ' The year is padded to a single character and handed to
                            ' VBStrToQDBIYear with the literal "XXXX", and a Nothing year becomes
                            ' one blank. The sHPInt branch instead stores the year as a plain
                            ' two-character text field.
                            .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(1), "XXXX"), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(1), "XXXX"), Char())
                        End If
                        ' Numeric members are not checked for Nothing; they go straight to
                        ' VarToQDBISignedNum, so any handling of empty values rests with that
                        ' helper. DefaultTax, SurchgPer and RestockFee all use the same arguments
                        ' 3 and 4, which the other branch passes unchanged to VarToCOMP3.
                        .DefaultTax = CType(QSSHPNET.VarToQDBISignedNum(DefaultTax, 3, 4), Char())
                        .SurchgPer = CType(QSSHPNET.VarToQDBISignedNum(SurchgPer, 3, 4), Char())
                        ' The two-character flag members from here on have the same width in both
                        ' layouts, so a width change to one of them has to be made in both
                        ' branches.
                        If Not AddSurcharge Is Nothing Then
                            .AddSurcharge = CType(QSSHPNET.VBStrToHPStr(AddSurcharge.PadRight(2), 2), Char())
                        Else
                            .AddSurcharge = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not GenPoRec Is Nothing Then
                            .GenPoRec = CType(QSSHPNET.VBStrToHPStr(GenPoRec.PadRight(2), 2), Char())
                        Else
                            .GenPoRec = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' PoFu and PoOb, and later AdjObject, RecObject and SkObject, are eight
                        ' characters wide in both layouts.
                        If Not PoFu Is Nothing Then
                            .PoFu = CType(QSSHPNET.VBStrToHPStr(PoFu.PadRight(8), 8), Char())
                        Else
                            .PoFu = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not PoOb Is Nothing Then
                            .PoOb = CType(QSSHPNET.VBStrToHPStr(PoOb.PadRight(8), 8), Char())
                        Else
                            .PoOb = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not PrintPo Is Nothing Then
                            .PrintPo = CType(QSSHPNET.VBStrToHPStr(PrintPo.PadRight(2), 2), Char())
                        Else
                            .PrintPo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not UsingFin Is Nothing Then
                            .UsingFin = CType(QSSHPNET.VBStrToHPStr(UsingFin.PadRight(2), 2), Char())
                        Else
                            .UsingFin = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not OneAcct Is Nothing Then
                            .OneAcct = CType(QSSHPNET.VBStrToHPStr(OneAcct.PadRight(2), 2), Char())
                        Else
                            .OneAcct = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not EditSc Is Nothing Then
                            .EditSc = CType(QSSHPNET.VBStrToHPStr(EditSc.PadRight(2), 2), Char())
                        Else
                            .EditSc = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not EditWh Is Nothing Then
                            .EditWh = CType(QSSHPNET.VBStrToHPStr(EditWh.PadRight(2), 2), Char())
                        Else
                            .EditWh = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not EditWl Is Nothing Then
                            .EditWl = CType(QSSHPNET.VBStrToHPStr(EditWl.PadRight(2), 2), Char())
                        Else
                            .EditWl = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not LevelRestrict Is Nothing Then
                            .LevelRestrict = CType(QSSHPNET.VBStrToHPStr(LevelRestrict.PadRight(2), 2), Char())
                        Else
                            .LevelRestrict = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Level1Flag Is Nothing Then
                            .Level1Flag = CType(QSSHPNET.VBStrToHPStr(Level1Flag.PadRight(2), 2), Char())
                        Else
                            .Level1Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Level2Flag Is Nothing Then
                            .Level2Flag = CType(QSSHPNET.VBStrToHPStr(Level2Flag.PadRight(2), 2), Char())
                        Else
                            .Level2Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Level3Flag Is Nothing Then
                            .Level3Flag = CType(QSSHPNET.VBStrToHPStr(Level3Flag.PadRight(2), 2), Char())
                        Else
                            .Level3Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Rfu keeps 16 characters in both layouts, and a Nothing value becomes
                        ' sixteen blanks.
                        If Not Rfu Is Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(16), 16), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        ' The seven account-class members here and the four offset and asset
                        ' accounts near the end are 50 characters in this layout but 40 in the
                        ' sHPInt branch. An account class of "1234" is padded with 46 blanks here
                        ' and with 36 blanks there before conversion.
                        If Not WhScAcctclass Is Nothing Then
                            .WhScAcctclass = CType(QSSHPNET.VBStrToHPStr(WhScAcctclass.PadRight(50), 50), Char())
                        Else
                            .WhScAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not WhRvAcctclass Is Nothing Then
                            .WhRvAcctclass = CType(QSSHPNET.VBStrToHPStr(WhRvAcctclass.PadRight(50), 50), Char())
                        Else
                            .WhRvAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not WhRfAcctclass Is Nothing Then
                            .WhRfAcctclass = CType(QSSHPNET.VBStrToHPStr(WhRfAcctclass.PadRight(50), 50), Char())
                        Else
                            .WhRfAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not ScScAcctclass Is Nothing Then
                            .ScScAcctclass = CType(QSSHPNET.VBStrToHPStr(ScScAcctclass.PadRight(50), 50), Char())
                        Else
                            .ScScAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not ScRfAcctclass Is Nothing Then
                            .ScRfAcctclass = CType(QSSHPNET.VBStrToHPStr(ScRfAcctclass.PadRight(50), 50), Char())
                        Else
                            .ScRfAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not SkScAcctclass Is Nothing Then
                            .SkScAcctclass = CType(QSSHPNET.VBStrToHPStr(SkScAcctclass.PadRight(50), 50), Char())
                        Else
                            .SkScAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not SkRfAcctclass Is Nothing Then
                            .SkRfAcctclass = CType(QSSHPNET.VBStrToHPStr(SkRfAcctclass.PadRight(50), 50), Char())
                        Else
                            .SkRfAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not AdjObject Is Nothing Then
                            .AdjObject = CType(QSSHPNET.VBStrToHPStr(AdjObject.PadRight(8), 8), Char())
                        Else
                            .AdjObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not RecObject Is Nothing Then
                            .RecObject = CType(QSSHPNET.VBStrToHPStr(RecObject.PadRight(8), 8), Char())
                        Else
                            .RecObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not SkObject Is Nothing Then
                            .SkObject = CType(QSSHPNET.VBStrToHPStr(SkObject.PadRight(8), 8), Char())
                        Else
                            .SkObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' RestockFee sits between the object fields and its indicator. It uses the
                        ' same signed numeric converter and arguments as DefaultTax and SurchgPer
                        ' above.
                        .RestockFee = CType(QSSHPNET.VarToQDBISignedNum(RestockFee, 3, 4), Char())
                        If Not RestockFeeInd Is Nothing Then
                            .RestockFeeInd = CType(QSSHPNET.VBStrToHPStr(RestockFeeInd.PadRight(2), 2), Char())
                        Else
                            .RestockFeeInd = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' IssExtDays is held as text, not as a number, and is padded to four
                        ' characters in both layouts, so "30" becomes "30  " rather than a
                        ' zero-filled value.
                        If Not IssExtDays Is Nothing Then
                            .IssExtDays = CType(QSSHPNET.VBStrToHPStr(IssExtDays.PadRight(4), 4), Char())
                        Else
                            .IssExtDays = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Not DateFlag Is Nothing Then
                            .DateFlag = CType(QSSHPNET.VBStrToHPStr(DateFlag.PadRight(2), 2), Char())
                        Else
                            .DateFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' DateControl is read at indexes 0 to 11 into the twelve numbered fields,
                        ' so element 0 goes to DateControl_1. The array must be present and hold
                        ' at least twelve entries. A Nothing array or a shorter one raises an
                        ' exception, which the Catch below turns into an ApplicationException.
                        ' Both layouts use this unsigned converter with arguments 2 and 0.
                        .DateControl_1 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(0), 2, 0), Char())
                        .DateControl_2 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(1), 2, 0), Char())
                        .DateControl_3 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(2), 2, 0), Char())
                        .DateControl_4 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(3), 2, 0), Char())
                        .DateControl_5 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(4), 2, 0), Char())
                        .DateControl_6 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(5), 2, 0), Char())
                        .DateControl_7 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(6), 2, 0), Char())
                        .DateControl_8 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(7), 2, 0), Char())
                        .DateControl_9 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(8), 2, 0), Char())
                        .DateControl_10 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(9), 2, 0), Char())
                        .DateControl_11 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(10), 2, 0), Char())
                        .DateControl_12 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(11), 2, 0), Char())

                        ' GlMode follows the date controls and uses the common two-character text
                        ' pattern.
                        If Not GlMode Is Nothing Then
                            .GlMode = CType(QSSHPNET.VBStrToHPStr(GlMode.PadRight(2), 2), Char())
                        Else
                            .GlMode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Dates are passed to VBDateToHPUnsignedNum without a Nothing check. The
                        ' sHPInt branch uses VBDateToCOMP for the same two members.
                        .DateAdded = CType(QSSHPNET.VBDateToHPUnsignedNum(DateAdded), Char())
                        .DateChged = CType(QSSHPNET.VBDateToHPUnsignedNum(DateChged), Char())
                        ' Operator ids get eight characters in this layout and four in the other.
                        ' An id such as "AB12CD" is padded to eight here, but in the other branch
                        ' PadRight(4) leaves it at six characters when it reaches the converter.
                        If Not OprIdAdd Is Nothing Then
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8), Char())
                        Else
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not OprIdChg Is Nothing Then
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8), Char())
                        Else
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The timestamp uses the unsigned converter with arguments 8 and 0 here,
                        ' while the sHPInt branch passes the same arguments to VarToCOMP.
                        .TimeStamp = CType(QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0), Char())
                        ' The last four members are the offset and asset accounts, sized like the
                        ' account classes above at 50 characters in this layout.
                        If Not AdjOffsetAcct Is Nothing Then
                            .AdjOffsetAcct = CType(QSSHPNET.VBStrToHPStr(AdjOffsetAcct.PadRight(50), 50), Char())
                        Else
                            .AdjOffsetAcct = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not RecOffsetAcct Is Nothing Then
                            .RecOffsetAcct = CType(QSSHPNET.VBStrToHPStr(RecOffsetAcct.PadRight(50), 50), Char())
                        Else
                            .RecOffsetAcct = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not SkOffsetAcct Is Nothing Then
                            .SkOffsetAcct = CType(QSSHPNET.VBStrToHPStr(SkOffsetAcct.PadRight(50), 50), Char())
                        Else
                            .SkOffsetAcct = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If Not AssetAcct Is Nothing Then
                            .AssetAcct = CType(QSSHPNET.VBStrToHPStr(AssetAcct.PadRight(50), 50), Char())
                        Else
                            .AssetAcct = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If

                        ' The result comes from the buffer's own AsString, so field order and
                        ' total length in the output are set by that buffer type.
                        strReturn = sQDBIInt.AsString
                    End With
                Catch excpt As Exception
                    ' MsgBox waits until the user dismisses it, so the exception below is raised
                    ' only after that dialog is closed.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace as
                    ' text. The original exception is not attached as its inner exception, so
                    ' callers read the details from Message.
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            Else
                ' This branch handles every format other than QDBI. Its member order matches the
                ' QDBI branch, so a change in one branch can be mirrored line for line in the
                ' other.
                Try
                    ' sHPInt receives the same members as sQDBIInt, each overwritten on every
                    ' call.
                    With sHPInt
                        ' Here the division number is a plain two-character text field, so "7"
                        ' becomes "7 ". The QDBI branch uses a three-character InflateString call
                        ' instead.
                        If Not DiNo Is Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not WhNo Is Nothing Then
                            .WhNo = CType(QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2), Char())
                        Else
                            .WhNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' In this layout the year is a two-character text field, with no
                        ' year-specific converter.
                        If Not YrNo Is Nothing Then
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Numeric members here go through VarToCOMP3 with the same 3 and 4 as the
                        ' QDBI branch, again with no Nothing check.
                        .DefaultTax = CType(QSSHPNET.VarToCOMP3(DefaultTax, 3, 4), Char())
                        .SurchgPer = CType(QSSHPNET.VarToCOMP3(SurchgPer, 3, 4), Char())
                        If Not AddSurcharge Is Nothing Then
                            .AddSurcharge = CType(QSSHPNET.VBStrToHPStr(AddSurcharge.PadRight(2), 2), Char())
                        Else
                            .AddSurcharge = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not GenPoRec Is Nothing Then
                            .GenPoRec = CType(QSSHPNET.VBStrToHPStr(GenPoRec.PadRight(2), 2), Char())
                        Else
                            .GenPoRec = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not PoFu Is Nothing Then
                            .PoFu = CType(QSSHPNET.VBStrToHPStr(PoFu.PadRight(8), 8), Char())
                        Else
                            .PoFu = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not PoOb Is Nothing Then
                            .PoOb = CType(QSSHPNET.VBStrToHPStr(PoOb.PadRight(8), 8), Char())
                        Else
                            .PoOb = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not PrintPo Is Nothing Then
                            .PrintPo = CType(QSSHPNET.VBStrToHPStr(PrintPo.PadRight(2), 2), Char())
                        Else
                            .PrintPo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not UsingFin Is Nothing Then
                            .UsingFin = CType(QSSHPNET.VBStrToHPStr(UsingFin.PadRight(2), 2), Char())
                        Else
                            .UsingFin = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not OneAcct Is Nothing Then
                            .OneAcct = CType(QSSHPNET.VBStrToHPStr(OneAcct.PadRight(2), 2), Char())
                        Else
                            .OneAcct = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not EditSc Is Nothing Then
                            .EditSc = CType(QSSHPNET.VBStrToHPStr(EditSc.PadRight(2), 2), Char())
                        Else
                            .EditSc = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not EditWh Is Nothing Then
                            .EditWh = CType(QSSHPNET.VBStrToHPStr(EditWh.PadRight(2), 2), Char())
                        Else
                            .EditWh = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not EditWl Is Nothing Then
                            .EditWl = CType(QSSHPNET.VBStrToHPStr(EditWl.PadRight(2), 2), Char())
                        Else
                            .EditWl = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not LevelRestrict Is Nothing Then
                            .LevelRestrict = CType(QSSHPNET.VBStrToHPStr(LevelRestrict.PadRight(2), 2), Char())
                        Else
                            .LevelRestrict = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Level1Flag Is Nothing Then
                            .Level1Flag = CType(QSSHPNET.VBStrToHPStr(Level1Flag.PadRight(2), 2), Char())
                        Else
                            .Level1Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Level2Flag Is Nothing Then
                            .Level2Flag = CType(QSSHPNET.VBStrToHPStr(Level2Flag.PadRight(2), 2), Char())
                        Else
                            .Level2Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Level3Flag Is Nothing Then
                            .Level3Flag = CType(QSSHPNET.VBStrToHPStr(Level3Flag.PadRight(2), 2), Char())
                        Else
                            .Level3Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not Rfu Is Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(16), 16), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        ' Account classes are 40 characters in this layout, against 50 in QDBI.
                        If Not WhScAcctclass Is Nothing Then
                            .WhScAcctclass = CType(QSSHPNET.VBStrToHPStr(WhScAcctclass.PadRight(40), 40), Char())
                        Else
                            .WhScAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not WhRvAcctclass Is Nothing Then
                            .WhRvAcctclass = CType(QSSHPNET.VBStrToHPStr(WhRvAcctclass.PadRight(40), 40), Char())
                        Else
                            .WhRvAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not WhRfAcctclass Is Nothing Then
                            .WhRfAcctclass = CType(QSSHPNET.VBStrToHPStr(WhRfAcctclass.PadRight(40), 40), Char())
                        Else
                            .WhRfAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not ScScAcctclass Is Nothing Then
                            .ScScAcctclass = CType(QSSHPNET.VBStrToHPStr(ScScAcctclass.PadRight(40), 40), Char())
                        Else
                            .ScScAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not ScRfAcctclass Is Nothing Then
                            .ScRfAcctclass = CType(QSSHPNET.VBStrToHPStr(ScRfAcctclass.PadRight(40), 40), Char())
                        Else
                            .ScRfAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not SkScAcctclass Is Nothing Then
                            .SkScAcctclass = CType(QSSHPNET.VBStrToHPStr(SkScAcctclass.PadRight(40), 40), Char())
                        Else
                            .SkScAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not SkRfAcctclass Is Nothing Then
                            .SkRfAcctclass = CType(QSSHPNET.VBStrToHPStr(SkRfAcctclass.PadRight(40), 40), Char())
                        Else
                            .SkRfAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not AdjObject Is Nothing Then
                            .AdjObject = CType(QSSHPNET.VBStrToHPStr(AdjObject.PadRight(8), 8), Char())
                        Else
                            .AdjObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not RecObject Is Nothing Then
                            .RecObject = CType(QSSHPNET.VBStrToHPStr(RecObject.PadRight(8), 8), Char())
                        Else
                            .RecObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not SkObject Is Nothing Then
                            .SkObject = CType(QSSHPNET.VBStrToHPStr(SkObject.PadRight(8), 8), Char())
                        Else
                            .SkObject = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' RestockFee uses the same VarToCOMP3 call and arguments as DefaultTax and
                        ' SurchgPer.
                        .RestockFee = CType(QSSHPNET.VarToCOMP3(RestockFee, 3, 4), Char())
                        If Not RestockFeeInd Is Nothing Then
                            .RestockFeeInd = CType(QSSHPNET.VBStrToHPStr(RestockFeeInd.PadRight(2), 2), Char())
                        Else
                            .RestockFeeInd = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not IssExtDays Is Nothing Then
                            .IssExtDays = CType(QSSHPNET.VBStrToHPStr(IssExtDays.PadRight(4), 4), Char())
                        Else
                            .IssExtDays = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Not DateFlag Is Nothing Then
                            .DateFlag = CType(QSSHPNET.VBStrToHPStr(DateFlag.PadRight(2), 2), Char())
                        Else
                            .DateFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The same twelve-element requirement and the same converter apply as in
                        ' the QDBI branch; only the destination buffer differs.
                        .DateControl_1 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(0), 2, 0), Char())
                        .DateControl_2 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(1), 2, 0), Char())
                        .DateControl_3 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(2), 2, 0), Char())
                        .DateControl_4 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(3), 2, 0), Char())
                        .DateControl_5 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(4), 2, 0), Char())
                        .DateControl_6 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(5), 2, 0), Char())
                        .DateControl_7 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(6), 2, 0), Char())
                        .DateControl_8 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(7), 2, 0), Char())
                        .DateControl_9 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(8), 2, 0), Char())
                        .DateControl_10 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(9), 2, 0), Char())
                        .DateControl_11 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(10), 2, 0), Char())
                        .DateControl_12 = CType(QSSHPNET.VarToHPUnsignedNum(DateControl(11), 2, 0), Char())
                        If Not GlMode Is Nothing Then
                            .GlMode = CType(QSSHPNET.VBStrToHPStr(GlMode.PadRight(2), 2), Char())
                        Else
                            .GlMode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Dates use VBDateToCOMP here rather than the unsigned converter used for
                        ' QDBI.
                        .DateAdded = CType(QSSHPNET.VBDateToCOMP(DateAdded), Char())
                        .DateChged = CType(QSSHPNET.VBDateToCOMP(DateChged), Char())
                        ' Operator ids are four characters in this layout, and a Nothing id
                        ' becomes four blanks.
                        If Not OprIdAdd Is Nothing Then
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4), Char())
                        Else
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Not OprIdChg Is Nothing Then
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4), Char())
                        Else
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' The timestamp goes through VarToCOMP with 8 and 0, the same arguments
                        ' the QDBI branch gives VarToHPUnsignedNum.
                        .TimeStamp = CType(QSSHPNET.VarToCOMP(TimeStamp, 8, 0), Char())
                        ' Offset and asset accounts are 40 characters here, matching this layout's
                        ' account-class width.
                        If Not AdjOffsetAcct Is Nothing Then
                            .AdjOffsetAcct = CType(QSSHPNET.VBStrToHPStr(AdjOffsetAcct.PadRight(40), 40), Char())
                        Else
                            .AdjOffsetAcct = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not RecOffsetAcct Is Nothing Then
                            .RecOffsetAcct = CType(QSSHPNET.VBStrToHPStr(RecOffsetAcct.PadRight(40), 40), Char())
                        Else
                            .RecOffsetAcct = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not SkOffsetAcct Is Nothing Then
                            .SkOffsetAcct = CType(QSSHPNET.VBStrToHPStr(SkOffsetAcct.PadRight(40), 40), Char())
                        Else
                            .SkOffsetAcct = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If Not AssetAcct Is Nothing Then
                            .AssetAcct = CType(QSSHPNET.VBStrToHPStr(AssetAcct.PadRight(40), 40), Char())
                        Else
                            .AssetAcct = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If

                        ' As in the QDBI branch, the final string comes from the buffer's own
                        ' AsString.
                        strReturn = sHPInt.AsString
                    End With
                Catch excpt As Exception
                    ' Reporting matches the QDBI branch: the dialog is shown, then the error is
                    ' raised again with identical text.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End If


            ' This line is reached only when the chosen branch finished without an exception, so
            ' strReturn has always been set by this point.
            Return strReturn

        End Function
    End Structure
End Class
