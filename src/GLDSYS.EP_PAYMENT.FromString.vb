' Converts a fixed-width payment record string into an EP_PAYMENT value in one of two encodings
' picked by a format key, and exposes that conversion through the IMasterfileRetriever interface.
' The record text is first parsed into a raw layout (sHPInt, an HPStruct, for the default
' encoding, or sQDBIInt for QDBI). Each raw field is then turned into a typed member with QSSHPNET
' helpers. HPStruct does the byte-level step: it lays a string over unmanaged memory and reads it
' back as fixed char arrays, or writes itself out and rebuilds a one-character-per-byte string.
' The parsed layout stays in sHPInt or sQDBIInt after each call, so those members hold the last
' record read.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    ' +---------------------------+
    ' |  Inner classes/Structures |
    ' +---------------------------+
    Partial Public Structure EP_PAYMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        '   TYPE--FileName-------NO-------------------------MASTER IS------        FIELD------------------------------TYPE----------------DESCRIPTION--------------------------------------
        ' 1 STRING  RefDist        0 ThruStartref            Yes                   No,DiNo                             ^String(2,"0")      OrganizationReferenceSlashDistributionCenter
        ' 2 STRING  RefYear        0 ThruStartref            Yes                   No,DiNo                             ^String(2,"XX")     YearUsedForStartRefNames
        ' 3 STRING  No             0 ThruStartref            Yes                   No                                  ^String(6)          FileNumberUsedWithStartRefAndYear
        ' 4 STRING  DiNo           0 ThruStartref            Yes                   No,DiNo                             ^String(2,"0")      NumberUsedWithStartRefAndYear
        ' 5 STRING  YrNo           0 ThruStartref            Yes                   No,DiNo                             ^String(2,"XX")     FiscalYearWhenPaymentEntered
        ' 6 DATE    DateEnt        0 ThruStartref            Yes                                                       ^Date(6)            DateEntered
        ' 7 STRING  Status         0 ThruStartref            Yes                                                       ^String(1,"C")      PaymentStatus(C=Check,D=Direct-Deposit or Card via ACH)
        ' 8 DATE    DatePaid       0 ThruStartref            Yes                                                       ^Date(6)            DatePaid
        ' 9 STRING  WrNo           0 ThruStartref            Yes                                                       ^String(4)          WarantNumberWHenCompleted
        '10 DATE    InvDate        0 ThruStartref            Yes                                                       ^Date(6)            InvoiceDate
        '11 STRING  InvNo          0 ThruStartref            Yes                                                       ^String(15)         VendorinvoiceNumberEnteredOnApPayment
        '12 $       Liq            0 ThruStartref            Yes                                                       ^Decimal(13,2)      LiquidationAmount
        '13 $       Amount         0 ThruStartref            Yes                                                       ^Decimal(13,2)      PaymentAmount
        '14 VAR     Batch          0 ThruStartref            Yes                                                       ^Integer(2)         BatchNumber
        '15 STRING  Flag           0 ThruStartref            Yes                                                       ^String(1,"A")      FlagUsedToIndicateStatusOfPayment(Void,Mail,Cancel and print)
        '16 STRING  Hold           0 ThruStartref            Yes                                                       ^String(1)          HoldFlag
        '17 $       UTrate         0 ThruStartref            Yes                                                       ^Decimal(9,4)       UtilityTrate
        '18 $       UAmount        0 ThruStartref            Yes                                                       ^Decimal(13,2)      UtilityAmount
        '19 STRING  UOb4           0 ThruStartref            Yes                                                       ^String(4)          RevenueObject
        '20 STRING  UOb2           0 ThruStartref            Yes                                                       ^String(4)          RevenueObject
        '21 STRING  Em1099         0 ThruStartref            Yes                                                       ^String(1,"N")      EMail1099(Y/N)Always N Posted Not To Be EMailed
        '22 $       ReconAmount    0 ThruStartref            Yes                                                       ^Decimal(13,2)      ReconAmount
        '23 STRING  ReconObject    0 ThruStartref            Yes                                                       ^String(4)          ReconObject
        '24 $       DiscountPct    0 ThruStartref            Yes                                                       ^Decimal(5,2)       DiscountPercentage-used when payment terms are N(no. may also have oneJPP(discount%)on components of payments
        '25 STRING  OverrideTrans  0 ThruStartref            Yes                                                       ^String(1)          OverrideTransactionFlagYN
        '26 STRING  Velposted      0 ThruStartref            Yes                                                       ^String(1)          ZeroOutVendorBalanceYN
        '27 STRING  DiscountFlag   0 ThruStartref            Yes                                                       ^String(1)          IndicatesTheDiscountPercentageSet(Y)
        '28 STRING  Filler         0 ThruStartref            Yes                                                       ^Filler(1)          Filler
        '29 STRING  ViDi           0 ThruStartref            Yes                   Yes                                 ^String(2)          ReferenceSlashDistVendor(MATCHES APPYREC-RFDI but copy of RefDistPlusVe added in placeDiNo to be same as A/P keys)
        '30 STRING  ViVe           0 ThruStartref            Yes                   Yes                                 ^String(6)          ReferenceVendor(MatchesAPPYREC-RFVE)
        '31 STRING  ViInv          0 ThruStartref            Yes                   Yes                                 ^String(15)         InvoiceNumberOnAPPYREC(had lower case and non display chars so changed EMPvendorInvoiceNoToStringQsNonDisplay)
        '32 STRING  VeAddrNo       0 ThruStartref            Yes                                                       ^String(2)          VendorAddressNumber
        '33 DATE    PaymentDueDate 0 ThruStartref            Yes                                                       ^Date(6)
        '34 STRING  XDdStatus      0 ThruStartref            Yes                                                       ^String(1),"H")     X-Status(H=HOLD,N=BLANKHOLD) Used for the DDFlex-Masterfile
        '35 STRING  XDdAuditId     0 ThruStartref            Yes                                                       ^String(4)
        '36 DATE    XDdAuditDate   0 ThruStartref            Yes                                                       ^Date(6)
        '37 VAR     XDdAuditTime   0 ThruStartref            Yes                                                       ^Integer(3)
        '38 STRING  DescRfu        0 ThruStartref            Yes                                                       ^String(1)          ReservedForUse
        'xx DATE    AuditDate      0 ThruStartref            Yes                                                       ^Date(6)
        'xx STRING  AuditId        0 ThruStartref            Yes                                                       ^String(4)
        'xx VAR     AuditTime      0 ThruStartref            Yes                                                       ^Integer(3)

        ' +------------------+
        ' |  Private members |
        ' +------------------+

        ' +--------------------+
        ' |  Public methods    |
        ' +--------------------+
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As GLDSYS.EP_PAYMENT ' structure
            ' Every failure inside either branch is caught below, shown to the user and rethrown,
            ' so a bad record never returns a partly filled structure.
            Try
                ' A fresh value is filled and returned, so the instance this is called on is left
                ' unchanged apart from the shared layout member.
                Dim this As New GLDSYS.EP_PAYMENT()
                ' The key is upper-cased and trimmed before comparing, so " qdbi " selects the
                ' QDBI branch; any other value, including an empty one, takes the default branch.
                Dim key As String = Trim(UCase(DataFormatString))
                If key = "QDBI" Then
                    ' Retrieve data from QDBI
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The width 2 and pad "0" passed here match the ^String(2,"0") entry for
                    ' RefDist in the field table.
                    this.RefDist = QSSHPNET.DeflateString(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefDist)), 2, "0")
                    ' The "XX" passed for the year fields matches the ^String(2,"XX") default in
                    ' the field table.
                    this.RefYear = QSSHPNET.QDBIYearToVBStr(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefYear)), "XX")
                    this.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ' DiNo reads the same RefDist bytes with the same width and pad as RefDist
                    ' above, so in this branch both members always end up equal.
                    this.DiNo = QSSHPNET.DeflateString(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefDist)), 2, "0")
                    this.YrNo = QSSHPNET.QDBIYearToVBStr(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.YrNo)), "XX")
                    ' Date fields in this encoding are read as text first and then as unsigned
                    ' numbers before becoming dates, unlike the default branch, which passes the
                    ' raw chars to COMPToVBDate.
                    this.DateEnt = QSSHPNET.HPUnsignedNumToVBDate(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DateEnt)))
                    this.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                    this.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DatePaid)))
                    this.WrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WrNo))
                    this.InvDate = QSSHPNET.HPUnsignedNumToVBDate(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvDate)))
                    this.InvNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvNo))
                    ' Money fields are read as signed numbers with 2 implied decimals, following
                    ' Decimal(13,2) in the table, then forced to Double with CDbl.
                    this.Liq = CDbl(QSSHPNET.QDBISignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Liq)), 2))
                    this.Amount = CDbl(QSSHPNET.QDBISignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Amount)), 2))
                    ' Batch is an unsigned number read with 0 decimals, following Integer(2) in
                    ' the table.
                    this.Batch = QSSHPNET.HPUnsignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Batch)), 0)
                    this.Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Flag))
                    this.Hold = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Hold))
                    ' UTrate is read with 4 decimals here, following Decimal(9,4) in the table;
                    ' the default branch passes 3 for the same field.
                    this.UTrate = CDbl(QSSHPNET.QDBISignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UTrate)), 4))
                    this.UAmount = CDbl(QSSHPNET.QDBISignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UAmount)), 2))
                    this.UOb4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UOb4))
                    this.UOb2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UOb2))
                    this.Em1099 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Em1099))
                    this.ReconAmount = CDbl(QSSHPNET.QDBISignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReconAmount)), 2))
                    this.ReconObject = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReconObject))
                    this.DiscountPct = CDbl(QSSHPNET.QDBISignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DiscountPct)), 2))
                    this.OverrideTrans = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideTrans))
                    this.Velposted = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Velposted))
                    this.DiscountFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DiscountFlag))
                    this.Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                    ' ViDi is filled from RefDist and ViInv (below) from InvNo, so in this branch
                    ' they copy those values instead of having sources of their own.
                    this.ViDi = QSSHPNET.DeflateString(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefDist)), 2, "0")
                    this.ViVe = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ViVe))
                    this.ViInv = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvNo))
                    this.VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeAddrNo))
                    ' This branch assigns none of the XDd fields, so they keep the values of the
                    ' new EP_PAYMENT created above.
                    this.PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaymentDueDate)))
                    this.DescRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DescRfu))
                    this.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditDate)))
                    this.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    this.AuditTime = QSSHPNET.HPUnsignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditTime)), 0)
                    ' SeqNo is assigned only in this branch; a record read through the default
                    ' encoding leaves it at its default.
                    this.SeqNo = QSSHPNET.HPUnsignedNumToVar(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SeqNo)), 0)
                Else
                    ' sHPInt is an HPStruct, and ByteArrayToString reads its size from a Shared
                    ' function, so sHPInt is shared state that every default-format parse
                    ' overwrites.
                    sHPInt = sHPInt.FromString(str)
                    ' Text fields here go through HPStrToVBStr with no padding or deflating,
                    ' unlike the QDBI branch.
                    this.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                    this.RefYear = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                    this.No = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    this.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    this.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    ' The 4-char date fields in HPStruct (DateEnt, DatePaid, InvDate, AuditDate)
                    ' are passed straight to COMPToVBDate with no text conversion first.
                    this.DateEnt = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnt))
                    this.Status = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                    this.DatePaid = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DatePaid))
                    this.WrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.WrNo))
                    this.InvDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.InvDate))
                    this.InvNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.InvNo))
                    ' The packed amounts occupy 8 chars in HPStruct; 13 and 2 match the
                    ' Decimal(13,2) entries in the field table.
                    this.Liq = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Liq), 13, 2)
                    this.Amount = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                    ' Batch is 2 chars in HPStruct and is read as a COMP number with 0 decimals.
                    this.Batch = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.Batch), 0)
                    this.Flag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Flag))
                    this.Hold = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Hold))
                    ' UTrate occupies only 2 chars in HPStruct and is read as a COMP number with 3
                    ' decimals.
                    this.UTrate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.UTrate), 3)
                    this.UAmount = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.UAmount), 13, 2)
                    this.UOb4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.UOb4))
                    this.UOb2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.UOb2))
                    this.Em1099 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Em1099))
                    this.ReconAmount = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.ReconAmount), 13, 2)
                    this.ReconObject = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ReconObject))
                    ' DiscountPct is a 2-char COMP field read with 2 decimals, matching the
                    ' Decimal(5,2) scale in the table.
                    this.DiscountPct = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.DiscountPct), 2)
                    this.OverrideTrans = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideTrans))
                    this.Velposted = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Velposted))
                    this.DiscountFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DiscountFlag))
                    this.Filler = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                    this.ViDi = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ViDi))
                    this.ViVe = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ViVe))
                    this.ViInv = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ViInv))
                    this.VeAddrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.VeAddrNo))
                    ' PaymentDueDate and XDdAuditDate take 8 chars each in HPStruct and use the
                    ' unsigned-number date converter, not COMPToVBDate like the 4-char dates.
                    this.PaymentDueDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PaymentDueDate))
                    this.XDdStatus = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.XDdStatus))
                    this.XDdAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.XDdAuditId))
                    this.XDdAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.XDdAuditDate))
                    ' XDdAuditTime is a 6-char unsigned number read with 0 decimals.
                    this.XDdAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.XDdAuditTime), 0)
                    this.DescRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DescRfu))
                    this.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    this.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' AuditTime is a 4-char COMP field read with 0 decimals.
                    this.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End If
                ' Assigning to the function name sets the return value; the Try block then ends
                ' normally and the filled copy is returned.
                FromString = this
            Catch exception As Exception
                ' MsgBox blocks until the user closes it, so this path needs an interactive
                ' session before the exception moves on.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                ' Only the message and stack-trace text of the original exception are kept; its
                ' type is lost, so callers can catch only ApplicationException.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the instance the call is made on is serialized instead.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new EP_PAYMENT boxed as the interface and leaves Me unchanged, so callers must
        ''' use the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ' +------------------------------------------------------+
        ' |  Hantage/HBF structure, for conversion purposes only |
        ' +------------------------------------------------------+
        Private Structure HPStruct
            ''' <summary>
            ''' Structures are laid out sequentially and marshal Char arrays as one ANSI byte per
            ''' element, so each SizeConst is a byte count and offsets are running sums. For
            ''' example, the fields before InvNo total 36 bytes, so InvNo covers bytes 36 to 65 and
            ''' the whole layout is 216 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid() As Char
            ''' <summary>
            ''' WrNo, InvNo, UOb4, UOb2 and ReconObject take twice the width listed for them in the
            ''' field table, so their sizes here are not read from that table.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Liq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Batch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UTrate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Em1099() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReconAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReconObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiscountPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ViDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ViVe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ViInv() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
            ''' <summary>
            ''' The XDd fields sit after VeAddrNo and before DescRfu, so adding or resizing any
            ''' field above moves the offsets of all later ones, including the audit fields at the
            ''' end.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend XDdStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend XDdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend XDdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend XDdAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DescRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ' in platform specific format
            Friend Function AsString() As String
                ' Any marshaling failure is shown to the user and rethrown as an
                ' ApplicationException, like the other methods in this file.
                Try
                    ' The size is taken from the marshaled layout, so it always matches the byte
                    ' count that StructureToPtr writes and Copy reads.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array's upper bound is size minus 1, which gives exactly size elements,
                    ' for example 0 to 215 for a 216-byte layout.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' This writes each char array into the buffer as ANSI bytes at its layout
                        ' offset.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                        ' The memory is freed after Marshal.Copy, which still reads from ptr, or when
                        ' StructureToPtr or Copy throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string's length equals the
                    ' layout size.
                    AsString = ByteArrayToString(arr)
                Catch exception As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' This is the reverse of AsString: the string's characters become ANSI bytes in
            ''' unmanaged memory, and those bytes are read back as the char arrays.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' Marshal.SizeOf on Me gives the record length used for padding, the same
                    ' value AsString uses.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure below reads a full 216 bytes from this buffer, so a shorter
                    ' str is padded with spaces to the whole record first. For bytes above 127, the
                    ' ANSI conversion here and Chr in ByteArrayToString must map characters the
                    ' same way, or binary fields change on the round trip.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' [GetType]() on Me returns HPStruct, so the marshaler rebuilds this same
                    ' layout; a longer string is cut off, because only the first size bytes are
                    ' read.
                    Dim result1 As Object = Marshal.PtrToStructure(ptr, [GetType]())
                    ' For a Nothing input the string pointer is zero and PtrToStructure yields
                    ' Nothing, so an empty HPStruct whose arrays are all Nothing is returned.
                    Dim result As HPStruct = If((result1 Is Nothing), New HPStruct(), CType(result1, HPStruct))
                    ' The unmanaged copy is freed only after the structure has been read, because
                    ' PtrToStructure reads from it.
                    Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch exception As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Shared, so it works only on the passed array and the shared sHPInt, never on an
            ''' instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The length comes from sHPInt, an HPStruct, so it is the record size that the
                    ' Nothing case below pads to.
                    Dim arrayLength As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' pad to the size of the fixed length string
                        ByteArrayToString = New String(CChar(Space(1)), arrayLength)
                    Else
                        ' Each byte maps to exactly one character, so a 216-byte array gives a
                        ' 216-character string.
                        Dim asciiCodeString As String = ""
                        Dim asciiByte As Byte
                        For Each asciiByte In byteArray
                            ' Chr maps bytes above 127 through the current ANSI code page, which
                            ' is the mapping StringToHGlobalAnsi in FromString must reverse for
                            ' the round trip to keep binary fields intact.
                            asciiCodeString = asciiCodeString & Chr(CInt(asciiByte)).ToString
                        Next
                        ByteArrayToString = asciiCodeString
                    End If
                Catch exception As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so "AB"
            ''' becomes 65, 0, 66, 0. This is not the one-byte-per-character layout that
            ''' ByteArrayToString reverses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New UnicodeEncoding()
                    ' The result is twice the string length, so it cannot be laid directly over
                    ' the 216-byte record.
                    StringToByteArray = encoding.GetBytes(str)
                Catch exception As Exception
                    ' Conversion errors are shown to the user and rethrown as an
                    ' ApplicationException, like the other methods here.
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>EP_PAYMENT.  message>" & exception.Message.ToString() & "<stacktrace>" & exception.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure

End Class
