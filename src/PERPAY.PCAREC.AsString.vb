' Turns one PCAREC record into a single string in one of two layouts, chosen by AsString's format
' argument. For "QDBI" it copies the structure's values into the sQDBIInt buffer, picking a helper
' by kind of value: padded text goes through VBStrToHPStr, counts and codes through
' VarToHPUnsignedNum, amounts through VarToQDBISignedNum, dates through VBDateToHPUnsignedNum and
' the year through VBStrToQDBIYear. It then returns that buffer's own AsString. Any other format
' writes only PcaDiNo into sHPInt and returns sHPInt.AsString. Neither buffer is declared in the
' method, so fields a call doesn't assign keep their earlier contents, and a failure in either
' branch shows a message box before it is rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PCAREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Interface Methods"

#Region "Protected/Friend methods (to be implemented by interfaced class)"

        'NONE

#End Region

#Region "Public methods (to be implemented by interfaced class)"

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers can reach it through the interface
        ''' as well as on PCAREC directly. The method builds no text itself: it loads a buffer and
        ''' hands back whatever that buffer's AsString produces. Each call reloads the buffer from
        ''' the structure's current values, so two calls with no change to the record in between
        ''' write the same field values twice.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format is matched after trimming and upper-casing, so " qdbi " and "Qdbi" both
            ' select the QDBI layout. Anything else, including an empty string or a Nothing
            ' argument (which compares as empty here), falls into Case Else and gets the HP
            ' layout.
            Select Case Trim(UCase(DataFormatString))

                ' QDBI layout: each assignment below converts one value of this structure into the
                ' matching field of sQDBIInt. Array members are spread into numbered fields, with
                ' element 0 going to _1, element 1 to _2, and so on.
                Case "QDBI"
                    ' A single Try covers the whole load, so the first conversion that throws
                    ' stops all the rest. Fields assigned before it stay changed in sQDBIInt, and
                    ' no string is returned.
                    Try


                        ' Inside this With, each leading dot writes straight into sQDBIInt. The
                        ' same member names appear on both sides: .PcaState is the buffer field,
                        ' while PcaState is this structure's own value. Dropping or adding a dot
                        ' therefore swaps source and target without any compile error.
                        With sQDBIInt
                            '----------------------
                            'Populate QDBI Structure
                            '----------------------


                            'Convert all values to the correct format and place into the record buffer
                            .PcaDiNo = InflateString(PcaDiNo, 3, "0", False)
                            ' Unsigned numeric fields take the value as it stands, with a width
                            ' argument (9 here) and no Nothing guard. The PcaDiNo line above
                            ' likewise passes its value unchecked to InflateString, with 3 and
                            ' "0". So whatever these helpers do with an empty, Nothing or
                            ' over-long value decides what lands in the buffer.
                            .PcaSsn = VarToHPUnsignedNum(PcaSsn, 9)               'Get numeric ssn with no dashes
                            ' The year is padded to four characters before VBStrToQDBIYear sees
                            ' it, and a Nothing year is replaced by four spaces. The guard matters
                            ' because calling PadRight on Nothing throws a NullReferenceException.
                            ' Example: "98" arrives as "98" plus two spaces, and "XXXX" is passed
                            ' unchanged on both paths.
                            If Not PcaYrNo Is Nothing Then .PcaYrNo = VBStrToQDBIYear(PcaYrNo.PadRight(4), "XXXX") Else .PcaYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            ' PcaWrNoPrefix and PcaWrNo go out as two separate unsigned numbers, 2
                            ' and 8 wide, not as one combined value.
                            .PcaWrNoPrefix = VarToHPUnsignedNum(PcaWrNoPrefix, 2)
                            .PcaWrNo = VarToHPUnsignedNum(PcaWrNo, 8)
                            ' Dates go through VBDateToHPUnsignedNum with no width argument, so
                            ' the output size of a date is fixed by that helper, not here.
                            ' PcaDatePerStart and PcaDatePerEnd take the same path.
                            .PcaDatePaid = VBDateToHPUnsignedNum(PcaDatePaid)     'New format for Y2K
                            .PcaDatePerStart = VBDateToHPUnsignedNum(PcaDatePerStart)  'New format for Y2K
                            .PcaDatePerEnd = VBDateToHPUnsignedNum(PcaDatePerEnd)  'New format for Y2K
                            ' Every text field follows one pattern. A non-Nothing value is padded
                            ' on the right with spaces to the field width and passed with that
                            ' width to VBStrToHPStr; Nothing becomes a run of spaces of the same
                            ' width. PadRight never shortens, so a 25-character last name reaches
                            ' VBStrToHPStr still 25 long, and what happens to the extra five
                            ' characters depends entirely on that helper. When changing a width,
                            ' update the PadRight, Space and width arguments together.
                            If Not PcaLastName Is Nothing Then .PcaLastName = VBStrToHPStr(PcaLastName.PadRight(20), 20) Else .PcaLastName = VBStrToHPStr(Space(20), 20)
                            If Not PcaFirstName Is Nothing Then .PcaFirstName = VBStrToHPStr(PcaFirstName.PadRight(20), 20) Else .PcaFirstName = VBStrToHPStr(Space(20), 20)
                            ' PcaMidInit gets a 20-wide field, the same as the two names above it.
                            If Not PcaMidInit Is Nothing Then .PcaMidInit = VBStrToHPStr(PcaMidInit.PadRight(20), 20) Else .PcaMidInit = VBStrToHPStr(Space(20), 20)
                            If Not PcaStreet Is Nothing Then .PcaStreet = VBStrToHPStr(PcaStreet.PadRight(30), 30) Else .PcaStreet = VBStrToHPStr(Space(30), 30)
                            ' Worked widths: a city of 11 characters gains 7 spaces to reach 18,
                            ' and a Nothing city becomes 18 spaces.
                            If Not PcaCity Is Nothing Then .PcaCity = VBStrToHPStr(PcaCity.PadRight(18), 18) Else .PcaCity = VBStrToHPStr(Space(18), 18)
                            ' PcaState through PcaBuNo are each 2 wide, so a one-character value
                            ' such as "M" goes out as "M" followed by one space.
                            If Not PcaState Is Nothing Then .PcaState = VBStrToHPStr(PcaState.PadRight(2), 2) Else .PcaState = VBStrToHPStr(Space(2), 2)
                            ' A five-digit zip such as "12345" is padded with five spaces to fill
                            ' the 10-wide field, and it stays text rather than becoming a number.
                            If Not PcaZipCode Is Nothing Then .PcaZipCode = VBStrToHPStr(PcaZipCode.PadRight(10), 10) Else .PcaZipCode = VBStrToHPStr(Space(10), 10)
                            If Not PcaSex Is Nothing Then .PcaSex = VBStrToHPStr(PcaSex.PadRight(2), 2) Else .PcaSex = VBStrToHPStr(Space(2), 2)
                            If Not PcaEthnic Is Nothing Then .PcaEthnic = VBStrToHPStr(PcaEthnic.PadRight(2), 2) Else .PcaEthnic = VBStrToHPStr(Space(2), 2)
                            If Not PcaEmpType Is Nothing Then .PcaEmpType = VBStrToHPStr(PcaEmpType.PadRight(2), 2) Else .PcaEmpType = VBStrToHPStr(Space(2), 2)
                            If Not PcaBuNo Is Nothing Then .PcaBuNo = VBStrToHPStr(PcaBuNo.PadRight(2), 2) Else .PcaBuNo = VBStrToHPStr(Space(2), 2)
                            ' The ten leave balances are read from PcaLeaveBal at indexes 0 to 9.
                            ' If that array is Nothing or has fewer than ten elements, the
                            ' indexing throws and the Catch below reports it. Each balance goes
                            ' through VarToQDBISignedNum with 7 and 2, the same pair used by most
                            ' amounts in this record.
                            .PcaLeaveBal_1 = VarToQDBISignedNum(PcaLeaveBal(0), 7, 2)
                            .PcaLeaveBal_2 = VarToQDBISignedNum(PcaLeaveBal(1), 7, 2)
                            .PcaLeaveBal_3 = VarToQDBISignedNum(PcaLeaveBal(2), 7, 2)
                            .PcaLeaveBal_4 = VarToQDBISignedNum(PcaLeaveBal(3), 7, 2)
                            .PcaLeaveBal_5 = VarToQDBISignedNum(PcaLeaveBal(4), 7, 2)
                            .PcaLeaveBal_6 = VarToQDBISignedNum(PcaLeaveBal(5), 7, 2)
                            .PcaLeaveBal_7 = VarToQDBISignedNum(PcaLeaveBal(6), 7, 2)

                            .PcaLeaveBal_8 = VarToQDBISignedNum(PcaLeaveBal(7), 7, 2)
                            .PcaLeaveBal_9 = VarToQDBISignedNum(PcaLeaveBal(8), 7, 2)
                            ' Index 9 is the last element read, so PcaLeaveBal needs an upper
                            ' bound of at least 9.
                            .PcaLeaveBal_10 = VarToQDBISignedNum(PcaLeaveBal(9), 7, 2)

                            ' One-character flags still use the pad-or-space pattern. An empty
                            ' string is padded to one space, which gives the same output as
                            ' Nothing.
                            If Not PcaLeaveUnitType Is Nothing Then .PcaLeaveUnitType = VBStrToHPStr(PcaLeaveUnitType.PadRight(1), 1) Else .PcaLeaveUnitType = VBStrToHPStr(Space(1), 1)
                            ' Each element of PcaLeaveActive is checked on its own, so a Nothing
                            ' entry inside the array becomes a space. A Nothing array, however,
                            ' has no guard and throws at the first index.
                            If Not PcaLeaveActive(0) Is Nothing Then .PcaLeaveActive_1 = VBStrToHPStr(PcaLeaveActive(0).PadRight(1), 1) Else .PcaLeaveActive_1 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(1) Is Nothing Then .PcaLeaveActive_2 = VBStrToHPStr(PcaLeaveActive(1).PadRight(1), 1) Else .PcaLeaveActive_2 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(2) Is Nothing Then .PcaLeaveActive_3 = VBStrToHPStr(PcaLeaveActive(2).PadRight(1), 1) Else .PcaLeaveActive_3 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(3) Is Nothing Then .PcaLeaveActive_4 = VBStrToHPStr(PcaLeaveActive(3).PadRight(1), 1) Else .PcaLeaveActive_4 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(4) Is Nothing Then .PcaLeaveActive_5 = VBStrToHPStr(PcaLeaveActive(4).PadRight(1), 1) Else .PcaLeaveActive_5 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(5) Is Nothing Then .PcaLeaveActive_6 = VBStrToHPStr(PcaLeaveActive(5).PadRight(1), 1) Else .PcaLeaveActive_6 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(6) Is Nothing Then .PcaLeaveActive_7 = VBStrToHPStr(PcaLeaveActive(6).PadRight(1), 1) Else .PcaLeaveActive_7 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(7) Is Nothing Then .PcaLeaveActive_8 = VBStrToHPStr(PcaLeaveActive(7).PadRight(1), 1) Else .PcaLeaveActive_8 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(8) Is Nothing Then .PcaLeaveActive_9 = VBStrToHPStr(PcaLeaveActive(8).PadRight(1), 1) Else .PcaLeaveActive_9 = VBStrToHPStr(Space(1), 1)
                            If Not PcaLeaveActive(9) Is Nothing Then .PcaLeaveActive_10 = VBStrToHPStr(PcaLeaveActive(9).PadRight(1), 1) Else .PcaLeaveActive_10 = VBStrToHPStr(Space(1), 1)

                            ' PcaMStat, like the tax groups that follow, has five slots read at
                            ' indexes 0 to 4. These groups need only five elements, against ten
                            ' for the leave groups.
                            If Not PcaMStat(0) Is Nothing Then .PcaMStat_1 = VBStrToHPStr(PcaMStat(0).PadRight(1), 1) Else .PcaMStat_1 = VBStrToHPStr(Space(1), 1)
                            If Not PcaMStat(1) Is Nothing Then .PcaMStat_2 = VBStrToHPStr(PcaMStat(1).PadRight(1), 1) Else .PcaMStat_2 = VBStrToHPStr(Space(1), 1)
                            If Not PcaMStat(2) Is Nothing Then .PcaMStat_3 = VBStrToHPStr(PcaMStat(2).PadRight(1), 1) Else .PcaMStat_3 = VBStrToHPStr(Space(1), 1)
                            If Not PcaMStat(3) Is Nothing Then .PcaMStat_4 = VBStrToHPStr(PcaMStat(3).PadRight(1), 1) Else .PcaMStat_4 = VBStrToHPStr(Space(1), 1)
                            If Not PcaMStat(4) Is Nothing Then .PcaMStat_5 = VBStrToHPStr(PcaMStat(4).PadRight(1), 1) Else .PcaMStat_5 = VBStrToHPStr(Space(1), 1)

                            ' Each element of PcaExem and PcaExemA is sent as its own 2-wide
                            ' unsigned number, with no Nothing check on the element.
                            .PcaExem_1 = VarToHPUnsignedNum(PcaExem(0), 2)
                            .PcaExem_2 = VarToHPUnsignedNum(PcaExem(1), 2)
                            .PcaExem_3 = VarToHPUnsignedNum(PcaExem(2), 2)
                            .PcaExem_4 = VarToHPUnsignedNum(PcaExem(3), 2)
                            .PcaExem_5 = VarToHPUnsignedNum(PcaExem(4), 2)
                            .PcaExemA_1 = VarToHPUnsignedNum(PcaExemA(0), 2)
                            .PcaExemA_2 = VarToHPUnsignedNum(PcaExemA(1), 2)
                            .PcaExemA_3 = VarToHPUnsignedNum(PcaExemA(2), 2)
                            .PcaExemA_4 = VarToHPUnsignedNum(PcaExemA(3), 2)
                            .PcaExemA_5 = VarToHPUnsignedNum(PcaExemA(4), 2)
                            ' Tax codes are 2-wide text per slot, with the same per-element
                            ' Nothing handling as the leave flags.
                            If Not PcaTaxCc(0) Is Nothing Then .PcaTaxCc_1 = VBStrToHPStr(PcaTaxCc(0).PadRight(2), 2) Else .PcaTaxCc_1 = VBStrToHPStr(Space(2), 2)
                            If Not PcaTaxCc(1) Is Nothing Then .PcaTaxCc_2 = VBStrToHPStr(PcaTaxCc(1).PadRight(2), 2) Else .PcaTaxCc_2 = VBStrToHPStr(Space(2), 2)
                            If Not PcaTaxCc(2) Is Nothing Then .PcaTaxCc_3 = VBStrToHPStr(PcaTaxCc(2).PadRight(2), 2) Else .PcaTaxCc_3 = VBStrToHPStr(Space(2), 2)
                            If Not PcaTaxCc(3) Is Nothing Then .PcaTaxCc_4 = VBStrToHPStr(PcaTaxCc(3).PadRight(2), 2) Else .PcaTaxCc_4 = VBStrToHPStr(Space(2), 2)
                            If Not PcaTaxCc(4) Is Nothing Then .PcaTaxCc_5 = VBStrToHPStr(PcaTaxCc(4).PadRight(2), 2) Else .PcaTaxCc_5 = VBStrToHPStr(Space(2), 2)

                            ' PcaExempt and PcaSpecRule are 1-wide flag slots. PadRight(1) does
                            ' not cut a value longer than one character.
                            If Not PcaExempt(0) Is Nothing Then .PcaExempt_1 = VBStrToHPStr(PcaExempt(0).PadRight(1), 1) Else .PcaExempt_1 = VBStrToHPStr(Space(1), 1)
                            If Not PcaExempt(1) Is Nothing Then .PcaExempt_2 = VBStrToHPStr(PcaExempt(1).PadRight(1), 1) Else .PcaExempt_2 = VBStrToHPStr(Space(1), 1)
                            If Not PcaExempt(2) Is Nothing Then .PcaExempt_3 = VBStrToHPStr(PcaExempt(2).PadRight(1), 1) Else .PcaExempt_3 = VBStrToHPStr(Space(1), 1)
                            If Not PcaExempt(3) Is Nothing Then .PcaExempt_4 = VBStrToHPStr(PcaExempt(3).PadRight(1), 1) Else .PcaExempt_4 = VBStrToHPStr(Space(1), 1)
                            If Not PcaExempt(4) Is Nothing Then .PcaExempt_5 = VBStrToHPStr(PcaExempt(4).PadRight(1), 1) Else .PcaExempt_5 = VBStrToHPStr(Space(1), 1)
                            If Not PcaSpecRule(0) Is Nothing Then .PcaSpecRule_1 = VBStrToHPStr(PcaSpecRule(0).PadRight(1), 1) Else .PcaSpecRule_1 = VBStrToHPStr(Space(1), 1)
                            If Not PcaSpecRule(1) Is Nothing Then .PcaSpecRule_2 = VBStrToHPStr(PcaSpecRule(1).PadRight(1), 1) Else .PcaSpecRule_2 = VBStrToHPStr(Space(1), 1)
                            If Not PcaSpecRule(2) Is Nothing Then .PcaSpecRule_3 = VBStrToHPStr(PcaSpecRule(2).PadRight(1), 1) Else .PcaSpecRule_3 = VBStrToHPStr(Space(1), 1)
                            If Not PcaSpecRule(3) Is Nothing Then .PcaSpecRule_4 = VBStrToHPStr(PcaSpecRule(3).PadRight(1), 1) Else .PcaSpecRule_4 = VBStrToHPStr(Space(1), 1)
                            If Not PcaSpecRule(4) Is Nothing Then .PcaSpecRule_5 = VBStrToHPStr(PcaSpecRule(4).PadRight(1), 1) Else .PcaSpecRule_5 = VBStrToHPStr(Space(1), 1)
                            ' PcaSpecAmt and PcaAtaxAmt use the pair 5 and 2, unlike the 7 and 2
                            ' used by the Ctd amounts and current amounts further down. Copying a
                            ' line from one group to the other would change its encoding.
                            .PcaSpecAmt_1 = VarToQDBISignedNum(PcaSpecAmt(0), 5, 2)
                            .PcaSpecAmt_2 = VarToQDBISignedNum(PcaSpecAmt(1), 5, 2)
                            .PcaSpecAmt_3 = VarToQDBISignedNum(PcaSpecAmt(2), 5, 2)
                            .PcaSpecAmt_4 = VarToQDBISignedNum(PcaSpecAmt(3), 5, 2)
                            .PcaSpecAmt_5 = VarToQDBISignedNum(PcaSpecAmt(4), 5, 2)
                            .PcaAtaxAmt_1 = VarToQDBISignedNum(PcaAtaxAmt(0), 5, 2)
                            .PcaAtaxAmt_2 = VarToQDBISignedNum(PcaAtaxAmt(1), 5, 2)
                            .PcaAtaxAmt_3 = VarToQDBISignedNum(PcaAtaxAmt(2), 5, 2)
                            .PcaAtaxAmt_4 = VarToQDBISignedNum(PcaAtaxAmt(3), 5, 2)
                            .PcaAtaxAmt_5 = VarToQDBISignedNum(PcaAtaxAmt(4), 5, 2)
                            If Not PcaAtaxDs(0) Is Nothing Then .PcaAtaxDs_1 = VBStrToHPStr(PcaAtaxDs(0).PadRight(2), 2) Else .PcaAtaxDs_1 = VBStrToHPStr(Space(2), 2)
                            If Not PcaAtaxDs(1) Is Nothing Then .PcaAtaxDs_2 = VBStrToHPStr(PcaAtaxDs(1).PadRight(2), 2) Else .PcaAtaxDs_2 = VBStrToHPStr(Space(2), 2)
                            If Not PcaAtaxDs(2) Is Nothing Then .PcaAtaxDs_3 = VBStrToHPStr(PcaAtaxDs(2).PadRight(2), 2) Else .PcaAtaxDs_3 = VBStrToHPStr(Space(2), 2)
                            If Not PcaAtaxDs(3) Is Nothing Then .PcaAtaxDs_4 = VBStrToHPStr(PcaAtaxDs(3).PadRight(2), 2) Else .PcaAtaxDs_4 = VBStrToHPStr(Space(2), 2)
                            If Not PcaAtaxDs(4) Is Nothing Then .PcaAtaxDs_5 = VBStrToHPStr(PcaAtaxDs(4).PadRight(2), 2) Else .PcaAtaxDs_5 = VBStrToHPStr(Space(2), 2)
                            ' From here to PcaControlGroup, every member is text except the
                            ' prenote date. Flags are 1 wide, codes 2, PcaBankAbaNo 10, and both
                            ' PcaBankAcctNo and PcaCuAcctNo 18.
                            If Not PcaBankHoldFlag Is Nothing Then .PcaBankHoldFlag = VBStrToHPStr(PcaBankHoldFlag.PadRight(1), 1) Else .PcaBankHoldFlag = VBStrToHPStr(Space(1), 1)
                            If Not PcaBankRfu Is Nothing Then .PcaBankRfu = VBStrToHPStr(PcaBankRfu.PadRight(1), 1) Else .PcaBankRfu = VBStrToHPStr(Space(1), 1)
                            If Not PcaPendRet Is Nothing Then .PcaPendRet = VBStrToHPStr(PcaPendRet.PadRight(2), 2) Else .PcaPendRet = VBStrToHPStr(Space(2), 2)
                            If Not PcaSmfStatus Is Nothing Then .PcaSmfStatus = VBStrToHPStr(PcaSmfStatus.PadRight(2), 2) Else .PcaSmfStatus = VBStrToHPStr(Space(2), 2)
                            .PcaApdPrenoteDate = VBDateToHPUnsignedNum(PcaApdPrenoteDate)   'New format for Y2K
                            If Not PcaBankTrType Is Nothing Then .PcaBankTrType = VBStrToHPStr(PcaBankTrType.PadRight(2), 2) Else .PcaBankTrType = VBStrToHPStr(Space(2), 2)
                            ' Bank and account numbers go through VBStrToHPStr as text, not
                            ' through a numeric helper, so no number conversion is applied to them
                            ' here.
                            If Not PcaBankAbaNo Is Nothing Then .PcaBankAbaNo = VBStrToHPStr(PcaBankAbaNo.PadRight(10), 10) Else .PcaBankAbaNo = VBStrToHPStr(Space(10), 10)
                            If Not PcaBankAcctNo Is Nothing Then .PcaBankAcctNo = VBStrToHPStr(PcaBankAcctNo.PadRight(18), 18) Else .PcaBankAcctNo = VBStrToHPStr(Space(18), 18)
                            If Not PcaCuAcctNo Is Nothing Then .PcaCuAcctNo = VBStrToHPStr(PcaCuAcctNo.PadRight(18), 18) Else .PcaCuAcctNo = VBStrToHPStr(Space(18), 18)
                            ' PcaCheckSort1 and PcaCheckSort2 are both 4-wide text, as is
                            ' PcaControlGroup below.
                            If Not PcaCheckSort1 Is Nothing Then .PcaCheckSort1 = VBStrToHPStr(PcaCheckSort1.PadRight(4), 4) Else .PcaCheckSort1 = VBStrToHPStr(Space(4), 4)
                            If Not PcaCheckSort2 Is Nothing Then .PcaCheckSort2 = VBStrToHPStr(PcaCheckSort2.PadRight(4), 4) Else .PcaCheckSort2 = VBStrToHPStr(Space(4), 4)
                            If Not PcaPcNo Is Nothing Then .PcaPcNo = VBStrToHPStr(PcaPcNo.PadRight(2), 2) Else .PcaPcNo = VBStrToHPStr(Space(2), 2)
                            If Not PcaEicMethod Is Nothing Then .PcaEicMethod = VBStrToHPStr(PcaEicMethod.PadRight(1), 1) Else .PcaEicMethod = VBStrToHPStr(Space(1), 1)
                            If Not PcaAccruePayroll Is Nothing Then .PcaAccruePayroll = VBStrToHPStr(PcaAccruePayroll.PadRight(1), 1) Else .PcaAccruePayroll = VBStrToHPStr(Space(1), 1)
                            If Not PcaControlGroup Is Nothing Then .PcaControlGroup = VBStrToHPStr(PcaControlGroup.PadRight(4), 4) Else .PcaControlGroup = VBStrToHPStr(Space(4), 4)
                            ' PcaRetSystem is a 2-wide unsigned number, while its neighbours
                            ' PcaRsAc and PcaRsGroup are text, 2 and 6 wide.
                            .PcaRetSystem = VarToHPUnsignedNum(PcaRetSystem, 2)
                            If Not PcaRsAc Is Nothing Then .PcaRsAc = VBStrToHPStr(PcaRsAc.PadRight(2), 2) Else .PcaRsAc = VBStrToHPStr(Space(2), 2)
                            If Not PcaRsGroup Is Nothing Then .PcaRsGroup = VBStrToHPStr(PcaRsGroup.PadRight(6), 6) Else .PcaRsGroup = VBStrToHPStr(Space(6), 6)
                            ' PcaRetRate is the only member converted with the pair 5 and 6.
                            ' Copying a neighbouring 7-and-2 line over it would change how it is
                            ' encoded.
                            .PcaRetRate = VarToQDBISignedNum(PcaRetRate, 5, 6)
                            If Not PcaRetMemberId Is Nothing Then .PcaRetMemberId = VBStrToHPStr(PcaRetMemberId.PadRight(20), 20) Else .PcaRetMemberId = VBStrToHPStr(Space(20), 20)
                            ' Five user-defined slots of 6 characters each, taken from
                            ' PcaUserDefined at indexes 0 to 4.
                            If Not PcaUserDefined(0) Is Nothing Then .PcaUserDefined_1 = VBStrToHPStr(PcaUserDefined(0).PadRight(6), 6) Else .PcaUserDefined_1 = VBStrToHPStr(Space(6), 6)
                            If Not PcaUserDefined(1) Is Nothing Then .PcaUserDefined_2 = VBStrToHPStr(PcaUserDefined(1).PadRight(6), 6) Else .PcaUserDefined_2 = VBStrToHPStr(Space(6), 6)
                            If Not PcaUserDefined(2) Is Nothing Then .PcaUserDefined_3 = VBStrToHPStr(PcaUserDefined(2).PadRight(6), 6) Else .PcaUserDefined_3 = VBStrToHPStr(Space(6), 6)
                            If Not PcaUserDefined(3) Is Nothing Then .PcaUserDefined_4 = VBStrToHPStr(PcaUserDefined(3).PadRight(6), 6) Else .PcaUserDefined_4 = VBStrToHPStr(Space(6), 6)
                            If Not PcaUserDefined(4) Is Nothing Then .PcaUserDefined_5 = VBStrToHPStr(PcaUserDefined(4).PadRight(6), 6) Else .PcaUserDefined_5 = VBStrToHPStr(Space(6), 6)
                            ' The last-check date, number and amount use three different helpers:
                            ' date conversion, an 8-wide unsigned number, and a signed number with
                            ' 5 and 2.
                            .PcaLastCheckDate = VBDateToHPUnsignedNum(PcaLastCheckDate)   'New format for Y2K
                            .PcaLastCheckNum = VarToHPUnsignedNum(PcaLastCheckNum, 8)
                            .PcaLastCheckAmt = VarToQDBISignedNum(PcaLastCheckAmt, 5, 2)
                            ' The record begin and count members are all 9-wide unsigned numbers,
                            ' and each Beg value is written just before its Cnt.
                            .PcaBRecBeg = VarToHPUnsignedNum(PcaBRecBeg, 9)
                            .PcaBRecCnt = VarToHPUnsignedNum(PcaBRecCnt, 9)
                            .PcaDRecBeg = VarToHPUnsignedNum(PcaDRecBeg, 9)
                            .PcaDRecCnt = VarToHPUnsignedNum(PcaDRecCnt, 9)
                            .PcaFRecBeg = VarToHPUnsignedNum(PcaFRecBeg, 9)
                            .PcaFRecCnt = VarToHPUnsignedNum(PcaFRecCnt, 9)
                            .PcaHRecBeg = VarToHPUnsignedNum(PcaHRecBeg, 9)
                            .PcaHRecCnt = VarToHPUnsignedNum(PcaHRecCnt, 9)
                            ' Pca1RecBeg through Pca3RecCnt continue the same 9-wide
                            ' begin-and-count pattern.
                            .Pca1RecBeg = VarToHPUnsignedNum(Pca1RecBeg, 9)
                            .Pca1RecCnt = VarToHPUnsignedNum(Pca1RecCnt, 9)
                            .Pca2RecBeg = VarToHPUnsignedNum(Pca2RecBeg, 9)
                            .Pca2RecCnt = VarToHPUnsignedNum(Pca2RecCnt, 9)
                            .Pca3RecBeg = VarToHPUnsignedNum(Pca3RecBeg, 9)
                            .Pca3RecCnt = VarToHPUnsignedNum(Pca3RecCnt, 9)
                            .Pca4RecBeg = VarToHPUnsignedNum(Pca4RecBeg, 9)
                            .PcaRecCnt = VarToHPUnsignedNum(PcaRecCnt, 9)
                            ' The Ctd members, and later the members of the same names without
                            ' Ctd, all use 7 and 2. Their array groups have five slots, except the
                            ' RetS groups, which have three.
                            .PcaCtdGross = VarToQDBISignedNum(PcaCtdGross, 7, 2)
                            .PcaCtdCarGross = VarToQDBISignedNum(PcaCtdCarGross, 7, 2)
                            ' PcaCtdImputedGross must hold at least five elements. Each index from
                            ' 0 to 4 is read with no check, and the element values go straight to
                            ' VarToQDBISignedNum.
                            .PcaCtdImputedGross_1 = VarToQDBISignedNum(PcaCtdImputedGross(0), 7, 2)
                            .PcaCtdImputedGross_2 = VarToQDBISignedNum(PcaCtdImputedGross(1), 7, 2)
                            .PcaCtdImputedGross_3 = VarToQDBISignedNum(PcaCtdImputedGross(2), 7, 2)
                            .PcaCtdImputedGross_4 = VarToQDBISignedNum(PcaCtdImputedGross(3), 7, 2)
                            .PcaCtdImputedGross_5 = VarToQDBISignedNum(PcaCtdImputedGross(4), 7, 2)
                            .PcaCtdTaiGross_1 = VarToQDBISignedNum(PcaCtdTaiGross(0), 7, 2)
                            .PcaCtdTaiGross_2 = VarToQDBISignedNum(PcaCtdTaiGross(1), 7, 2)
                            .PcaCtdTaiGross_3 = VarToQDBISignedNum(PcaCtdTaiGross(2), 7, 2)
                            .PcaCtdTaiGross_4 = VarToQDBISignedNum(PcaCtdTaiGross(3), 7, 2)
                            .PcaCtdTaiGross_5 = VarToQDBISignedNum(PcaCtdTaiGross(4), 7, 2)
                            .PcaCtdTsa_1 = VarToQDBISignedNum(PcaCtdTsa(0), 7, 2)
                            .PcaCtdTsa_2 = VarToQDBISignedNum(PcaCtdTsa(1), 7, 2)
                            .PcaCtdTsa_3 = VarToQDBISignedNum(PcaCtdTsa(2), 7, 2)
                            .PcaCtdTsa_4 = VarToQDBISignedNum(PcaCtdTsa(3), 7, 2)
                            .PcaCtdTsa_5 = VarToQDBISignedNum(PcaCtdTsa(4), 7, 2)
                            ' PcaCtdDefComp is a single amount placed between the five-slot
                            ' groups.
                            .PcaCtdDefComp = VarToQDBISignedNum(PcaCtdDefComp, 7, 2)
                            .PcaCtdNtxGross_1 = VarToQDBISignedNum(PcaCtdNtxGross(0), 7, 2)
                            .PcaCtdNtxGross_2 = VarToQDBISignedNum(PcaCtdNtxGross(1), 7, 2)
                            .PcaCtdNtxGross_3 = VarToQDBISignedNum(PcaCtdNtxGross(2), 7, 2)
                            .PcaCtdNtxGross_4 = VarToQDBISignedNum(PcaCtdNtxGross(3), 7, 2)
                            .PcaCtdNtxGross_5 = VarToQDBISignedNum(PcaCtdNtxGross(4), 7, 2)
                            .PcaCtdTaiTax_1 = VarToQDBISignedNum(PcaCtdTaiTax(0), 7, 2)
                            .PcaCtdTaiTax_2 = VarToQDBISignedNum(PcaCtdTaiTax(1), 7, 2)
                            .PcaCtdTaiTax_3 = VarToQDBISignedNum(PcaCtdTaiTax(2), 7, 2)
                            .PcaCtdTaiTax_4 = VarToQDBISignedNum(PcaCtdTaiTax(3), 7, 2)
                            .PcaCtdTaiTax_5 = VarToQDBISignedNum(PcaCtdTaiTax(4), 7, 2)
                            ' PcaCtdFicaGross through PcaCtdSui are single values. Each Gross
                            ' member is written just before the member of the same name without
                            ' Gross; PcaCtdSurvBen has no Gross member.
                            .PcaCtdFicaGross = VarToQDBISignedNum(PcaCtdFicaGross, 7, 2)
                            .PcaCtdFica = VarToQDBISignedNum(PcaCtdFica, 7, 2)
                            .PcaCtdMedicareGross = VarToQDBISignedNum(PcaCtdMedicareGross, 7, 2)
                            .PcaCtdMedicare = VarToQDBISignedNum(PcaCtdMedicare, 7, 2)
                            .PcaCtdSurvBen = VarToQDBISignedNum(PcaCtdSurvBen, 7, 2)
                            .PcaCtdSdiGross = VarToQDBISignedNum(PcaCtdSdiGross, 7, 2)
                            .PcaCtdSdi = VarToQDBISignedNum(PcaCtdSdi, 7, 2)
                            .PcaCtdSuiGross = VarToQDBISignedNum(PcaCtdSuiGross, 7, 2)
                            .PcaCtdSui = VarToQDBISignedNum(PcaCtdSui, 7, 2)
                            ' The RetS groups read only indexes 0 to 2, so three-element arrays
                            ' are enough for them even though the neighbouring groups need five.
                            .PcaCtdRetSPaid_1 = VarToQDBISignedNum(PcaCtdRetSPaid(0), 7, 2)
                            .PcaCtdRetSPaid_2 = VarToQDBISignedNum(PcaCtdRetSPaid(1), 7, 2)
                            .PcaCtdRetSPaid_3 = VarToQDBISignedNum(PcaCtdRetSPaid(2), 7, 2)
                            ' PcaCtdDed, PcaCtdEic and PcaCtdNetPay are single values, not arrays.
                            .PcaCtdDed = VarToQDBISignedNum(PcaCtdDed, 7, 2)
                            .PcaCtdEic = VarToQDBISignedNum(PcaCtdEic, 7, 2)
                            .PcaCtdNetPay = VarToQDBISignedNum(PcaCtdNetPay, 7, 2)
                            .PcaCtdRetSTs_1 = VarToQDBISignedNum(PcaCtdRetSTs(0), 7, 2)
                            .PcaCtdRetSTs_2 = VarToQDBISignedNum(PcaCtdRetSTs(1), 7, 2)
                            .PcaCtdRetSTs_3 = VarToQDBISignedNum(PcaCtdRetSTs(2), 7, 2)
                            .PcaCtdRetSEmpr_1 = VarToQDBISignedNum(PcaCtdRetSEmpr(0), 7, 2)
                            .PcaCtdRetSEmpr_2 = VarToQDBISignedNum(PcaCtdRetSEmpr(1), 7, 2)
                            .PcaCtdRetSEmpr_3 = VarToQDBISignedNum(PcaCtdRetSEmpr(2), 7, 2)
                            .PcaCtdFicaEmpr = VarToQDBISignedNum(PcaCtdFicaEmpr, 7, 2)
                            .PcaCtdMediEmpr = VarToQDBISignedNum(PcaCtdMediEmpr, 7, 2)
                            ' The PcaCtdRfu slots are numeric, not text, so they go through
                            ' VarToQDBISignedNum like the totals around them.
                            .PcaCtdRfu_1 = VarToQDBISignedNum(PcaCtdRfu(0), 7, 2)
                            .PcaCtdRfu_2 = VarToQDBISignedNum(PcaCtdRfu(1), 7, 2)
                            .PcaCtdRfu_3 = VarToQDBISignedNum(PcaCtdRfu(2), 7, 2)
                            .PcaCtdRfu_4 = VarToQDBISignedNum(PcaCtdRfu(3), 7, 2)
                            .PcaCtdRfu_5 = VarToQDBISignedNum(PcaCtdRfu(4), 7, 2)
                            ' The same kinds of amounts are now written again from the members
                            ' without Ctd in their names, in the same 7-and-2 form. The two blocks
                            ' read different members, so changing one set of values leaves the
                            ' other unchanged.
                            .PcaGross = VarToQDBISignedNum(PcaGross, 7, 2)
                            .PcaCarGross = VarToQDBISignedNum(PcaCarGross, 7, 2)
                            .PcaImputedGross_1 = VarToQDBISignedNum(PcaImputedGross(0), 7, 2)
                            .PcaImputedGross_2 = VarToQDBISignedNum(PcaImputedGross(1), 7, 2)
                            .PcaImputedGross_3 = VarToQDBISignedNum(PcaImputedGross(2), 7, 2)
                            .PcaImputedGross_4 = VarToQDBISignedNum(PcaImputedGross(3), 7, 2)
                            .PcaImputedGross_5 = VarToQDBISignedNum(PcaImputedGross(4), 7, 2)
                            .PcaTaiGross_1 = VarToQDBISignedNum(PcaTaiGross(0), 7, 2)
                            .PcaTaiGross_2 = VarToQDBISignedNum(PcaTaiGross(1), 7, 2)
                            .PcaTaiGross_3 = VarToQDBISignedNum(PcaTaiGross(2), 7, 2)
                            .PcaTaiGross_4 = VarToQDBISignedNum(PcaTaiGross(3), 7, 2)
                            .PcaTaiGross_5 = VarToQDBISignedNum(PcaTaiGross(4), 7, 2)
                            .PcaTsa_1 = VarToQDBISignedNum(PcaTsa(0), 7, 2)
                            .PcaTsa_2 = VarToQDBISignedNum(PcaTsa(1), 7, 2)
                            .PcaTsa_3 = VarToQDBISignedNum(PcaTsa(2), 7, 2)
                            .PcaTsa_4 = VarToQDBISignedNum(PcaTsa(3), 7, 2)
                            .PcaTsa_5 = VarToQDBISignedNum(PcaTsa(4), 7, 2)
                            .PcaDefComp = VarToQDBISignedNum(PcaDefComp, 7, 2)
                            .PcaNtxGross_1 = VarToQDBISignedNum(PcaNtxGross(0), 7, 2)
                            .PcaNtxGross_2 = VarToQDBISignedNum(PcaNtxGross(1), 7, 2)
                            .PcaNtxGross_3 = VarToQDBISignedNum(PcaNtxGross(2), 7, 2)
                            .PcaNtxGross_4 = VarToQDBISignedNum(PcaNtxGross(3), 7, 2)
                            .PcaNtxGross_5 = VarToQDBISignedNum(PcaNtxGross(4), 7, 2)
                            .PcaTaiTax_1 = VarToQDBISignedNum(PcaTaiTax(0), 7, 2)
                            .PcaTaiTax_2 = VarToQDBISignedNum(PcaTaiTax(1), 7, 2)
                            .PcaTaiTax_3 = VarToQDBISignedNum(PcaTaiTax(2), 7, 2)
                            .PcaTaiTax_4 = VarToQDBISignedNum(PcaTaiTax(3), 7, 2)
                            .PcaTaiTax_5 = VarToQDBISignedNum(PcaTaiTax(4), 7, 2)
                            ' PcaAtax is the only five-slot amount group here with no Ctd
                            ' counterpart earlier in this method.
                            .PcaAtax_1 = VarToQDBISignedNum(PcaAtax(0), 7, 2)
                            .PcaAtax_2 = VarToQDBISignedNum(PcaAtax(1), 7, 2)
                            .PcaAtax_3 = VarToQDBISignedNum(PcaAtax(2), 7, 2)
                            .PcaAtax_4 = VarToQDBISignedNum(PcaAtax(3), 7, 2)
                            .PcaAtax_5 = VarToQDBISignedNum(PcaAtax(4), 7, 2)
                            .PcaFicaGross = VarToQDBISignedNum(PcaFicaGross, 7, 2)
                            .PcaFica = VarToQDBISignedNum(PcaFica, 7, 2)
                            .PcaMedicareGross = VarToQDBISignedNum(PcaMedicareGross, 7, 2)
                            .PcaMedicare = VarToQDBISignedNum(PcaMedicare, 7, 2)
                            .PcaSurvBen = VarToQDBISignedNum(PcaSurvBen, 7, 2)
                            .PcaSdiGross = VarToQDBISignedNum(PcaSdiGross, 7, 2)
                            .PcaSdi = VarToQDBISignedNum(PcaSdi, 7, 2)
                            .PcaSuiGross = VarToQDBISignedNum(PcaSuiGross, 7, 2)
                            .PcaSui = VarToQDBISignedNum(PcaSui, 7, 2)
                            .PcaRetSPaid_1 = VarToQDBISignedNum(PcaRetSPaid(0), 7, 2)
                            .PcaRetSPaid_2 = VarToQDBISignedNum(PcaRetSPaid(1), 7, 2)
                            .PcaRetSPaid_3 = VarToQDBISignedNum(PcaRetSPaid(2), 7, 2)
                            .PcaDed = VarToQDBISignedNum(PcaDed, 7, 2)
                            .PcaEic = VarToQDBISignedNum(PcaEic, 7, 2)
                            .PcaNetPay = VarToQDBISignedNum(PcaNetPay, 7, 2)
                            .PcaRetSTs_1 = VarToQDBISignedNum(PcaRetSTs(0), 7, 2)
                            .PcaRetSTs_2 = VarToQDBISignedNum(PcaRetSTs(1), 7, 2)
                            .PcaRetSTs_3 = VarToQDBISignedNum(PcaRetSTs(2), 7, 2)
                            .PcaRetSEmpr_1 = VarToQDBISignedNum(PcaRetSEmpr(0), 7, 2)
                            .PcaRetSEmpr_2 = VarToQDBISignedNum(PcaRetSEmpr(1), 7, 2)
                            .PcaRetSEmpr_3 = VarToQDBISignedNum(PcaRetSEmpr(2), 7, 2)
                            ' PcaRetSEmprEmpr and PcaRetSSubj, three slots each, appear only in
                            ' this block and not among the Ctd members.
                            .PcaRetSEmprEmpr_1 = VarToQDBISignedNum(PcaRetSEmprEmpr(0), 7, 2)
                            .PcaRetSEmprEmpr_2 = VarToQDBISignedNum(PcaRetSEmprEmpr(1), 7, 2)
                            .PcaRetSEmprEmpr_3 = VarToQDBISignedNum(PcaRetSEmprEmpr(2), 7, 2)
                            .PcaRetSSubj_1 = VarToQDBISignedNum(PcaRetSSubj(0), 7, 2)
                            .PcaRetSSubj_2 = VarToQDBISignedNum(PcaRetSSubj(1), 7, 2)
                            .PcaRetSSubj_3 = VarToQDBISignedNum(PcaRetSSubj(2), 7, 2)
                            .PcaFicaEmpr = VarToQDBISignedNum(PcaFicaEmpr, 7, 2)
                            .PcaMediEmpr = VarToQDBISignedNum(PcaMediEmpr, 7, 2)
                            ' PcaComputedRfu closes the block without Ctd, with five numeric
                            ' slots.
                            .PcaComputedRfu_1 = VarToQDBISignedNum(PcaComputedRfu(0), 7, 2)
                            .PcaComputedRfu_2 = VarToQDBISignedNum(PcaComputedRfu(1), 7, 2)
                            .PcaComputedRfu_3 = VarToQDBISignedNum(PcaComputedRfu(2), 7, 2)
                            .PcaComputedRfu_4 = VarToQDBISignedNum(PcaComputedRfu(3), 7, 2)
                            .PcaComputedRfu_5 = VarToQDBISignedNum(PcaComputedRfu(4), 7, 2)
                            ' PcaPayLoc is a 4-wide unsigned number, and the option flags after it
                            ' are 1-wide text.
                            .PcaPayLoc = VarToHPUnsignedNum(PcaPayLoc, 4)
                            ' PcaStrsOption, PcaPersOption, PcaFicaOption, PcaRegSup and
                            ' PcaDefMediFlag are each one character wide.
                            If Not PcaStrsOption Is Nothing Then .PcaStrsOption = VBStrToHPStr(PcaStrsOption.PadRight(1), 1) Else .PcaStrsOption = VBStrToHPStr(Space(1), 1)
                            If Not PcaPersOption Is Nothing Then .PcaPersOption = VBStrToHPStr(PcaPersOption.PadRight(1), 1) Else .PcaPersOption = VBStrToHPStr(Space(1), 1)
                            If Not PcaFicaOption Is Nothing Then .PcaFicaOption = VBStrToHPStr(PcaFicaOption.PadRight(1), 1) Else .PcaFicaOption = VBStrToHPStr(Space(1), 1)
                            If Not PcaRegSup Is Nothing Then .PcaRegSup = VBStrToHPStr(PcaRegSup.PadRight(1), 1) Else .PcaRegSup = VBStrToHPStr(Space(1), 1)
                            If Not PcaDefMediFlag Is Nothing Then .PcaDefMediFlag = VBStrToHPStr(PcaDefMediFlag.PadRight(1), 1) Else .PcaDefMediFlag = VBStrToHPStr(Space(1), 1)
                            ' PcaVersion is written like any other 1-wide flag. Nothing in this
                            ' method reads it, and the choice of layout depends only on the format
                            ' argument.
                            If Not PcaVersion Is Nothing Then .PcaVersion = VBStrToHPStr(PcaVersion.PadRight(1), 1) Else .PcaVersion = VBStrToHPStr(Space(1), 1)
                            ' The Add groups again split into 3-slot RetS groups and a 5-slot
                            ' PcaAddRfu group. Between them sit single PcaAddFica, PcaAddMedicare,
                            ' PcaAddSdi and PcaAddSui amounts with their Gross members, all with 7
                            ' and 2.
                            .PcaAddRetSPaid_1 = VarToQDBISignedNum(PcaAddRetSPaid(0), 7, 2)
                            .PcaAddRetSPaid_2 = VarToQDBISignedNum(PcaAddRetSPaid(1), 7, 2)
                            .PcaAddRetSPaid_3 = VarToQDBISignedNum(PcaAddRetSPaid(2), 7, 2)
                            .PcaAddRetSTs_1 = VarToQDBISignedNum(PcaAddRetSTs(0), 7, 2)
                            .PcaAddRetSTs_2 = VarToQDBISignedNum(PcaAddRetSTs(1), 7, 2)
                            .PcaAddRetSTs_3 = VarToQDBISignedNum(PcaAddRetSTs(2), 7, 2)
                            .PcaAddRetSEmpr_1 = VarToQDBISignedNum(PcaAddRetSEmpr(0), 7, 2)
                            .PcaAddRetSEmpr_2 = VarToQDBISignedNum(PcaAddRetSEmpr(1), 7, 2)
                            .PcaAddRetSEmpr_3 = VarToQDBISignedNum(PcaAddRetSEmpr(2), 7, 2)
                            .PcaAddFica = VarToQDBISignedNum(PcaAddFica, 7, 2)
                            .PcaAddFicaGross = VarToQDBISignedNum(PcaAddFicaGross, 7, 2)
                            .PcaAddMedicare = VarToQDBISignedNum(PcaAddMedicare, 7, 2)
                            .PcaAddMedicareGross = VarToQDBISignedNum(PcaAddMedicareGross, 7, 2)
                            .PcaAddSdi = VarToQDBISignedNum(PcaAddSdi, 7, 2)
                            .PcaAddSdiGross = VarToQDBISignedNum(PcaAddSdiGross, 7, 2)
                            .PcaAddSui = VarToQDBISignedNum(PcaAddSui, 7, 2)
                            .PcaAddSuiGross = VarToQDBISignedNum(PcaAddSuiGross, 7, 2)
                            .PcaAddRfu_1 = VarToQDBISignedNum(PcaAddRfu(0), 7, 2)
                            .PcaAddRfu_2 = VarToQDBISignedNum(PcaAddRfu(1), 7, 2)
                            .PcaAddRfu_3 = VarToQDBISignedNum(PcaAddRfu(2), 7, 2)
                            .PcaAddRfu_4 = VarToQDBISignedNum(PcaAddRfu(3), 7, 2)
                            .PcaAddRfu_5 = VarToQDBISignedNum(PcaAddRfu(4), 7, 2)
                            ' PcaDeferPay, PcaFtdDeferPay and PcaDeferRefund are single amounts
                            ' with 7 and 2.
                            .PcaDeferPay = VarToQDBISignedNum(PcaDeferPay, 7, 2)
                            .PcaFtdDeferPay = VarToQDBISignedNum(PcaFtdDeferPay, 7, 2)
                            .PcaDeferRefund = VarToQDBISignedNum(PcaDeferRefund, 7, 2)
                            .PcaBirthDate = VBDateToHPUnsignedNum(PcaBirthDate)     'New format for Y2K
                            If Not PcaTrs373b Is Nothing Then .PcaTrs373b = VBStrToHPStr(PcaTrs373b.PadRight(1), 1) Else .PcaTrs373b = VBStrToHPStr(Space(1), 1)
                            If Not PcaRetOverride Is Nothing Then .PcaRetOverride = VBStrToHPStr(PcaRetOverride.PadRight(1), 1) Else .PcaRetOverride = VBStrToHPStr(Space(1), 1)
                            ' PcaDpoFlag is 2 wide, while the flags just before it are 1 wide.
                            If Not PcaDpoFlag Is Nothing Then .PcaDpoFlag = VBStrToHPStr(PcaDpoFlag.PadRight(2), 2) Else .PcaDpoFlag = VBStrToHPStr(Space(2), 2)
                            ' PcaErrorCode goes out as a 2-wide unsigned number. This method only
                            ' copies it and never sets it from the exceptions caught below.
                            .PcaErrorCode = VarToHPUnsignedNum(PcaErrorCode, 2)
                            .PcaTermDate = VBDateToHPUnsignedNum(PcaTermDate)   'New format for Y2K
                            .PcaHireDate = VBDateToHPUnsignedNum(PcaHireDate)   'New format for Y2K
                            ' PcaFuNo is 8-wide text, and PcaPaySchedule further down is 6 wide.
                            If Not PcaFuNo Is Nothing Then .PcaFuNo = VBStrToHPStr(PcaFuNo.PadRight(8), 8) Else .PcaFuNo = VBStrToHPStr(Space(8), 8)
                            If Not PcaBalOfContract Is Nothing Then .PcaBalOfContract = VBStrToHPStr(PcaBalOfContract.PadRight(1), 1) Else .PcaBalOfContract = VBStrToHPStr(Space(1), 1)
                            If Not PcaOkToPay Is Nothing Then .PcaOkToPay = VBStrToHPStr(PcaOkToPay.PadRight(1), 1) Else .PcaOkToPay = VBStrToHPStr(Space(1), 1)
                            If Not PcaPaySchedule Is Nothing Then .PcaPaySchedule = VBStrToHPStr(PcaPaySchedule.PadRight(6), 6) Else .PcaPaySchedule = VBStrToHPStr(Space(6), 6)
                            ' PcaWcDays, PcaSuiWeeks and PcaAnnTaxFactor are unsigned numbers 4, 2
                            ' and 2 wide. A value needing more digits is left to
                            ' VarToHPUnsignedNum to handle.
                            .PcaWcDays = VarToHPUnsignedNum(PcaWcDays, 4)
                            .PcaSuiWeeks = VarToHPUnsignedNum(PcaSuiWeeks, 2)
                            .PcaAnnTaxFactor = VarToHPUnsignedNum(PcaAnnTaxFactor, 2)
                            If Not PcaTaxCalcType Is Nothing Then .PcaTaxCalcType = VBStrToHPStr(PcaTaxCalcType.PadRight(1), 1) Else .PcaTaxCalcType = VBStrToHPStr(Space(1), 1)
                            ' The hours and subject members here use the same 7-and-2 pair as the
                            ' money amounts.
                            .PcaOrSuipersHrs = VarToQDBISignedNum(PcaOrSuipersHrs, 7, 2)
                            .PcaNvCtdSuiSubj = VarToQDBISignedNum(PcaNvCtdSuiSubj, 7, 2)
                            .PcaOrWcHours = VarToQDBISignedNum(PcaOrWcHours, 7, 2)
                            .PcaNvCtdWcSubj = VarToQDBISignedNum(PcaNvCtdWcSubj, 7, 2)
                            .PcaRegFedGross = VarToQDBISignedNum(PcaRegFedGross, 7, 2)
                            .PcaRegFedTax = VarToQDBISignedNum(PcaRegFedTax, 7, 2)
                            .PcaRegStxTax = VarToQDBISignedNum(PcaRegStxTax, 7, 2)
                            ' Five numeric PcaMiscRfu slots, at indexes 0 to 4.
                            .PcaMiscRfu_1 = VarToQDBISignedNum(PcaMiscRfu(0), 7, 2)
                            .PcaMiscRfu_2 = VarToQDBISignedNum(PcaMiscRfu(1), 7, 2)
                            .PcaMiscRfu_3 = VarToQDBISignedNum(PcaMiscRfu(2), 7, 2)
                            .PcaMiscRfu_4 = VarToQDBISignedNum(PcaMiscRfu(3), 7, 2)
                            .PcaMiscRfu_5 = VarToQDBISignedNum(PcaMiscRfu(4), 7, 2)
                            If Not PcaHcFlag Is Nothing Then .PcaHcFlag = VBStrToHPStr(PcaHcFlag.PadRight(1), 1) Else .PcaHcFlag = VBStrToHPStr(Space(1), 1)
                            ' PcaOldWrNo uses width 8, the same as PcaWrNo near the start of the
                            ' load, and PcaHwSeq after it is 2 wide.
                            .PcaOldWrNo = VarToHPUnsignedNum(PcaOldWrNo, 8)  'new i2166
                            .PcaHwSeq = VarToHPUnsignedNum(PcaHwSeq, 2)  'new i2260
                            .PcaS125EmprTotal = VarToQDBISignedNum(PcaS125EmprTotal, 7, 2) 'S125 Project - New Fields added 
                            .PcaS125CapAmount = VarToQDBISignedNum(PcaS125CapAmount, 7, 2) 'S125 Project - New Fields added 
                            ' PcaS125CapFte is the only member converted with 3 and 4, while its
                            ' two numeric neighbours use 7 and 2.
                            .PcaS125CapFte = VarToQDBISignedNum(PcaS125CapFte, 3, 4) 'S125 Project - New Fields added 
                            If Not PcaS125EmpEnabledFlag Is Nothing Then .PcaS125EmpEnabledFlag = VBStrToHPStr(PcaS125EmpEnabledFlag.PadRight(1), 1) Else .PcaS125EmpEnabledFlag = VBStrToHPStr(Space(1), 1) 'S125 Project - New Fields added 
                            ' PcaS125EmpVdPlan is the only 3-wide text field in this record.
                            If Not PcaS125EmpVdPlan Is Nothing Then .PcaS125EmpVdPlan = VBStrToHPStr(PcaS125EmpVdPlan.PadRight(3), 3) Else .PcaS125EmpVdPlan = VBStrToHPStr(Space(3), 3) 'S125 Project - New Fields added 
                            If Not PcaS125EmpFteOveride Is Nothing Then .PcaS125EmpFteOveride = VBStrToHPStr(PcaS125EmpFteOveride.PadRight(1), 1) Else .PcaS125EmpFteOveride = VBStrToHPStr(Space(1), 1) 'S125 Project - New Fields added 
                            ' PcaEmpPersGroup and PcaEmpNo are unsigned numbers, 2 and 6 wide.
                            .PcaEmpPersGroup = VarToHPUnsignedNum(PcaEmpPersGroup, 2)  'New 5.1
                            .PcaEmpNo = VarToHPUnsignedNum(PcaEmpNo, 6)  'New 5.4
                            ' Like the leave groups, PcaLeaveOverrideFlag is read at ten indexes,
                            ' 0 to 9, and each Nothing element becomes one space.
                            If Not PcaLeaveOverrideFlag(0) Is Nothing Then .PcaLeaveOverrideFlag_1 = VBStrToHPStr(PcaLeaveOverrideFlag(0).PadRight(1), 1) Else .PcaLeaveOverrideFlag_1 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(1) Is Nothing Then .PcaLeaveOverrideFlag_2 = VBStrToHPStr(PcaLeaveOverrideFlag(1).PadRight(1), 1) Else .PcaLeaveOverrideFlag_2 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(2) Is Nothing Then .PcaLeaveOverrideFlag_3 = VBStrToHPStr(PcaLeaveOverrideFlag(2).PadRight(1), 1) Else .PcaLeaveOverrideFlag_3 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(3) Is Nothing Then .PcaLeaveOverrideFlag_4 = VBStrToHPStr(PcaLeaveOverrideFlag(3).PadRight(1), 1) Else .PcaLeaveOverrideFlag_4 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(4) Is Nothing Then .PcaLeaveOverrideFlag_5 = VBStrToHPStr(PcaLeaveOverrideFlag(4).PadRight(1), 1) Else .PcaLeaveOverrideFlag_5 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(5) Is Nothing Then .PcaLeaveOverrideFlag_6 = VBStrToHPStr(PcaLeaveOverrideFlag(5).PadRight(1), 1) Else .PcaLeaveOverrideFlag_6 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(6) Is Nothing Then .PcaLeaveOverrideFlag_7 = VBStrToHPStr(PcaLeaveOverrideFlag(6).PadRight(1), 1) Else .PcaLeaveOverrideFlag_7 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(7) Is Nothing Then .PcaLeaveOverrideFlag_8 = VBStrToHPStr(PcaLeaveOverrideFlag(7).PadRight(1), 1) Else .PcaLeaveOverrideFlag_8 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(8) Is Nothing Then .PcaLeaveOverrideFlag_9 = VBStrToHPStr(PcaLeaveOverrideFlag(8).PadRight(1), 1) Else .PcaLeaveOverrideFlag_9 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            If Not PcaLeaveOverrideFlag(9) Is Nothing Then .PcaLeaveOverrideFlag_10 = VBStrToHPStr(PcaLeaveOverrideFlag(9).PadRight(1), 1) Else .PcaLeaveOverrideFlag_10 = VBStrToHPStr(Space(1), 1) 'New 5.13
                            ' The audit members pair an 8-wide text id with a date: PcaAuditIdPp
                            ' with PcaAuditDatePp, and PcaAuditIdPpm with PcaAuditDatePpm.
                            If Not PcaAuditValidFlag Is Nothing Then .PcaAuditValidFlag = VBStrToHPStr(PcaAuditValidFlag.PadRight(1), 1) Else .PcaAuditValidFlag = VBStrToHPStr(Space(1), 1) 'New 5.19
                            If Not PcaAuditIdPp Is Nothing Then .PcaAuditIdPp = VBStrToHPStr(PcaAuditIdPp.PadRight(8), 8) Else .PcaAuditIdPp = VBStrToHPStr(Space(8), 8) 'New 5.19
                            ' Audit dates use the same date helper as the other dates in the
                            ' record, with no width passed.
                            .PcaAuditDatePp = VBDateToHPUnsignedNum(PcaAuditDatePp)  'New 5.19
                            If Not PcaAuditIdPpm Is Nothing Then .PcaAuditIdPpm = VBStrToHPStr(PcaAuditIdPpm.PadRight(8), 8) Else .PcaAuditIdPpm = VBStrToHPStr(Space(8), 8) 'New 5.19
                            .PcaAuditDatePpm = VBDateToHPUnsignedNum(PcaAuditDatePpm)  'New 5.19
                            ' PcaSecRsNo is 2 wide, and PcaPriUnitCode and PcaSecUnitCode are 3
                            ' wide.
                            .PcaSecRsNo = VarToHPUnsignedNum(PcaSecRsNo, 2)  'New 5.19
                            .PcaPriUnitCode = VarToHPUnsignedNum(PcaPriUnitCode, 3)  'New 5.25
                            .PcaSecUnitCode = VarToHPUnsignedNum(PcaSecUnitCode, 3)  'New 5.25
                            ' PcaRfu is the last and widest text field, 50 characters. A Nothing
                            ' value fills it with 50 spaces.
                            If Not PcaRfu Is Nothing Then .PcaRfu = VBStrToHPStr(PcaRfu.PadRight(50), 50) Else .PcaRfu = VBStrToHPStr(Space(50), 50)
                            ' Returning from inside the With ends the QDBI branch. The string
                            ' comes from sQDBIInt's own AsString after all the assignments above
                            ' have run, so an assignment placed after this line would never reach
                            ' the output.
                            Return .AsString
                        End With
                    Catch exp As System.Exception
                        ' MsgBox is modal, so the exception is rethrown only after someone
                        ' dismisses the box. The same message and stack-trace text goes into both
                        ' the box and the new exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PCAREC." & "  message>" & exp.Message.ToString & "<" & "stacktrace>" & exp.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text, with no inner exception, so callers cannot catch by
                        ' the original exception type.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCAREC." & "  message>" & exp.Message.ToString & "<" & "stacktrace>" & exp.StackTrace.ToString)
                    End Try
                ' Any format other than QDBI lands here, and only PcaDiNo is written. It goes out
                ' as a 2-wide unsigned number, not the InflateString value with 3 used for QDBI.
                ' Every other field of sHPInt keeps whatever it held before this call.
                Case Else
                    ' This Try wraps just the one conversion and the return.
                    Try


                        ' sHPInt is a separate buffer from sQDBIInt, so loading one layout does
                        ' not touch the other.
                        With sHPInt
                            '----------------------
                            'Populate HP Structure
                            '----------------------

                            'Convert all values to the correct format and place into the record buffer
                            .PcaDiNo = VarToHPUnsignedNum(PcaDiNo, 2)
                        End With
                        ' Here the return comes after End With, unlike in the QDBI branch, but
                        ' both branches return the loaded buffer's AsString.
                        Return sHPInt.AsString
                    Catch exp As System.Exception
                        ' The error handling repeats the QDBI branch with identical text, so the
                        ' message alone does not show which branch failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PCAREC." & "  message>" & exp.Message.ToString & "<" & "stacktrace>" & exp.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCAREC." & "  message>" & exp.Message.ToString & "<" & "stacktrace>" & exp.StackTrace.ToString)
                    End Try
            End Select
        End Function

#End Region

#End Region

    End Structure 'PCAREC

End Class 'PERPAY
