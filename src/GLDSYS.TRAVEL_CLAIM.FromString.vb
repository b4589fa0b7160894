' Converts a travel-claim record from a flat string into a TRAVEL_CLAIM structure, using one of
' two record layouts chosen by a format name. FromString first parses the string into a layout
' record: sQDBIInt for QDBI, sHPInt for any other name. It then copies each field into a fresh
' TRAVEL_CLAIM, turning encoded numbers, dates and strings into .NET values through the QSSHPNET
' helpers. StringToObject and ObjectToString expose this parsing, and the structure's AsString,
' through IMasterfileRetriever, so callers can handle the record without knowing its type. Any
' failure is shown in a message box and then raised again as an ApplicationException.
#Region " Imports "

Imports LorroZo.TELTANORNetBase
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

#End Region

Partial Public Class GLDSYS

    Partial Public Structure TRAVEL_CLAIM
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Returns a new TRAVEL_CLAIM and does not fill the receiving value. The receiver only
        ''' holds sQDBIInt or sHPInt, which the parse overwrites. str must match the layout that
        ''' DataFormatString selects; if it does not, the layout parse or a later conversion throws
        ''' and the Catch handles it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TRAVEL_CLAIM
            Try
                ' The indexed assignments below (UFlag, UTrate and the other groups) need arrays
                ' on retStruct with at least four slots. Fields that a branch leaves unset, such
                ' as the XDd fields under QDBI, keep whatever this constructor gives them.
                Dim retStruct As New TRAVEL_CLAIM(Nothing)
                ' The name is upper-cased and trimmed before matching, so " qdbi " selects the
                ' QDBI layout. Every other value, including an unknown name, falls to Case Else
                ' and is read with the other layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout record is stored in sQDBIInt on this instance, so each
                        ' QDBI call replaces the one before.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With retStruct
                            ' In this branch sQDBIInt.RefDist feeds RefDist, DiNo and ViDi through
                            ' the same DeflateString call, and sQDBIInt.RefYear feeds both RefYear
                            ' and YrNo. After a QDBI parse those fields therefore hold equal
                            ' values.
                            .RefDist = QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                            .RefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                            .No = QSSHPNET.HPStrToVBStr(sQDBIInt.No)
                            .DiNo = QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                            .YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                            ' QDBI dates are decoded as unsigned HP numbers, but the other branch
                            ' uses COMPToVBDate for the same fields. A change to date handling in
                            ' one branch does not carry over to the other.
                            .DateEnt = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateEnt)
                            .DatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DatePaid)
                            .WrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WrNo)
                            .InvDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.InvDate)
                            .InvNo = QSSHPNET.HPStrToVBStr(sQDBIInt.InvNo)
                            .VeNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VeNo)
                            .Acctclass1 = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass1)
                            ' Amounts pass through QDBISignedNumToVar with a second argument of 2
                            ' and are then forced to Double by CDbl. If the helper returns
                            ' something CDbl cannot convert, the error is raised here and reported
                            ' by the Catch.
                            .Amount1 = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount1, 2))
                            .Acctclass2 = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass2)
                            .Amount2 = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount2, 2))
                            .Acctclass3 = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass3)
                            .Amount3 = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount3, 2))
                            .Acctclass4 = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass4)
                            .Amount4 = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount4, 2))
                            ' CInt range-checks the helper's result, so a batch value outside the
                            ' Integer range throws OverflowException and goes to the Catch.
                            .Batch = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Batch, 0))
                            .Flag = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag)
                            .Hold = QSSHPNET.HPStrToVBStr(sQDBIInt.Hold)
                            .TransSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.TransSeq)
                            ' Each four-slot group (UFlag, UTrate, UAmount, Tc1099, OverrideTrans,
                            ' Velposted, DiscountFlag) is stored in the layout as numbered fields
                            ' _1 to _4. Field n goes to index n-1, so UFlag_3 lands in UFlag(2).
                            .UFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_1)
                            .UFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_2)
                            .UFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_3)
                            .UFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.UFlag_4)
                            ' UTrate passes 4 to QDBISignedNumToVar, not the 2 used for amounts.
                            ' The other branch passes 3 to COMPToVar for the same fields, so the
                            ' two formats decode rates differently.
                            .UTrate(0) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_1, 4))
                            .UTrate(1) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_2, 4))
                            .UTrate(2) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_3, 4))
                            .UTrate(3) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate_4, 4))
                            .UAmount(0) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_1, 2))
                            .UAmount(1) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_2, 2))
                            .UAmount(2) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_3, 2))
                            .UAmount(3) = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount_4, 2))
                            .UOb41 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb41)
                            .UOb21 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb21)
                            .UOb42 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb42)
                            .UOb22 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb22)
                            .UOb43 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb43)
                            .UOb23 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb23)
                            .UOb44 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb44)
                            .UOb24 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb24)
                            .Tc1099(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.Tc1099_1)
                            .Tc1099(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.Tc1099_2)
                            .Tc1099(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.Tc1099_3)
                            .Tc1099(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.Tc1099_4)
                            .DiscountPct = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DiscountPct, 2))
                            .OverrideTrans(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_1)
                            .OverrideTrans(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_2)
                            .OverrideTrans(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_3)
                            .OverrideTrans(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans_4)
                            .Velposted(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_1)
                            .Velposted(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_2)
                            .Velposted(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_3)
                            .Velposted(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted_4)
                            .DiscountFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_1)
                            .DiscountFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_2)
                            .DiscountFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_3)
                            .DiscountFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag_4)
                            .ViDi = QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                            ' ViVe is the one string here built from a numeric decode: VeNo goes
                            ' through HPUnsignedNumToVar and then CStr. VeNo itself was read with
                            ' HPStrToVBStr, so the two can differ in form. ViInv repeats InvNo.
                            .ViVe = CStr(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.VeNo, 0))
                            .ViInv = QSSHPNET.HPStrToVBStr(sQDBIInt.InvNo)
                            .VeAddrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddrNo)
                            .PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PaymentDueDate)
                            .DescRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.DescRfu)
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                            .AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                            ' This is the last QDBI assignment. XDdStatus, XDdAuditId,
                            ' XDdAuditDate and XDdAuditTime are set only in the other branch.
                            .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
                        End With
                    Case Else
                        ' This is the default layout, parsed into sHPInt. Unlike the QDBI branch,
                        ' DiNo, YrNo, ViDi, ViVe and ViInv each come from a source field of their
                        ' own.
                        sHPInt = sHPInt.FromString(str)
                        With retStruct
                            .RefDist = QSSHPNET.HPStrToVBStr(sHPInt.RefDist)
                            .RefYear = QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
                            .No = QSSHPNET.HPStrToVBStr(sHPInt.No)
                            .DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                            .YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                            ' Most dates in this layout are converted with COMPToVBDate.
                            ' PaymentDueDate and XDdAuditDate are the exceptions and use
                            ' HPUnsignedNumToVBDate.
                            .DateEnt = QSSHPNET.COMPToVBDate(sHPInt.DateEnt)
                            .DatePaid = QSSHPNET.COMPToVBDate(sHPInt.DatePaid)
                            .WrNo = QSSHPNET.HPStrToVBStr(sHPInt.WrNo)
                            .InvDate = QSSHPNET.COMPToVBDate(sHPInt.InvDate)
                            .InvNo = QSSHPNET.HPStrToVBStr(sHPInt.InvNo)
                            .VeNo = QSSHPNET.HPStrToVBStr(sHPInt.VeNo)
                            .Acctclass1 = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass1)
                            ' Amounts and UAmount all use COMP3ToVar with the arguments 13 and 2.
                            ' Batch, UTrate, DiscountPct and AuditTime use COMPToVar instead.
                            .Amount1 = CDbl(QSSHPNET.COMP3ToVar(sHPInt.Amount1, 13, 2))
                            .Acctclass2 = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass2)
                            .Amount2 = CDbl(QSSHPNET.COMP3ToVar(sHPInt.Amount2, 13, 2))
                            .Acctclass3 = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass3)
                            .Amount3 = CDbl(QSSHPNET.COMP3ToVar(sHPInt.Amount3, 13, 2))
                            .Acctclass4 = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass4)
                            .Amount4 = CDbl(QSSHPNET.COMP3ToVar(sHPInt.Amount4, 13, 2))
                            .Batch = CInt(QSSHPNET.COMPToVar(sHPInt.Batch, 0))
                            .Flag = QSSHPNET.HPStrToVBStr(sHPInt.Flag)
                            .Hold = QSSHPNET.HPStrToVBStr(sHPInt.Hold)
                            .TransSeq = QSSHPNET.HPStrToVBStr(sHPInt.TransSeq)
                            .UFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.UFlag_1)
                            .UFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.UFlag_2)
                            .UFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.UFlag_3)
                            .UFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.UFlag_4)
                            .UTrate(0) = CDbl(QSSHPNET.COMPToVar(sHPInt.UTrate_1, 3))
                            .UTrate(1) = CDbl(QSSHPNET.COMPToVar(sHPInt.UTrate_2, 3))
                            .UTrate(2) = CDbl(QSSHPNET.COMPToVar(sHPInt.UTrate_3, 3))
                            .UTrate(3) = CDbl(QSSHPNET.COMPToVar(sHPInt.UTrate_4, 3))
                            .UAmount(0) = CDbl(QSSHPNET.COMP3ToVar(sHPInt.UAmount_1, 13, 2))
                            .UAmount(1) = CDbl(QSSHPNET.COMP3ToVar(sHPInt.UAmount_2, 13, 2))
                            .UAmount(2) = CDbl(QSSHPNET.COMP3ToVar(sHPInt.UAmount_3, 13, 2))
                            .UAmount(3) = CDbl(QSSHPNET.COMP3ToVar(sHPInt.UAmount_4, 13, 2))
                            .UOb41 = QSSHPNET.HPStrToVBStr(sHPInt.UOb41)
                            .UOb21 = QSSHPNET.HPStrToVBStr(sHPInt.UOb21)
                            .UOb42 = QSSHPNET.HPStrToVBStr(sHPInt.UOb42)
                            .UOb22 = QSSHPNET.HPStrToVBStr(sHPInt.UOb22)
                            .UOb43 = QSSHPNET.HPStrToVBStr(sHPInt.UOb43)
                            .UOb23 = QSSHPNET.HPStrToVBStr(sHPInt.UOb23)
                            .UOb44 = QSSHPNET.HPStrToVBStr(sHPInt.UOb44)
                            .UOb24 = QSSHPNET.HPStrToVBStr(sHPInt.UOb24)
                            .Tc1099(0) = QSSHPNET.HPStrToVBStr(sHPInt.Tc1099_1)
                            .Tc1099(1) = QSSHPNET.HPStrToVBStr(sHPInt.Tc1099_2)
                            .Tc1099(2) = QSSHPNET.HPStrToVBStr(sHPInt.Tc1099_3)
                            .Tc1099(3) = QSSHPNET.HPStrToVBStr(sHPInt.Tc1099_4)
                            .DiscountPct = CDbl(QSSHPNET.COMPToVar(sHPInt.DiscountPct, 2))
                            .OverrideTrans(0) = QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_1)
                            .OverrideTrans(1) = QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_2)
                            .OverrideTrans(2) = QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_3)
                            .OverrideTrans(3) = QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans_4)
                            .Velposted(0) = QSSHPNET.HPStrToVBStr(sHPInt.Velposted_1)
                            .Velposted(1) = QSSHPNET.HPStrToVBStr(sHPInt.Velposted_2)
                            .Velposted(2) = QSSHPNET.HPStrToVBStr(sHPInt.Velposted_3)
                            .Velposted(3) = QSSHPNET.HPStrToVBStr(sHPInt.Velposted_4)
                            .DiscountFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_1)
                            .DiscountFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_2)
                            .DiscountFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_3)
                            .DiscountFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag_4)
                            .ViDi = QSSHPNET.HPStrToVBStr(sHPInt.ViDi)
                            .ViVe = QSSHPNET.HPStrToVBStr(sHPInt.ViVe)
                            .ViInv = QSSHPNET.HPStrToVBStr(sHPInt.ViInv)
                            .VeAddrNo = QSSHPNET.HPStrToVBStr(sHPInt.VeAddrNo)
                            .PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.PaymentDueDate)
                            .XDdStatus = QSSHPNET.HPStrToVBStr(sHPInt.XDdStatus)
                            .XDdAuditId = QSSHPNET.HPStrToVBStr(sHPInt.XDdAuditId)
                            .XDdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.XDdAuditDate)
                            ' XDdAuditTime is decoded with HPUnsignedNumToVar and AuditTime with
                            ' COMPToVar, so the record's two audit stamps use different encodings.
                            .XDdAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sHPInt.XDdAuditTime, 0))
                            .DescRfu = QSSHPNET.HPStrToVBStr(sHPInt.DescRfu)
                            .AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                            .AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                            .AuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.AuditTime, 0))
                        End With
                End Select
                ' Assigning to the function name sets the return value, which reaches the caller
                ' once execution leaves the Try normally.
                FromString = retStruct
            Catch e As Exception
                ' MsgBox is modal, so the exception below is thrown only after the user closes the
                ' box. Both the box and the exception carry the caught exception's message and
                ' stack trace as text.
                MsgBox("Error in Public FromString.  " & "Class>GLDSYS " & "and structure>TRAVEL_CLAIM.  " & "message>" & e.Message().ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' Callers see an ApplicationException for any parsing or conversion failure, and
                ' the cause's details appear only in its message string.
                Throw New ApplicationException("Error in Public FromString.  " & "Class>GLDSYS " & "and structure>TRAVEL_CLAIM.  " & "message>" & e.Message().ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not used. The string comes from this instance through AsString with
        ''' the same format name, so callers must call this on the record they want turned into a
        ''' string.
        ''' </summary>
        Public Overloads Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Parses through FromString and boxes the resulting structure as IMasterfileRetriever. The
        ''' returned object is a separate copy, so changing it leaves this instance as it was.
        ''' </summary>
        Public Overloads Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure

End Class
