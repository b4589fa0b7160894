' Rebuilds a PAY_VOUCHER record from a raw string in one of two source layouts, then hands it out
' through the IMasterfileRetriever interface. FromString chooses the layout from the format string
' and parses the text into a layout-specific structure held on this instance (sQDBIInt or sHPInt).
' It then copies every field into a new PAY_VOUCHER, running each one through a
' TELTANORNetBase.QSSHPNET helper suited to its stored type. StringToObject and ObjectToString are
' the interface entry points; they pass the format string through unchanged to FromString and
' AsString. Parsing and the field copy happen in one call, so callers need no setup beyond
' supplying matching text and format.
Option Explicit On
Partial Public Class GLDSYS
    Partial Public Structure PAY_VOUCHER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new PAY_VOUCHER rather than filling Me. It does write the parsed layout
        ''' structure back into this instance's sQDBIInt or sHPInt member as a side effect, so that
        ''' member holds the last parsed record until the next call. Any failure in parsing or in a
        ''' converter helper is reported and rethrown as an ApplicationException (see the Catch
        ''' block).
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PAY_VOUCHER
            'Purpose:   To create this object as populated by str.

            Try

                ' Every field not assigned in the chosen branch keeps whatever this constructor
                ' gives it. For example, the QDBI branch never sets XDdStatus, XDdAuditId,
                ' XDdAuditDate or XDdAuditTime.
                Dim temp As New PAY_VOUCHER(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " also
                ' selects the QDBI layout. Any other value goes to the Case Else layout, including
                ' a misspelled name, and is parsed there without any error about the format
                ' itself.
                Select Case Trim(UCase(DataFormatString))
                    ' QDBI layout: dates are read as unsigned numbers and amounts as signed
                    ' numbers. Several result fields have no column of their own and are filled
                    ' from other source fields.
                    Case "QDBI"
                        'parse the data into the sQDBIInt object
                        sQDBIInt = sQDBIInt.FromString(str)

                        'now, since the structures are "identical clones", extract all the data into the result
                        '(you can take this out to speed things up, but you will lose "structure cloning" -- so keep this in
                        'while things are under development, it is alot easier to keep things in synch)
                        temp.RefDist = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        ' The year goes through a QDBI-specific year converter with "XX" as its
                        ' second argument, unlike the plain string copy used for RefYear in the
                        ' other layout.
                        temp.RefYear = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        temp.No = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.No)
                        ' DiNo is filled from the same RefDist source and with the same
                        ' DeflateString arguments as RefDist above. In this layout the two result
                        ' fields therefore always hold equal values.
                        temp.DiNo = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        ' YrNo repeats the RefYear conversion, so YrNo and RefYear match in every
                        ' QDBI record.
                        temp.YrNo = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        ' All dates in this branch go through HPUnsignedNumToVBDate: DateEnt,
                        ' DatePaid, InvDate, PaymentDueDate and AuditDate.
                        temp.DateEnt = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateEnt)
                        temp.DatePaid = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DatePaid)
                        temp.WrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.WrNo)
                        temp.InvDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.InvDate)
                        temp.InvNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.InvNo)
                        temp.VeNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.VeNo)
                        temp.Acctclass1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass1)
                        ' Amount1 through Amount4 and UAmount(0) through UAmount(3) all pass 2 as
                        ' the second argument. DiscountPct also passes 2, but the UTrate values
                        ' pass 4, so keep each field's argument as written when adding fields.
                        temp.Amount1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount1, 2)
                        temp.Acctclass2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass2)
                        temp.Amount2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount2, 2)
                        temp.Acctclass3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass3)
                        temp.Amount3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount3, 2)
                        temp.Acctclass4 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass4)
                        temp.Amount4 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount4, 2)
                        ' Batch is read as an unsigned number with 0 passed as the second
                        ' argument, the same call used for AuditTime at the end of this branch.
                        temp.Batch = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Batch, 0)
                        temp.Flag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Flag)
                        temp.Hold = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Hold)
                        temp.TransSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TransSeq)
                        ' The source stores each repeating group as four separately named members,
                        ' _1 to _4. Each one is copied into slots 0 to 3 of the matching result
                        ' array, so member _n lands in index n-1.
                        temp.UFlag(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_1)
                        temp.UFlag(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_2)
                        temp.UFlag(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_3)
                        temp.UFlag(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_4)
                        ' The tax rates pass 4 here but 3 in the other layout's COMPToVar calls.
                        ' The two branches are not interchangeable field by field.
                        temp.UTrate(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_1, 4)
                        temp.UTrate(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_2, 4)
                        temp.UTrate(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_3, 4)
                        temp.UTrate(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_4, 4)
                        temp.UAmount(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_1, 2)
                        temp.UAmount(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_2, 2)
                        temp.UAmount(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_3, 2)
                        temp.UAmount(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_4, 2)
                        temp.UOb41 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb41)
                        temp.UOb21 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb21)
                        temp.UOb42 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb42)
                        temp.UOb22 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb22)
                        temp.UOb43 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb43)
                        temp.UOb23 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb23)
                        temp.UOb44 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb44)
                        temp.UOb24 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UOb24)
                        temp.Pv1099(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Pv1099_1)
                        temp.Pv1099(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Pv1099_2)
                        temp.Pv1099(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Pv1099_3)
                        temp.Pv1099(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Pv1099_4)
                        temp.DiscountPct = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DiscountPct, 2)
                        temp.OverrideTrans(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_1)
                        temp.OverrideTrans(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_2)
                        temp.OverrideTrans(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_3)
                        temp.OverrideTrans(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_4)
                        temp.Velposted(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_1)
                        temp.Velposted(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_2)
                        temp.Velposted(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_3)
                        temp.Velposted(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_4)
                        temp.DiscountFlag(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_1)
                        temp.DiscountFlag(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_2)
                        temp.DiscountFlag(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_3)
                        temp.DiscountFlag(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_4)
                        temp.AcctDesc(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AcctDesc_1)
                        temp.AcctDesc(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AcctDesc_2)
                        temp.AcctDesc(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AcctDesc_3)
                        temp.AcctDesc(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AcctDesc_4)
                        ' ViDi, ViVe and ViInv have no QDBI columns of their own. They are copied
                        ' from RefDist, VeNo and InvNo with the same calls used for those fields
                        ' above, so each pair always matches.
                        temp.ViDi = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        temp.ViVe = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.VeNo)
                        temp.ViInv = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.InvNo)
                        temp.VeAddrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddrNo)
                        temp.LocalUse = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.LocalUse)
                        temp.SeparateCheckFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SeparateCheckFlag)
                        temp.PaymentDueDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PaymentDueDate)
                        temp.DescRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DescRfu)
                        ' AuditDate, AuditId and AuditTime close this branch. Unlike the other
                        ' layout, there is no XDd audit group to read here.
                        temp.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        temp.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        temp.AuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    ' Default layout: most text fields are plain string copies, and amounts are
                    ' decoded with COMP3ToVar. Every result field, including DiNo, YrNo, ViDi,
                    ' ViVe and ViInv, is read from its own source member.
                    Case Else
                        'parse the data into the sHPInt object
                        sHPInt = sHPInt.FromString(str)

                        'now, since the structures are "identical clones", extract all the data into the result
                        '(you can take this out to speed things up, but you will lose "structure cloning" -- so keep this in
                        'while things are under development, it is alot easier to keep things in synch)
                        temp.RefDist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RefDist)
                        ' RefYear is copied as a plain string here, with no year conversion and no
                        ' "XX" argument as in the QDBI branch.
                        temp.RefYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
                        temp.No = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.No)
                        temp.DiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        temp.YrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        ' DateEnt, DatePaid, InvDate and AuditDate use COMPToVBDate in this
                        ' layout. PaymentDueDate and XDdAuditDate below use HPUnsignedNumToVBDate,
                        ' so the date converter must be chosen per field, not per layout.
                        temp.DateEnt = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DateEnt)
                        temp.DatePaid = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DatePaid)
                        temp.WrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.WrNo)
                        temp.InvDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.InvDate)
                        temp.InvNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.InvNo)
                        temp.VeNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.VeNo)
                        temp.Acctclass1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Acctclass1)
                        ' All eight amount fields call COMP3ToVar with the same 13 and 2
                        ' arguments. A new amount field should use the same pair, or its values
                        ' will not line up with the others.
                        temp.Amount1 = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Amount1, 13, 2)
                        temp.Acctclass2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Acctclass2)
                        temp.Amount2 = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Amount2, 13, 2)
                        temp.Acctclass3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Acctclass3)
                        temp.Amount3 = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Amount3, 13, 2)
                        temp.Acctclass4 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Acctclass4)
                        temp.Amount4 = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Amount4, 13, 2)
                        ' Batch and AuditTime go through COMPToVar with 0. UTrate uses 3 and
                        ' DiscountPct uses 2 with the same function.
                        temp.Batch = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.Batch, 0)
                        temp.Flag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Flag)
                        temp.Hold = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Hold)
                        temp.TransSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.TransSeq)
                        temp.UFlag(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UFlag_1)
                        temp.UFlag(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UFlag_2)
                        temp.UFlag(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UFlag_3)
                        temp.UFlag(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UFlag_4)
                        ' The four rate slots follow the same _1 to _4 to index 0 to 3 mapping as
                        ' the other repeating groups.
                        temp.UTrate(0) = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.UTrate_1, 3)
                        temp.UTrate(1) = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.UTrate_2, 3)
                        temp.UTrate(2) = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.UTrate_3, 3)
                        temp.UTrate(3) = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.UTrate_4, 3)
                        temp.UAmount(0) = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.UAmount_1, 13, 2)
                        temp.UAmount(1) = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.UAmount_2, 13, 2)
                        temp.UAmount(2) = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.UAmount_3, 13, 2)
                        temp.UAmount(3) = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.UAmount_4, 13, 2)
                        temp.UOb41 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb41)
                        temp.UOb21 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb21)
                        temp.UOb42 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb42)
                        temp.UOb22 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb22)
                        temp.UOb43 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb43)
                        temp.UOb23 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb23)
                        temp.UOb44 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb44)
                        temp.UOb24 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UOb24)
                        temp.Pv1099(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Pv1099_1)
                        temp.Pv1099(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Pv1099_2)
                        temp.Pv1099(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Pv1099_3)
                        temp.Pv1099(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Pv1099_4)
                        ' DiscountPct uses COMPToVar here, where the QDBI branch uses
                        ' QDBISignedNumToVar with the same argument 2.
                        temp.DiscountPct = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.DiscountPct, 2)
                        temp.OverrideTrans(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_1)
                        temp.OverrideTrans(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_2)
                        temp.OverrideTrans(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_3)
                        temp.OverrideTrans(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_4)
                        temp.Velposted(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Velposted_1)
                        temp.Velposted(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Velposted_2)
                        temp.Velposted(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Velposted_3)
                        temp.Velposted(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Velposted_4)
                        temp.DiscountFlag(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_1)
                        temp.DiscountFlag(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_2)
                        temp.DiscountFlag(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_3)
                        temp.DiscountFlag(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_4)
                        temp.AcctDesc(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AcctDesc_1)
                        temp.AcctDesc(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AcctDesc_2)
                        temp.AcctDesc(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AcctDesc_3)
                        temp.AcctDesc(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AcctDesc_4)
                        temp.ViDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.ViDi)
                        temp.ViVe = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.ViVe)
                        temp.ViInv = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.ViInv)
                        temp.VeAddrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.VeAddrNo)
                        temp.LocalUse = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.LocalUse)
                        temp.SeparateCheckFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SeparateCheckFlag)
                        ' PaymentDueDate is read with the unsigned-number date converter, not
                        ' COMPToVBDate, even in this layout.
                        temp.PaymentDueDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sHPInt.PaymentDueDate)
                        ' The XDd audit group is filled only in this branch. For QDBI input these
                        ' four fields keep their constructor values.
                        temp.XDdStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.XDdStatus)
                        temp.XDdAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.XDdAuditId)
                        temp.XDdAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sHPInt.XDdAuditDate)
                        temp.XDdAuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.XDdAuditTime, 0)
                        temp.DescRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DescRfu)
                        ' AuditDate and AuditTime switch back to the COMP converters, while
                        ' XDdAuditDate and XDdAuditTime just above use the unsigned-number
                        ' converters.
                        temp.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        temp.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        temp.AuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End Select

                ' The result is assigned only after the whole branch has completed. If any single
                ' field conversion throws, no partly filled record is returned.
                FromString = temp

            Catch ex As Exception
                ' The message box is shown before the rethrow. The caller's exception arrives only
                ' after the box is closed, which matters when this code runs without a user at the
                ' screen.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original message and stack trace are folded into the new exception's text. A
                ' caller sees an ApplicationException, whatever type was first raised.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance through AsString, passing the format string on unchanged. To
        ''' round-trip, the same format name should be used for StringToObject.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ObjectToString = Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Delegates to FromString with the same format string. The returned PAY_VOUCHER is a
        ''' structure, so returning it as the interface type boxes a separate copy, and changes made
        ''' through that reference do not reach Me.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            StringToObject = Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
