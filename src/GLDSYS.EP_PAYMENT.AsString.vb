' Serializes one EP_PAYMENT record into a single string in one of two layouts, picked by the
' format name the caller passes. "QDBI" fills the member sQDBIInt; any other name, including an
' empty one, fills sHPInt. Each structure field is converted by a QSSHPNET helper into its slot in
' that member, and the member's own AsString builds the result. The two layouts do not hold the
' same set of fields and give several shared fields different widths or converters. Any conversion
' failure shows a message box and is then thrown to the caller as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
#Region " EP_PAYMENT "
    Partial Public Structure EP_PAYMENT
        Implements TELTANORNetBase.IMasterfileRetriever
#Region " Public Function AsString(DataFormatString as string) as String "
        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString. It does not build the string itself: it copies
        ''' every field into sQDBIInt or sHPInt, then returns that member's AsString. The chosen
        ''' member still holds the last converted values after the call returns.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sFormatString As String
            ' Trimming and upper-casing make the match forgiving. For example, " qdbi " becomes
            ' "QDBI" and takes the first branch, while "HP", "xyz" or "" all fall to Case Else.
            sFormatString = Trim(UCase(DataFormatString))
            Select Case sFormatString
                ' QDBI layout. Besides the fields shared with the default layout, it writes SeqNo.
                ' It does not write DiNo, ViDi, ViInv or any XDd field.
                Case "QDBI"
                    Try
                        ' Inside the With, a leading dot refers to a member of sQDBIInt. A bare
                        ' name such as RefDist is this structure's own field.
                        With sQDBIInt
                            If RefDist IsNot Nothing Then
                                ' In this layout RefDist is padded to 3 characters and passed
                                ' through InflateString with "0" and False. The default layout
                                ' writes it as a plain 2-character string. A null RefDist still
                                ' yields a 3-blank input, so the slot keeps its width.
                                .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                            Else
                                .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If RefYear IsNot Nothing Then
                                ' RefYear and YrNo are 4 characters here and go through
                                ' VBStrToQDBIYear with the "XXXX" argument. In the default layout
                                ' both are 2-character plain strings.
                                .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                            Else
                                .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If No IsNot Nothing Then
                                ' Each text field follows one pattern. The value is padded on the
                                ' right with spaces to the width that is also passed to
                                ' VBStrToHPStr, and a null becomes Space(width). For example, No =
                                ' "123" is sent as "123   " with width 6. PadRight only lengthens,
                                ' so a value longer than the width reaches the converter
                                ' unshortened.
                                .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                            Else
                                .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' Every date in this layout, including DateEnt, DatePaid, InvDate,
                            ' PaymentDueDate and AuditDate, goes through VBDateToHPUnsignedNum.
                            ' Date fields have no null branch and are passed as they are.
                            .DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt)
                            If Status IsNot Nothing Then
                                .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2)
                            Else
                                .Status = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)
                            If WrNo IsNot Nothing Then
                                .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                            Else
                                .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .InvDate = QSSHPNET.VBDateToHPUnsignedNum(InvDate)
                            If InvNo IsNot Nothing Then
                                ' InvNo is the widest text field at 30 characters. Its width is
                                ' the same in both layouts.
                                .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
                            Else
                                .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Liq, Amount, UAmount and ReconAmount all go through
                            ' VarToQDBISignedNum with the arguments 13 and 2. The default layout
                            ' passes the same pair to VarToCOMP3.
                            .Liq = QSSHPNET.VarToQDBISignedNum(Liq, 13, 2)
                            .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
                            ' Batch uses the unsigned converter with 4 and 0, and SeqNo does the
                            ' same further down.
                            .Batch = QSSHPNET.VarToHPUnsignedNum(Batch, 4, 0)
                            If Flag IsNot Nothing Then
                                .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
                            Else
                                .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Hold IsNot Nothing Then
                                .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
                            Else
                                .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The parentheses around UTrate only wrap the value. This layout
                            ' passes 2 and 4, while the default layout passes 1 and 3 to
                            ' VarToCOMP.
                            .UTrate = QSSHPNET.VarToQDBISignedNum((UTrate), 2, 4)
                            .UAmount = QSSHPNET.VarToQDBISignedNum(UAmount, 13, 2)
                            If UOb4 IsNot Nothing Then
                                .UOb4 = QSSHPNET.VBStrToHPStr(UOb4.PadRight(8), 8)
                            Else
                                .UOb4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If UOb2 IsNot Nothing Then
                                .UOb2 = QSSHPNET.VBStrToHPStr(UOb2.PadRight(8), 8)
                            Else
                                .UOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Em1099 IsNot Nothing Then
                                .Em1099 = QSSHPNET.VBStrToHPStr(Em1099.PadRight(2), 2)
                            Else
                                .Em1099 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .ReconAmount = QSSHPNET.VarToQDBISignedNum(ReconAmount, 13, 2)
                            If ReconObject IsNot Nothing Then
                                .ReconObject = QSSHPNET.VBStrToHPStr(ReconObject.PadRight(8), 8)
                            Else
                                .ReconObject = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' DiscountPct gets 2 and 2 here, while the default layout passes 0 and
                            ' 2. A change to one pair does not carry over to the other.
                            .DiscountPct = QSSHPNET.VarToQDBISignedNum(DiscountPct, 2, 2)
                            If OverrideTrans IsNot Nothing Then
                                .OverrideTrans = QSSHPNET.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
                            Else
                                .OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Velposted IsNot Nothing Then
                                .Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
                            Else
                                .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DiscountFlag IsNot Nothing Then
                                .DiscountFlag = QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
                            Else
                                .DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Filler IsNot Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' ViVe and VeAddrNo are the only vendor fields this layout writes.
                            ' ViDi and ViInv are left as whatever sQDBIInt already holds.
                            If ViVe IsNot Nothing Then
                                .ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6)
                            Else
                                .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If VeAddrNo IsNot Nothing Then
                                .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                            Else
                                .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
                            If DescRfu IsNot Nothing Then
                                ' DescRfu is 20 characters in this layout but only 1 in the
                                ' default layout. The same field value therefore produces
                                ' differently sized slots.
                                .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(20), 20)
                            Else
                                .DescRfu = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            If AuditId IsNot Nothing Then
                                ' AuditId is 8 characters here and 4 in the default layout.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' AuditTime goes through the unsigned converter with 8 and 0, where
                            ' the default layout uses VarToCOMP with the same arguments.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' SeqNo exists only in this layout. The default branch never reads it.
                            .SeqNo = QSSHPNET.VarToHPUnsignedNum(SeqNo, 4, 0)
                            ' The returned text is whatever sQDBIInt.AsString produces from the
                            ' values assigned above. No assignment in this branch sets the result.
                            AsString = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The dialog blocks until it is dismissed, so this path needs an
                        ' interactive session. The thrown ApplicationException repeats the same
                        ' text, including the stack trace as text, but does not carry the original
                        ' exception as its inner exception.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>EP_PAYMENT." & _
                        "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>EP_PAYMENT." & _
                        "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Default layout, used for every format name other than "QDBI", including an empty
                ' one.
                Case Else
                    Try
                        ' From here on, a leading dot refers to a member of sHPInt, not sQDBIInt.
                        With sHPInt
                            If RefDist IsNot Nothing Then
                                ' This layout uses a plain 2-character RefDist, with no
                                ' InflateString step.
                                .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                            Else
                                .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RefYear IsNot Nothing Then
                                .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                            Else
                                .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If No IsNot Nothing Then
                                .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' DiNo appears only in this layout. A null DiNo becomes two spaces.
                            If DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                            Else
                                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' DateEnt, DatePaid, InvDate and AuditDate go through VBDateToCOMP
                            ' here. PaymentDueDate and XDdAuditDate still use
                            ' VBDateToHPUnsignedNum.
                            .DateEnt = QSSHPNET.VBDateToCOMP(DateEnt)
                            If Status IsNot Nothing Then
                                .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2)
                            Else
                                .Status = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)
                            If WrNo IsNot Nothing Then
                                .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                            Else
                                .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .InvDate = QSSHPNET.VBDateToCOMP(InvDate)
                            If InvNo IsNot Nothing Then
                                .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
                            Else
                                .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' The money fields use VarToCOMP3. Batch, UTrate, DiscountPct and
                            ' AuditTime use VarToCOMP, each with its own pair of numbers.
                            .Liq = QSSHPNET.VarToCOMP3(Liq, 13, 2)
                            .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
                            .Batch = QSSHPNET.VarToCOMP(Batch, 4, 0)
                            If Flag IsNot Nothing Then
                                .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
                            Else
                                .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Hold IsNot Nothing Then
                                .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
                            Else
                                .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' UTrate takes 1 and 3 here, compared with 2 and 4 in the QDBI branch.
                            .UTrate = QSSHPNET.VarToCOMP((UTrate), 1, 3)
                            .UAmount = QSSHPNET.VarToCOMP3(UAmount, 13, 2)
                            If UOb4 IsNot Nothing Then
                                .UOb4 = QSSHPNET.VBStrToHPStr(UOb4.PadRight(8), 8)
                            Else
                                .UOb4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If UOb2 IsNot Nothing Then
                                .UOb2 = QSSHPNET.VBStrToHPStr(UOb2.PadRight(8), 8)
                            Else
                                .UOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Em1099 IsNot Nothing Then
                                .Em1099 = QSSHPNET.VBStrToHPStr(Em1099.PadRight(2), 2)
                            Else
                                .Em1099 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .ReconAmount = QSSHPNET.VarToCOMP3(ReconAmount, 13, 2)
                            If ReconObject IsNot Nothing Then
                                .ReconObject = QSSHPNET.VBStrToHPStr(ReconObject.PadRight(8), 8)
                            Else
                                .ReconObject = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .DiscountPct = QSSHPNET.VarToCOMP((DiscountPct), 0, 2)
                            If OverrideTrans IsNot Nothing Then
                                .OverrideTrans = QSSHPNET.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
                            Else
                                .OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Velposted IsNot Nothing Then
                                .Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
                            Else
                                .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DiscountFlag IsNot Nothing Then
                                .DiscountFlag = QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
                            Else
                                .DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Filler IsNot Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' ViDi and ViInv are written only in this layout, at 2 and 30
                            ' characters. ViVe sits between them at 6 characters.
                            If ViDi IsNot Nothing Then
                                .ViDi = QSSHPNET.VBStrToHPStr(ViDi.PadRight(2), 2)
                            Else
                                .ViDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If ViVe IsNot Nothing Then
                                .ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6)
                            Else
                                .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If ViInv IsNot Nothing Then
                                .ViInv = QSSHPNET.VBStrToHPStr(ViInv.PadRight(30), 30)
                            Else
                                .ViInv = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If VeAddrNo IsNot Nothing Then
                                .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                            Else
                                .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Unlike the other dates in this branch, PaymentDueDate uses the same
                            ' converter as in the QDBI branch.
                            .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
                            ' The XDd group (status, audit id, audit date and audit time) exists
                            ' only in this layout. Its fields are written in that order, just
                            ' before DescRfu.
                            If XDdStatus IsNot Nothing Then
                                .XDdStatus = QSSHPNET.VBStrToHPStr(XDdStatus.PadRight(1), 1)
                            Else
                                .XDdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If XDdAuditId IsNot Nothing Then
                                .XDdAuditId = QSSHPNET.VBStrToHPStr(XDdAuditId.PadRight(4), 4)
                            Else
                                .XDdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .XDdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(XDdAuditDate)
                            ' XDdAuditTime passes 6 and 0 to the unsigned converter, while
                            ' AuditTime below passes 8 and 0 to VarToCOMP.
                            .XDdAuditTime = QSSHPNET.VarToHPUnsignedNum(XDdAuditTime, 6, 0)
                            If DescRfu IsNot Nothing Then
                                .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(1), 1)
                            Else
                                .DescRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' AuditDate here uses VBDateToCOMP, not the converter used for
                            ' XDdAuditDate just above.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            ' The result is built from sHPInt after all of its slots have been
                            ' assigned. The sQDBIInt member is left untouched on this path.
                            AsString = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The error handling matches the QDBI branch. The message box text and the
                        ' exception text are identical, so the caller sees only an
                        ' ApplicationException whose message embeds the original message and stack
                        ' trace.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>EP_PAYMENT." & _
                        "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>EP_PAYMENT." & _
                        "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
#End Region
    End Structure
#End Region
End Class
