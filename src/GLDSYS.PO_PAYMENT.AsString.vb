' Builds one fixed-width record string from the PO_PAYMENT values, in one of two field layouts
' picked by the format argument: "QDBI" or anything else. The QDBI layout assigns 33 fields; the
' other assigns 38. Each branch copies every value into its own working record (sQDBIInt or
' sHPInt) and converts it with a QSSHPNET helper. It then returns that record's own AsString.
' String fields are right-padded to a fixed width first, and Nothing becomes the same number of
' spaces. A failure in either branch shows a message box and then throws an ApplicationException
' that carries the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class GLDSYS

    Partial Public Structure PO_PAYMENT
        Implements TELTANORNetBase.IMasterfileRetriever

        'these strings are the block retrieval strings for qdbi (according to doc) - you can change these
        '  be carefult if one changes a structure like this one, one should change all like structure
        '  in the various places depending on type (CLR/API), and need the string (QDBI/Sequal), etc.

        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Record PO_PAYMENT from GLDSYS consists of 38 fiels

            Dim s As String
            Dim myval As String
            ' Trimming and upper-casing the argument means " qdbi " also selects the QDBI layout.
            ' Any other value, including an empty one, falls through to the second layout, so a
            ' typo silently produces the other record shape rather than an error.
            myval = Trim(UCase(DataFormatString))
            If myval = "QDBI" Then
                Try
                    ' The working record is filled in place and only read back at the end of the
                    ' branch, so its fields keep the values of the last call until overwritten.
                    With sQDBIInt
                        'fields in number by file structure
                        If Not RefDist Is Nothing Then
                            ' RefDist is 3 wide here and goes through InflateString with a "0"
                            ' argument, while the other layout uses VBStrToHPStr at width 2. Any
                            ' width change must be made in both the padding and the width
                            ' argument.
                            .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                        Else
                            .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        'QDBI Year
                        If Not RefYear Is Nothing Then
                            ' RefYear is padded to 4 and converted with VBStrToQDBIYear and the
                            ' pattern "XXXX". The other layout treats it as a plain 2-wide string.
                            .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        Else
                            .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If

                        ' Padding happens before conversion. For example, "123" becomes "123   "
                        ' at width 6. PadRight never shortens, so a 9-character value passed here
                        ' stays 9 long, and what happens to the excess is decided by VBStrToHPStr.
                        ' A Nothing value and an empty string both end up as 6 spaces, so the two
                        ' are indistinguishable in the output.
                        If Not No Is Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Line Is Nothing Then
                            .Line = QSSHPNET.VBStrToHPStr(Line.PadRight(4), 4)
                        Else
                            .Line = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Date fields in this layout go through VBDateToHPUnsignedNum. The same
                        ' fields in the other layout use VBDateToCOMP, so the two records encode
                        ' dates differently.
                        .DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt)
                        If Not Status Is Nothing Then
                            .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2)
                        Else
                            .Status = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        .DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)
                        If Not WrNo Is Nothing Then
                            .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        .InvDate = QSSHPNET.VBDateToHPUnsignedNum(InvDate)
                        If Not InvNo Is Nothing Then
                            .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
                        Else
                            .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The money fields take (13, 2) as size arguments in both layouts. Here
                        ' they go through VarToQDBISignedNum, while the other layout uses
                        ' VarToCOMP3.
                        .Liq = QSSHPNET.VarToQDBISignedNum(Liq, 13, 2)
                        .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
                        ' Batch is the only unsigned numeric here apart from AuditTime. It takes
                        ' (4, 0) in both layouts.
                        .Batch = QSSHPNET.VarToHPUnsignedNum(Batch, 4, 0)
                        If Not Flag Is Nothing Then
                            .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
                        Else
                            .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Hold Is Nothing Then
                            .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
                        Else
                            .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' UTrate gets (2, 4) in this layout but (1, 3) in the other. Changing one
                        ' pair does not change the other.
                        .UTrate = QSSHPNET.VarToQDBISignedNum(UTrate, 2, 4)
                        .UAmount = QSSHPNET.VarToQDBISignedNum(UAmount, 13, 2)
                        If Not UOb4 Is Nothing Then
                            .UOb4 = QSSHPNET.VBStrToHPStr(UOb4.PadRight(8), 8)
                        Else
                            .UOb4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If Not UOb2 Is Nothing Then
                            .UOb2 = QSSHPNET.VBStrToHPStr(UOb2.PadRight(8), 8)
                        Else
                            .UOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If Not Pm1099 Is Nothing Then
                            .Pm1099 = QSSHPNET.VBStrToHPStr(Pm1099.PadRight(2), 2)
                        Else
                            .Pm1099 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' DiscountPct gets (2, 2) here against (0, 2) in the other layout.
                        .DiscountPct = QSSHPNET.VarToQDBISignedNum(DiscountPct, 2, 2)
                        If Not OverrideTrans Is Nothing Then
                            .OverrideTrans = QSSHPNET.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
                        Else
                            .OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Velposted Is Nothing Then
                            .Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
                        Else
                            .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not DiscountFlag Is Nothing Then
                            .DiscountFlag = QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
                        Else
                            .DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Filler is still copied from the structure's own Filler value rather than
                        ' forced to blank, so whatever a caller stores there reaches the record.
                        If Not Filler Is Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' This layout goes straight from Filler to ViVe. ViDi and ViInv exist only
                        ' in the other layout, so values set in them are dropped when "QDBI" is
                        ' requested.
                        If Not ViVe Is Nothing Then
                            .ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6)
                        Else
                            .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' PaymentDueDate and AuditDate use the same date conversion as the other
                        ' dates in this branch.
                        .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        ' AuditId is 8 wide in this layout but 4 wide in the other, so the same
                        ' value can fit here and be too long there.
                        If Not AuditId Is Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' AuditTime takes (8, 0) in both layouts. Here it is converted with
                        ' VarToHPUnsignedNum, while the other layout uses VarToCOMP.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' DescRfu (20 wide) and SeqNo (4 wide) appear only in this layout. The XDd
                        ' fields and Rfu appear only in the other.
                        If Not DescRfu Is Nothing Then
                            .DescRfu = QSSHPNET.VBStrToHPStr(DescRfu.PadRight(20), 20)
                        Else
                            .DescRfu = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If

                        If Not SeqNo Is Nothing Then
                            .SeqNo = QSSHPNET.VBStrToHPStr(SeqNo.PadRight(4), 4)
                        Else
                            .SeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' The returned text comes entirely from the working record's own AsString,
                        ' so the field order and total length are fixed by that record's
                        ' definition, not by the order of assignments above.
                        s = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box comes first and blocks until dismissed, then the rethrow
                    ' happens. The new exception holds the original details only as text in its
                    ' message, not as an InnerException.
                    MsgBox("Error in public AsString.  " &
                  "Class>" & "GLDSYS" & " and structure>" & "PO_PAYMENT" & ".  " &
                  "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  " &
                  "Class>" & "GLDSYS" & " and structure>" & "PO_PAYMENT" & ".  " &
                  "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else  'one is bad this one is good - just want no default  - else is also the routine for getting SQL
                ' This branch serves every format other than QDBI. It writes into sHPInt and uses
                ' the COMP-style helpers for most dates and numbers.
                Try
                    With sHPInt
                        'Default structure fields ---------------------------------------
                        'fields in number by file structure
                        If Not RefDist Is Nothing Then
                            ' RefDist and RefYear are plain 2-wide strings here, unlike the 3-wide
                            ' zero-filled and 4-wide year forms in the QDBI layout.
                            .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RefYear Is Nothing Then
                            .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                        Else
                            .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not No Is Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Line Is Nothing Then
                            .Line = QSSHPNET.VBStrToHPStr(Line.PadRight(4), 4)
                        Else
                            .Line = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Most date fields here go through VBDateToCOMP.
                        .DateEnt = QSSHPNET.VBDateToCOMP(DateEnt)
                        If Not Status Is Nothing Then
                            .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2)
                        Else
                            .Status = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)
                        If Not WrNo Is Nothing Then
                            .WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .InvDate = QSSHPNET.VBDateToCOMP(InvDate)
                        If Not InvNo Is Nothing Then
                            .InvNo = QSSHPNET.VBStrToHPStr(InvNo.PadRight(30), 30)
                        Else
                            .InvNo = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' Liq, Amount and UAmount use VarToCOMP3 with (13, 2). Batch, UTrate,
                        ' DiscountPct and AuditTime use VarToCOMP with their own size pairs.
                        .Liq = QSSHPNET.VarToCOMP3(Liq, 13, 2)
                        .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
                        .Batch = QSSHPNET.VarToCOMP(Batch, 4, 0)
                        If Not Flag Is Nothing Then
                            .Flag = QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1)
                        Else
                            .Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Hold Is Nothing Then
                            .Hold = QSSHPNET.VBStrToHPStr(Hold.PadRight(1), 1)
                        Else
                            .Hold = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' UTrate's pair (1, 3) differs from the (2, 4) of the QDBI layout.
                        .UTrate = QSSHPNET.VarToCOMP(UTrate, 1, 3)
                        .UAmount = QSSHPNET.VarToCOMP3(UAmount, 13, 2)
                        If Not UOb4 Is Nothing Then
                            .UOb4 = QSSHPNET.VBStrToHPStr(UOb4.PadRight(8), 8)
                        Else
                            .UOb4 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not UOb2 Is Nothing Then
                            .UOb2 = QSSHPNET.VBStrToHPStr(UOb2.PadRight(8), 8)
                        Else
                            .UOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Pm1099 Is Nothing Then
                            .Pm1099 = QSSHPNET.VBStrToHPStr(Pm1099.PadRight(2), 2)
                        Else
                            .Pm1099 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' DiscountPct takes (0, 2) here, against (2, 2) in the QDBI layout.
                        .DiscountPct = QSSHPNET.VarToCOMP(DiscountPct, 0, 2)
                        If Not OverrideTrans Is Nothing Then
                            .OverrideTrans = QSSHPNET.VBStrToHPStr(OverrideTrans.PadRight(1), 1)
                        Else
                            .OverrideTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Velposted Is Nothing Then
                            .Velposted = QSSHPNET.VBStrToHPStr(Velposted.PadRight(1), 1)
                        Else
                            .Velposted = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not DiscountFlag Is Nothing Then
                            .DiscountFlag = QSSHPNET.VBStrToHPStr(DiscountFlag.PadRight(1), 1)
                        Else
                            .DiscountFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Filler Is Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' ViDi is written only in this layout, at width 2. A Nothing value becomes
                        ' 2 spaces.
                        If Not ViDi Is Nothing Then
                            .ViDi = QSSHPNET.VBStrToHPStr(ViDi.PadRight(2), 2)
                        Else
                            .ViDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not ViVe Is Nothing Then
                            .ViVe = QSSHPNET.VBStrToHPStr(ViVe.PadRight(6), 6)
                        Else
                            .ViVe = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' ViInv matches InvNo's width of 30, and like it is padded and
                        ' blank-filled when Nothing.
                        If Not ViInv Is Nothing Then
                            .ViInv = QSSHPNET.VBStrToHPStr(ViInv.PadRight(30), 30)
                        Else
                            .ViInv = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PaymentDueDate uses VBDateToHPUnsignedNum, unlike DateEnt, DatePaid,
                        ' InvDate and AuditDate in this branch, which use VBDateToCOMP.
                        .PaymentDueDate = QSSHPNET.VBDateToHPUnsignedNum(PaymentDueDate)
                        ' The XDd group (status 1 wide, audit id 4 wide, audit date, audit time)
                        ' exists only in this layout. Its time takes (6, 0) through
                        ' VarToHPUnsignedNum, while the later AuditTime takes (8, 0) through
                        ' VarToCOMP.
                        If Not XDdStatus Is Nothing Then
                            .XDdStatus = QSSHPNET.VBStrToHPStr(XDdStatus.PadRight(1), 1)
                        Else
                            .XDdStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not XDdAuditId Is Nothing Then
                            .XDdAuditId = QSSHPNET.VBStrToHPStr(XDdAuditId.PadRight(4), 4)
                        Else
                            .XDdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .XDdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(XDdAuditDate)
                        .XDdAuditTime = QSSHPNET.VarToHPUnsignedNum(XDdAuditTime, 6, 0)
                        ' Rfu is a single character, blank when Nothing. It is separate from the
                        ' 20-wide DescRfu of the QDBI layout.
                        If Not Rfu Is Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(1), 1)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' AuditDate here uses VBDateToCOMP, while the XDd audit date just above
                        ' uses VBDateToHPUnsignedNum.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        ' AuditId is padded to only 4 here, so a longer id (fine at width 8 in the
                        ' QDBI layout) reaches VBStrToHPStr longer than the width it is given.
                        If Not AuditId Is Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        ' As in the QDBI branch, the result is whatever sHPInt produces from the
                        ' fields just written.
                        s = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  " &
                 "Class>" & "GLDSYS" & " and structure>" & "PO_PAYMENT" & ".  " &
                 "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  " &
                 "Class>" & "GLDSYS" & " and structure>" & "PO_PAYMENT" & ".  " &
                 "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' s is set only at the end of one of the two Try blocks. Any exception leaves through
            ' a Throw, so this line is reached only after a successful conversion.
            Return s

            'take the format type (CLR/API)
            '    take the masterfile type (T1/dictionary)
            '      1. There is a structure defined in the CLR for this structure type
            '      2. There is a a stucture defined as a stucture in C++ for this masterfile
            '      3. The fields of the structure have a one to one correlation to the fields
            '          in the dictionary.  DO NOT MISS IT, as this is from the block read

        End Function

    End Structure

End Class
