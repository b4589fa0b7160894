Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure XPI_D_EMP_PAY_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Turns one fixed-layout record string into this structure's named fields, in one of two
        ''' source formats, and exposes that conversion through IMasterfileRetriever. FromString
        ''' picks the format from its format string: "QDBI" parses the text into the sQDBIInt
        ''' layout, and any other value parses it into the sHPInt layout. Each raw field then passes
        ''' through a text, number or date converter into a fresh result. StringToObject forwards to
        ''' FromString and ObjectToString forwards to AsString, so the interface reads and writes
        ''' records only through these two calls. sQDBIInt and sHPInt are reassigned on each call
        ''' and keep the last record parsed in their format.
        ''' </summary>
        Dim PietDiSsn As String
        Dim PietSsn0 As String
        Dim PietSsn As String
        Dim PietDiNo As String
        Dim PietYrNo As String
        Dim PietId As String
        Dim PietSsn02 As String
        Dim PietSsn2 As String
        Dim PietSeq As String
        Dim PietSeqNo As String
        Dim PietJobNo As String
        Dim PietPayType As String
        Dim PietPayType2 As String
        ''' <summary>
        ''' Rates and amounts are kept as Double in both formats, so a decoded value such as 0.10 is
        ''' stored as the nearest binary value, not an exact decimal.
        ''' </summary>
        Dim PietPayRate As Double
        Dim PietPctWorked As Double
        Dim PietRetCode As String
        Dim PietRetOvCode As String
        Dim PietContCode As String
        Dim PietContCode2 As String
        Dim PietSpCode As String
        Dim PietPayFreq As String
        Dim PietAssignDate As Date
        Dim PietFund As String
        Dim PietObject As String
        Dim PietProgram As String
        Dim PietLocation As String
        ''' <summary>
        ''' The declared bound is the highest index. FromString writes indices 0 to 2 here from
        ''' source fields numbered _1 to _3, so each of the three adjustment arrays holds three
        ''' elements.
        ''' </summary>
        <ArraySize(2)> Dim PietAdjPayCode() As String
        <ArraySize(2)> Dim PietAdjUnits() As Double
        <ArraySize(2)> Dim PietAdjAmount() As Double
        Dim PietGross As Double
        Dim PietPrimeJob As String
        Dim PietUicCode As String
        Dim PietMemberCode As String
        Dim PietPseudoCode As String
        Dim PietAcctclass As String
        Dim PietPositNo As String
        Dim PietPseudoErrFlag As String
        Dim PietPositionErrFlag As String
        ''' <summary>
        ''' A bound of 9 gives ten flags, filled from PietMiscFlag_1 through PietMiscFlag_10. Source
        ''' field _n always lands at index n - 1.
        ''' </summary>
        <ArraySize(9)> Dim PietMiscFlag() As String
        Dim PietSumdefAmt As Double
        ''' <summary>
        ''' A bound of 23 gives 24 benefit amounts, from PietBenAmt_1 to PietBenAmt_24. Adding a
        ''' benefit means raising this bound and adding an assignment in both branches of
        ''' FromString, or the write past index 23 throws and ends in the Catch block.
        ''' </summary>
        <ArraySize(23)> Dim PietBenAmt() As Double
        Dim PietRetEarn As Double
        Dim PietRfu As String
        Dim PietAuditDate As Date
        ''' <summary>
        ''' Declared Integer although both branches fill it from a numeric converter. With Option
        ''' Strict Off the result is narrowed implicitly, so a value outside the Integer range
        ''' raises an overflow that surfaces as the ApplicationException from FromString.
        ''' </summary>
        Dim PietAuditTime As Integer
        Dim PietAuditId As String

        ' Define the data structures needed to read the old HP style file.

        Public Function FromString(str As String, DataFormatString As String) As XPI_D_EMP_PAY_DETAIL
            ' Builds and returns a new record rather than filling Me; the only state it changes is
            ' sQDBIInt or sHPInt. Any failure inside, whether from parsing the layout or from a
            ' converter, is turned into the ApplicationException below.
            Try
                ' rVal starts from the constructor that takes Nothing. Fields a branch does not
                ' assign keep whatever that constructor gave them, and the array element writes
                ' below need the arrays to exist on rVal already.
                Dim rVal As XPI_D_EMP_PAY_DETAIL = New XPI_D_EMP_PAY_DETAIL(Nothing)
                ' Normalizing case and surrounding spaces lets " qdbi" or "Qdbi" select the QDBI
                ' layout. Any other text falls to the HP layout without a check.
                Dim myDataFormatString = Trim(UCase(DataFormatString))
                If myDataFormatString = "QDBI" Then
                    ' Parses the whole record into the QDBI layout first. Each following line
                    ' reads a Char array field of that layout and wraps it with New String to give
                    ' text to the converter.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Both PietDiSsn and, two lines down, PietDiNo come from the source PietDiSsn
                    ' through the same DeflateString call, so in this format the two always hold
                    ' equal text.
                    rVal.PietDiSsn = DeflateString(New String(sQDBIInt.PietDiSsn), 2, "0", True)
                    ' PietSsn is read from the source PietSsn2, the same field that fills PietSsn2
                    ' below. PietSsn0 and PietSsn02 are not set in this branch.
                    rVal.PietSsn = HPStrToVBStr(New String(sQDBIInt.PietSsn2))
                    rVal.PietDiNo = DeflateString(New String(sQDBIInt.PietDiSsn), 2, "0", True)
                    ' The year goes through QDBIYearToVBStr with "XX" as its second argument. The
                    ' HP branch instead copies PietYrNo as plain text.
                    rVal.PietYrNo = QDBIYearToVBStr(New String(sQDBIInt.PietYrNo), "XX")
                    rVal.PietId = HPStrToVBStr(New String(sQDBIInt.PietId))
                    rVal.PietSsn2 = HPStrToVBStr(New String(sQDBIInt.PietSsn2))
                    rVal.PietSeq = HPStrToVBStr(New String(sQDBIInt.PietSeq))
                    rVal.PietSeqNo = HPStrToVBStr(New String(sQDBIInt.PietSeqNo))
                    rVal.PietJobNo = HPStrToVBStr(New String(sQDBIInt.PietJobNo))
                    rVal.PietPayType = HPStrToVBStr(New String(sQDBIInt.PietPayType))
                    rVal.PietPayType2 = HPStrToVBStr(New String(sQDBIInt.PietPayType2))
                    ' QDBI numbers are decoded by QDBISignedNumToVar. Every amount passes 2 and
                    ' only PctWorked passes 4, which matches the second argument of the COMP3ToVar
                    ' call for the same field in the HP branch.
                    rVal.PietPayRate = QDBISignedNumToVar(New String(sQDBIInt.PietPayRate), 2)
                    rVal.PietPctWorked = QDBISignedNumToVar(New String(sQDBIInt.PietPctWorked), 4)
                    rVal.PietRetCode = HPStrToVBStr(New String(sQDBIInt.PietRetCode))
                    rVal.PietRetOvCode = HPStrToVBStr(New String(sQDBIInt.PietRetOvCode))
                    rVal.PietContCode = HPStrToVBStr(New String(sQDBIInt.PietContCode))
                    rVal.PietContCode2 = HPStrToVBStr(New String(sQDBIInt.PietContCode2))
                    rVal.PietSpCode = HPStrToVBStr(New String(sQDBIInt.PietSpCode))
                    rVal.PietPayFreq = HPStrToVBStr(New String(sQDBIInt.PietPayFreq))
                    ' QDBI dates come from numeric text through HPUnsignedNumToVBDate, while the
                    ' HP branch uses COMPToVBDate. Both yield a Date, so callers see the same type
                    ' whichever format was read.
                    rVal.PietAssignDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PietAssignDate))
                    rVal.PietFund = HPStrToVBStr(New String(sQDBIInt.PietFund))
                    rVal.PietObject = HPStrToVBStr(New String(sQDBIInt.PietObject))
                    rVal.PietProgram = HPStrToVBStr(New String(sQDBIInt.PietProgram))
                    rVal.PietLocation = HPStrToVBStr(New String(sQDBIInt.PietLocation))
                    rVal.PietAdjPayCode(0) = HPStrToVBStr(New String(sQDBIInt.PietAdjPayCode_1))
                    rVal.PietAdjPayCode(1) = HPStrToVBStr(New String(sQDBIInt.PietAdjPayCode_2))
                    rVal.PietAdjPayCode(2) = HPStrToVBStr(New String(sQDBIInt.PietAdjPayCode_3))
                    ' Adjustment code, units and amount keep their source order: the _1 fields go
                    ' to index 0 of all three arrays. One index therefore describes one adjustment
                    ' across the three parallel arrays.
                    rVal.PietAdjUnits(0) = QDBISignedNumToVar(New String(sQDBIInt.PietAdjUnits_1), 2)
                    rVal.PietAdjUnits(1) = QDBISignedNumToVar(New String(sQDBIInt.PietAdjUnits_2), 2)
                    rVal.PietAdjUnits(2) = QDBISignedNumToVar(New String(sQDBIInt.PietAdjUnits_3), 2)
                    rVal.PietAdjAmount(0) = QDBISignedNumToVar(New String(sQDBIInt.PietAdjAmount_1), 2)
                    rVal.PietAdjAmount(1) = QDBISignedNumToVar(New String(sQDBIInt.PietAdjAmount_2), 2)
                    rVal.PietAdjAmount(2) = QDBISignedNumToVar(New String(sQDBIInt.PietAdjAmount_3), 2)
                    rVal.PietGross = QDBISignedNumToVar(New String(sQDBIInt.PietGross), 2)
                    rVal.PietPrimeJob = HPStrToVBStr(New String(sQDBIInt.PietPrimeJob))
                    rVal.PietUicCode = HPStrToVBStr(New String(sQDBIInt.PietUicCode))
                    rVal.PietMemberCode = HPStrToVBStr(New String(sQDBIInt.PietMemberCode))
                    rVal.PietPseudoCode = HPStrToVBStr(New String(sQDBIInt.PietPseudoCode))
                    rVal.PietAcctclass = HPStrToVBStr(New String(sQDBIInt.PietAcctclass))
                    rVal.PietPositNo = HPStrToVBStr(New String(sQDBIInt.PietPositNo))
                    rVal.PietPseudoErrFlag = HPStrToVBStr(New String(sQDBIInt.PietPseudoErrFlag))
                    rVal.PietPositionErrFlag = HPStrToVBStr(New String(sQDBIInt.PietPositionErrFlag))
                    rVal.PietMiscFlag(0) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_1))
                    rVal.PietMiscFlag(1) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_2))
                    rVal.PietMiscFlag(2) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_3))
                    rVal.PietMiscFlag(3) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_4))
                    rVal.PietMiscFlag(4) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_5))
                    rVal.PietMiscFlag(5) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_6))
                    rVal.PietMiscFlag(6) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_7))
                    rVal.PietMiscFlag(7) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_8))
                    rVal.PietMiscFlag(8) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_9))
                    rVal.PietMiscFlag(9) = HPStrToVBStr(New String(sQDBIInt.PietMiscFlag_10))
                    rVal.PietSumdefAmt = QDBISignedNumToVar(New String(sQDBIInt.PietSumdefAmt), 2)
                    rVal.PietBenAmt(0) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_1), 2)
                    rVal.PietBenAmt(1) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_2), 2)
                    rVal.PietBenAmt(2) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_3), 2)
                    rVal.PietBenAmt(3) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_4), 2)
                    rVal.PietBenAmt(4) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_5), 2)
                    rVal.PietBenAmt(5) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_6), 2)
                    rVal.PietBenAmt(6) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_7), 2)
                    rVal.PietBenAmt(7) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_8), 2)
                    rVal.PietBenAmt(8) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_9), 2)
                    rVal.PietBenAmt(9) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_10), 2)
                    rVal.PietBenAmt(10) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_11), 2)
                    rVal.PietBenAmt(11) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_12), 2)
                    rVal.PietBenAmt(12) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_13), 2)
                    rVal.PietBenAmt(13) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_14), 2)
                    rVal.PietBenAmt(14) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_15), 2)
                    rVal.PietBenAmt(15) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_16), 2)
                    rVal.PietBenAmt(16) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_17), 2)
                    rVal.PietBenAmt(17) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_18), 2)
                    rVal.PietBenAmt(18) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_19), 2)
                    rVal.PietBenAmt(19) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_20), 2)
                    rVal.PietBenAmt(20) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_21), 2)
                    rVal.PietBenAmt(21) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_22), 2)
                    rVal.PietBenAmt(22) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_23), 2)
                    rVal.PietBenAmt(23) = QDBISignedNumToVar(New String(sQDBIInt.PietBenAmt_24), 2)
                    rVal.PietRetEarn = QDBISignedNumToVar(New String(sQDBIInt.PietRetEarn), 2)
                    rVal.PietRfu = HPStrToVBStr(New String(sQDBIInt.PietRfu))
                    rVal.PietAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PietAuditDate))
                    ' AuditTime passes 0 as the second argument here and in the HP branch, and the
                    ' result is narrowed into the Integer field.
                    rVal.PietAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.PietAuditTime), 0)
                    rVal.PietAuditId = HPStrToVBStr(New String(sQDBIInt.PietAuditId))
                Else
                    ' Any format other than QDBI is parsed into sHPInt. Unlike the QDBI branch,
                    ' every field of the structure, including PietSsn0 and PietSsn02, is assigned
                    ' from its own source field.
                    sHPInt = sHPInt.FromString(str)
                    rVal.PietDiSsn = HPStrToVBStr(New String(sHPInt.PietDiSsn))
                    rVal.PietSsn0 = HPStrToVBStr(New String(sHPInt.PietSsn0))
                    rVal.PietSsn = HPStrToVBStr(New String(sHPInt.PietSsn))
                    rVal.PietDiNo = HPStrToVBStr(New String(sHPInt.PietDiNo))
                    rVal.PietYrNo = HPStrToVBStr(New String(sHPInt.PietYrNo))
                    rVal.PietId = HPStrToVBStr(New String(sHPInt.PietId))
                    rVal.PietSsn02 = HPStrToVBStr(New String(sHPInt.PietSsn02))
                    rVal.PietSsn2 = HPStrToVBStr(New String(sHPInt.PietSsn2))
                    rVal.PietSeq = HPStrToVBStr(New String(sHPInt.PietSeq))
                    rVal.PietSeqNo = HPStrToVBStr(New String(sHPInt.PietSeqNo))
                    rVal.PietJobNo = HPStrToVBStr(New String(sHPInt.PietJobNo))
                    rVal.PietPayType = HPStrToVBStr(New String(sHPInt.PietPayType))
                    rVal.PietPayType2 = HPStrToVBStr(New String(sHPInt.PietPayType2))
                    ' Packed fields go through COMP3ToVar with two numbers each. Most amounts pass
                    ' 5 and 2, PctWorked passes 3 and 4, and SumdefAmt passes 9 and 2. A change to
                    ' one of these fields in the HP layout needs its pair updated here.
                    rVal.PietPayRate = COMP3ToVar(New String(sHPInt.PietPayRate), 5, 2)
                    rVal.PietPctWorked = COMP3ToVar(New String(sHPInt.PietPctWorked), 3, 4)
                    rVal.PietRetCode = HPStrToVBStr(New String(sHPInt.PietRetCode))
                    rVal.PietRetOvCode = HPStrToVBStr(New String(sHPInt.PietRetOvCode))
                    rVal.PietContCode = HPStrToVBStr(New String(sHPInt.PietContCode))
                    rVal.PietContCode2 = HPStrToVBStr(New String(sHPInt.PietContCode2))
                    rVal.PietSpCode = HPStrToVBStr(New String(sHPInt.PietSpCode))
                    rVal.PietPayFreq = HPStrToVBStr(New String(sHPInt.PietPayFreq))
                    rVal.PietAssignDate = COMPToVBDate(New String(sHPInt.PietAssignDate))
                    rVal.PietFund = HPStrToVBStr(New String(sHPInt.PietFund))
                    rVal.PietObject = HPStrToVBStr(New String(sHPInt.PietObject))
                    rVal.PietProgram = HPStrToVBStr(New String(sHPInt.PietProgram))
                    rVal.PietLocation = HPStrToVBStr(New String(sHPInt.PietLocation))
                    rVal.PietAdjPayCode(0) = HPStrToVBStr(New String(sHPInt.PietAdjPayCode_1))
                    rVal.PietAdjPayCode(1) = HPStrToVBStr(New String(sHPInt.PietAdjPayCode_2))
                    rVal.PietAdjPayCode(2) = HPStrToVBStr(New String(sHPInt.PietAdjPayCode_3))
                    rVal.PietAdjUnits(0) = COMP3ToVar(New String(sHPInt.PietAdjUnits_1), 5, 2)
                    rVal.PietAdjUnits(1) = COMP3ToVar(New String(sHPInt.PietAdjUnits_2), 5, 2)
                    rVal.PietAdjUnits(2) = COMP3ToVar(New String(sHPInt.PietAdjUnits_3), 5, 2)
                    rVal.PietAdjAmount(0) = COMP3ToVar(New String(sHPInt.PietAdjAmount_1), 5, 2)
                    rVal.PietAdjAmount(1) = COMP3ToVar(New String(sHPInt.PietAdjAmount_2), 5, 2)
                    rVal.PietAdjAmount(2) = COMP3ToVar(New String(sHPInt.PietAdjAmount_3), 5, 2)
                    rVal.PietGross = COMP3ToVar(New String(sHPInt.PietGross), 5, 2)
                    rVal.PietPrimeJob = HPStrToVBStr(New String(sHPInt.PietPrimeJob))
                    rVal.PietUicCode = HPStrToVBStr(New String(sHPInt.PietUicCode))
                    rVal.PietMemberCode = HPStrToVBStr(New String(sHPInt.PietMemberCode))
                    rVal.PietPseudoCode = HPStrToVBStr(New String(sHPInt.PietPseudoCode))
                    rVal.PietAcctclass = HPStrToVBStr(New String(sHPInt.PietAcctclass))
                    rVal.PietPositNo = HPStrToVBStr(New String(sHPInt.PietPositNo))
                    rVal.PietPseudoErrFlag = HPStrToVBStr(New String(sHPInt.PietPseudoErrFlag))
                    rVal.PietPositionErrFlag = HPStrToVBStr(New String(sHPInt.PietPositionErrFlag))
                    rVal.PietMiscFlag(0) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_1))
                    rVal.PietMiscFlag(1) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_2))
                    rVal.PietMiscFlag(2) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_3))
                    rVal.PietMiscFlag(3) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_4))
                    rVal.PietMiscFlag(4) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_5))
                    rVal.PietMiscFlag(5) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_6))
                    rVal.PietMiscFlag(6) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_7))
                    rVal.PietMiscFlag(7) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_8))
                    rVal.PietMiscFlag(8) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_9))
                    rVal.PietMiscFlag(9) = HPStrToVBStr(New String(sHPInt.PietMiscFlag_10))
                    ' SumdefAmt is the only packed field whose first argument is 9. The QDBI
                    ' branch gives it the same 2 as the other amounts.
                    rVal.PietSumdefAmt = COMP3ToVar(New String(sHPInt.PietSumdefAmt), 9, 2)
                    rVal.PietBenAmt(0) = COMP3ToVar(New String(sHPInt.PietBenAmt_1), 5, 2)
                    rVal.PietBenAmt(1) = COMP3ToVar(New String(sHPInt.PietBenAmt_2), 5, 2)
                    rVal.PietBenAmt(2) = COMP3ToVar(New String(sHPInt.PietBenAmt_3), 5, 2)
                    rVal.PietBenAmt(3) = COMP3ToVar(New String(sHPInt.PietBenAmt_4), 5, 2)
                    rVal.PietBenAmt(4) = COMP3ToVar(New String(sHPInt.PietBenAmt_5), 5, 2)
                    rVal.PietBenAmt(5) = COMP3ToVar(New String(sHPInt.PietBenAmt_6), 5, 2)
                    rVal.PietBenAmt(6) = COMP3ToVar(New String(sHPInt.PietBenAmt_7), 5, 2)
                    rVal.PietBenAmt(7) = COMP3ToVar(New String(sHPInt.PietBenAmt_8), 5, 2)
                    rVal.PietBenAmt(8) = COMP3ToVar(New String(sHPInt.PietBenAmt_9), 5, 2)
                    rVal.PietBenAmt(9) = COMP3ToVar(New String(sHPInt.PietBenAmt_10), 5, 2)
                    rVal.PietBenAmt(10) = COMP3ToVar(New String(sHPInt.PietBenAmt_11), 5, 2)
                    rVal.PietBenAmt(11) = COMP3ToVar(New String(sHPInt.PietBenAmt_12), 5, 2)
                    rVal.PietBenAmt(12) = COMP3ToVar(New String(sHPInt.PietBenAmt_13), 5, 2)
                    rVal.PietBenAmt(13) = COMP3ToVar(New String(sHPInt.PietBenAmt_14), 5, 2)
                    rVal.PietBenAmt(14) = COMP3ToVar(New String(sHPInt.PietBenAmt_15), 5, 2)
                    rVal.PietBenAmt(15) = COMP3ToVar(New String(sHPInt.PietBenAmt_16), 5, 2)
                    rVal.PietBenAmt(16) = COMP3ToVar(New String(sHPInt.PietBenAmt_17), 5, 2)
                    rVal.PietBenAmt(17) = COMP3ToVar(New String(sHPInt.PietBenAmt_18), 5, 2)
                    rVal.PietBenAmt(18) = COMP3ToVar(New String(sHPInt.PietBenAmt_19), 5, 2)
                    rVal.PietBenAmt(19) = COMP3ToVar(New String(sHPInt.PietBenAmt_20), 5, 2)
                    rVal.PietBenAmt(20) = COMP3ToVar(New String(sHPInt.PietBenAmt_21), 5, 2)
                    rVal.PietBenAmt(21) = COMP3ToVar(New String(sHPInt.PietBenAmt_22), 5, 2)
                    rVal.PietBenAmt(22) = COMP3ToVar(New String(sHPInt.PietBenAmt_23), 5, 2)
                    rVal.PietBenAmt(23) = COMP3ToVar(New String(sHPInt.PietBenAmt_24), 5, 2)
                    rVal.PietRetEarn = COMP3ToVar(New String(sHPInt.PietRetEarn), 5, 2)
                    rVal.PietRfu = HPStrToVBStr(New String(sHPInt.PietRfu))
                    ' In this format the audit date and time are read with COMPToVBDate and
                    ' COMPToVar rather than the COMP3 converter used for amounts.
                    rVal.PietAuditDate = COMPToVBDate(New String(sHPInt.PietAuditDate))
                    rVal.PietAuditTime = COMPToVar(New String(sHPInt.PietAuditTime), 0)
                    rVal.PietAuditId = HPStrToVBStr(New String(sHPInt.PietAuditId))
                End If
                ' Reached only when every conversion succeeded, so a partly filled record is never
                ' returned.
                Return rVal
            Catch ex As Exception
                ' MsgBox shows the message and stack trace modally before the rethrow. The
                ' exception does not reach the caller until the box is dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" &
                        ex.Message.ToString & "<stacktrace>" &
                        ex.StackTrace.ToString)
                ' The ApplicationException carries the original message and trace only as text,
                ' with no inner exception. Callers see this type rather than the original one and
                ' must read Message for the cause.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" &
                                ex.Message.ToString & "<stacktrace>" &
                                ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Implements the interface's writer. obj is not used: the text comes from AsString on this
        ''' instance with the given format string, whatever record obj holds.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Implements the interface's reader by forwarding to FromString. Because this is a
        ''' structure, the returned interface refers to a boxed copy of the new record, so changes
        ''' made through it do not affect this instance.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
