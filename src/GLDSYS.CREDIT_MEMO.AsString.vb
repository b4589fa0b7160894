' Turns a credit memo record, held as typed .NET fields, into one fixed-layout string in either of
' two encodings, chosen by the argument of AsString. AsString copies the fields one at a time into
' the sQDBIInt member or the sHPInt member, then returns that member's AsString result. Strings
' are padded to a fixed width and Nothing becomes blanks. Dates and numbers go through converters
' specific to each format. Any failure is shown in a message box and then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS

    Partial Public Structure CREDIT_MEMO
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' RefDist is declared two characters wide. The QDBI layout widens it to three characters
        ''' through InflateString with a 0 fill, while the HP layout keeps it at two.
        ''' </summary>
        Public RefDist As String 'pic xx
        ''' <summary>
        ''' The HP layout writes RefYear as a two-character string. The QDBI layout writes it
        ''' through VBStrToQDBIYear with a width of four and an XXXX pattern.
        ''' </summary>
        Public RefYear As String 'pic xx
        Public No As String 'pic x(6)
        ''' <summary>
        ''' Only the HP layout writes DiNo and YrNo; the QDBI branch leaves them out.
        ''' </summary>
        Public DiNo As String 'pic xx
        Public YrNo As String 'pic xx
        ''' <summary>
        ''' The HP layout converts these dates with VBDateToCOMP and the QDBI layout with
        ''' VBDateToHPUnsignedNum.
        ''' </summary>
        Public DateEnt As Date 'pic 9(08) pos
        Public DatePaid As Date 'pic 9(08) pos
        Public WrNo As String 'pic x(8)
        Public DateStamp As Date 'pic 9(08) pos
        Public Desc As String 'pic x(30)
        Public VeNo As String 'pic x(6)
        ''' <summary>
        ''' Acctclass is padded to 40 characters in the HP layout, which matches its picture, and to
        ''' 50 in the QDBI layout.
        ''' </summary>
        Public Acctclass As String 'pic x(40)
        ''' <summary>
        ''' Amount and UAmount are passed with 13 and 2 in both layouts, which is the eleven integer
        ''' digits plus two decimal digits of the picture. The HP layout packs them with VarToCOMP3
        ''' instead of VarToCOMP.
        ''' </summary>
        Public Amount As Double 'pic s9(11)v99 pos
        Public Batch As Integer 'pic 9(4)
        Public Flag As String 'pic x
        Public Hold As String 'pic x
        ''' <summary>
        ''' The HP layout passes UTrate to VarToCOMP as 1 and 3, the digit counts of its 9(1)v999
        ''' picture. The QDBI layout passes it as 2 and 4.
        ''' </summary>
        Public UTrate As Double 'pic 9(1)v999 pos
        Public UAmount As Double 'pic s9(11)v99 pos
        Public UOb4 As String 'pic x(08)
        Public UOb2 As String 'pic x(08)
        Public Cm1099 As String 'pic xx
        ''' <summary>
        ''' DiscountPct goes through VarToCOMP with 0 and 2 in the HP layout, and through
        ''' VarToQDBISignedNum with 2 and 2 in the QDBI layout.
        ''' </summary>
        Public DiscountPct As Double 'pic s9(2)v99 pos
        Public OverrideTrans As String 'pic x
        Public Velposted As String 'pic x
        Public DiscountFlag As String 'pic x
        Public Filler As String 'pic x
        Public AuditDate As Date 'pic 9(08) pos
        ''' <summary>
        ''' AuditId is padded to 4 characters in the HP layout and to 8 in the QDBI layout.
        ''' </summary>
        Public AuditId As String 'pic x(04)
        Public AuditTime As Integer 'pic 9(06)
        Public VeAddrNo As String 'pic xx
        Public PaymentDueDate As Date 'pic 9(08) pos
        ''' <summary>
        ''' Only the HP layout writes the XDd fields and Rfu.
        ''' </summary>
        Public XDdStatus As String 'pic x
        Public XDdAuditId As String 'pic x(04)
        Public XDdAuditDate As Date 'pic 9(08) pos
        Public XDdAuditTime As Integer 'pic 9(06)
        Public Rfu As String 'pic x

        ''' <summary>
        ''' The argument is upper-cased and trimmed before matching, so " qdbi " selects the QDBI
        ''' branch. Any other text, including an empty string, falls through to the HP branch.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString 'NOKEEP
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' RefDist is right-padded to three characters with spaces and then
                            ' passed to InflateString with a width of 3 and a fill character of 0.
                            ' A Nothing value is sent as three spaces.
                            If RefDist IsNot Nothing Then .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False) Else .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            If RefYear IsNot Nothing Then .RefYear = VBStrToQDBIYear(RefYear.PadRight(4), "XXXX") Else .RefYear = VBStrToQDBIYear(Space(4), "XXXX")
                            ' Each string field follows the same pattern: Nothing becomes all
                            ' spaces at the field width, and any other value is filled to that
                            ' width by PadRight. For example, a Desc of ABC becomes ABC followed
                            ' by 27 spaces. PadRight never shortens, so a longer value reaches the
                            ' converter at its full length.
                            If No IsNot Nothing Then .No = VBStrToHPStr(No.PadRight(6), 6) Else .No = VBStrToHPStr(Space(6), 6)
                            ' Dates and numbers need no Nothing check because they are value
                            ' types. An unset date arrives as the Date default value.
                            .DateEnt = VBDateToHPUnsignedNum(DateEnt)
                            .DatePaid = VBDateToHPUnsignedNum(DatePaid)
                            If WrNo IsNot Nothing Then .WrNo = VBStrToHPStr(WrNo.PadRight(8), 8) Else .WrNo = VBStrToHPStr(Space(8), 8)
                            .DateStamp = VBDateToHPUnsignedNum(DateStamp)
                            If Desc IsNot Nothing Then .Desc = VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = VBStrToHPStr(Space(30), 30)
                            If VeNo IsNot Nothing Then .VeNo = VBStrToHPStr(VeNo.PadRight(6), 6) Else .VeNo = VBStrToHPStr(Space(6), 6)
                            If Acctclass IsNot Nothing Then .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50) Else .Acctclass = VBStrToHPStr(Space(50), 50)
                            .Amount = VarToQDBISignedNum(Amount, 13, 2)
                            .Batch = VarToHPUnsignedNum(Batch, 4, 0)
                            If Flag IsNot Nothing Then .Flag = VBStrToHPStr(Flag.PadRight(1), 1) Else .Flag = VBStrToHPStr(Space(1), 1)
                            If Hold IsNot Nothing Then .Hold = VBStrToHPStr(Hold.PadRight(1), 1) Else .Hold = VBStrToHPStr(Space(1), 1)
                            .UTrate = VarToQDBISignedNum(UTrate, 2, 4)
                            .UAmount = VarToQDBISignedNum(UAmount, 13, 2)
                            If UOb4 IsNot Nothing Then .UOb4 = VBStrToHPStr(UOb4.PadRight(8), 8) Else .UOb4 = VBStrToHPStr(Space(8), 8)
                            If UOb2 IsNot Nothing Then .UOb2 = VBStrToHPStr(UOb2.PadRight(8), 8) Else .UOb2 = VBStrToHPStr(Space(8), 8)
                            If Cm1099 IsNot Nothing Then .Cm1099 = VBStrToHPStr(Cm1099.PadRight(2), 2) Else .Cm1099 = VBStrToHPStr(Space(2), 2)
                            .DiscountPct = VarToQDBISignedNum(DiscountPct, 2, 2)
                            If OverrideTrans IsNot Nothing Then .OverrideTrans = VBStrToHPStr(OverrideTrans.PadRight(1), 1) Else .OverrideTrans = VBStrToHPStr(Space(1), 1)
                            If Velposted IsNot Nothing Then .Velposted = VBStrToHPStr(Velposted.PadRight(1), 1) Else .Velposted = VBStrToHPStr(Space(1), 1)
                            If DiscountFlag IsNot Nothing Then .DiscountFlag = VBStrToHPStr(DiscountFlag.PadRight(1), 1) Else .DiscountFlag = VBStrToHPStr(Space(1), 1)
                            If Filler IsNot Nothing Then .Filler = VBStrToHPStr(Filler.PadRight(1), 1) Else .Filler = VBStrToHPStr(Space(1), 1)
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                            ' AuditTime is declared with six digits but is passed with a width of
                            ' 8 in both layouts.
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                            If VeAddrNo IsNot Nothing Then .VeAddrNo = VBStrToHPStr(VeAddrNo.PadRight(2), 2) Else .VeAddrNo = VBStrToHPStr(Space(2), 2)
                            .PaymentDueDate = VBDateToHPUnsignedNum(PaymentDueDate)
                            ' The string is built from sQDBIInt only after every field above is
                            ' assigned. A field that is not set before this line is not refreshed
                            ' from this record.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box waits for the user before the ApplicationException is
                        ' thrown. The exception's text carries the original message and stack
                        ' trace but does not attach the original exception. Callers therefore
                        ' catch ApplicationException rather than the first error type.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format other than QDBI uses the HP layout. This layout also writes DiNo,
                ' YrNo, the XDd fields and Rfu.
                Case Else
                    Try
                        With sHPInt
                            If RefDist IsNot Nothing Then .RefDist = VBStrToHPStr(RefDist.PadRight(2), 2) Else .RefDist = VBStrToHPStr(Space(2), 2)
                            If RefYear IsNot Nothing Then .RefYear = VBStrToHPStr(RefYear.PadRight(2), 2) Else .RefYear = VBStrToHPStr(Space(2), 2)
                            If No IsNot Nothing Then .No = VBStrToHPStr(No.PadRight(6), 6) Else .No = VBStrToHPStr(Space(6), 6)
                            If DiNo IsNot Nothing Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2)
                            If YrNo IsNot Nothing Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = VBStrToHPStr(Space(2), 2)
                            ' The HP layout converts dates with VBDateToCOMP, except for
                            ' PaymentDueDate and XDdAuditDate further down.
                            .DateEnt = VBDateToCOMP(DateEnt)
                            .DatePaid = VBDateToCOMP(DatePaid)
                            If WrNo IsNot Nothing Then .WrNo = VBStrToHPStr(WrNo.PadRight(8), 8) Else .WrNo = VBStrToHPStr(Space(8), 8)
                            .DateStamp = VBDateToCOMP(DateStamp)
                            If Desc IsNot Nothing Then .Desc = VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = VBStrToHPStr(Space(30), 30)
                            If VeNo IsNot Nothing Then .VeNo = VBStrToHPStr(VeNo.PadRight(6), 6) Else .VeNo = VBStrToHPStr(Space(6), 6)
                            If Acctclass IsNot Nothing Then .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40) Else .Acctclass = VBStrToHPStr(Space(40), 40)
                            .Amount = VarToCOMP3(Amount, 13, 2)
                            ' Batch is declared as four digits and is passed as 4 and 0 in both
                            ' layouts.
                            .Batch = VarToCOMP(Batch, 4, 0)
                            If Flag IsNot Nothing Then .Flag = VBStrToHPStr(Flag.PadRight(1), 1) Else .Flag = VBStrToHPStr(Space(1), 1)
                            If Hold IsNot Nothing Then .Hold = VBStrToHPStr(Hold.PadRight(1), 1) Else .Hold = VBStrToHPStr(Space(1), 1)
                            .UTrate = VarToCOMP(UTrate, 1, 3)
                            .UAmount = VarToCOMP3(UAmount, 13, 2)
                            If UOb4 IsNot Nothing Then .UOb4 = VBStrToHPStr(UOb4.PadRight(8), 8) Else .UOb4 = VBStrToHPStr(Space(8), 8)
                            If UOb2 IsNot Nothing Then .UOb2 = VBStrToHPStr(UOb2.PadRight(8), 8) Else .UOb2 = VBStrToHPStr(Space(8), 8)
                            If Cm1099 IsNot Nothing Then .Cm1099 = VBStrToHPStr(Cm1099.PadRight(2), 2) Else .Cm1099 = VBStrToHPStr(Space(2), 2)
                            .DiscountPct = VarToCOMP(DiscountPct, 0, 2)
                            If OverrideTrans IsNot Nothing Then .OverrideTrans = VBStrToHPStr(OverrideTrans.PadRight(1), 1) Else .OverrideTrans = VBStrToHPStr(Space(1), 1)
                            If Velposted IsNot Nothing Then .Velposted = VBStrToHPStr(Velposted.PadRight(1), 1) Else .Velposted = VBStrToHPStr(Space(1), 1)
                            If DiscountFlag IsNot Nothing Then .DiscountFlag = VBStrToHPStr(DiscountFlag.PadRight(1), 1) Else .DiscountFlag = VBStrToHPStr(Space(1), 1)
                            If Filler IsNot Nothing Then .Filler = VBStrToHPStr(Filler.PadRight(1), 1) Else .Filler = VBStrToHPStr(Space(1), 1)
                            .AuditDate = VBDateToCOMP(AuditDate)
                            ' AuditId is padded to four characters here, which matches its
                            ' picture, while the QDBI branch uses eight.
                            If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                            If VeAddrNo IsNot Nothing Then .VeAddrNo = VBStrToHPStr(VeAddrNo.PadRight(2), 2) Else .VeAddrNo = VBStrToHPStr(Space(2), 2)
                            ' In this branch, PaymentDueDate goes through VBDateToHPUnsignedNum
                            ' instead of VBDateToCOMP, the same as in the QDBI branch.
                            .PaymentDueDate = VBDateToHPUnsignedNum(PaymentDueDate)
                            If XDdStatus IsNot Nothing Then .XDdStatus = VBStrToHPStr(XDdStatus.PadRight(1), 1) Else .XDdStatus = VBStrToHPStr(Space(1), 1)
                            If XDdAuditId IsNot Nothing Then .XDdAuditId = VBStrToHPStr(XDdAuditId.PadRight(4), 4) Else .XDdAuditId = VBStrToHPStr(Space(4), 4)
                            .XDdAuditDate = VBDateToHPUnsignedNum(XDdAuditDate)
                            ' XDdAuditTime is passed with a width of 6, which is its picture
                            ' width. AuditTime above is passed with 8.
                            .XDdAuditTime = VarToHPUnsignedNum(XDdAuditTime, 6, 0)
                            If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(1), 1) Else .Rfu = VBStrToHPStr(Space(1), 1)
                            ' The string is taken from sHPInt after the last field, Rfu, has been
                            ' set.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Errors are reported the same way as in the QDBI branch. The text names
                        ' the class and structure but not which branch failed.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
