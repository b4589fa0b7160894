Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared


Partial Public Class PERPAY

#Region "Structure Definitions - primarily from QDBI Copybooks"

    'Note: functions and subs should be parsed from the end of the structure
    '      so that the copybooks can be updated without replacing the entire file
    Partial Public Structure PCAREC
        Implements IMasterfileRetriever

#Region "Read from a String"

        ''' <summary>
        ''' Builds a new PCAREC from one line of text. DataFormatString chooses the source layout,
        ''' and str must hold a record in that layout. The record fields of Me are not written. The
        ''' result comes back in a fresh structure, although the call does replace sQDBIInt or
        ''' sHPInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PCAREC
            ' A failure converting any single field abandons the whole record. Nothing partly
            ' filled is returned; control goes to the catch, which reports the failure and throws.
            Try

                ''''''''''
                'This portion should be copied to the other masterfile retrievers
                Dim t As New PCAREC(Nothing)
                ' Format matching ignores case and surrounding spaces, so " qdbi " selects the
                ' QDBI branch. Any other value, a blank one included, selects the HP branch.
                Dim DataFormat As String = Trim(UCase(DataFormatString))

                ' The literal must stay in upper case, because DataFormat has already been passed
                ' through UCase. A lower-case literal here would never match, and every call would
                ' go to the HP branch. The layout is chosen from DataFormatString alone. Nothing
                ' in str is examined to pick it, so a QDBI line passed with any other format name
                ' is parsed with the HP layout.
                If DataFormat = "QDBI" Then
                    ' The whole input line is parsed into sQDBIInt before any field of t is set,
                    ' and every assignment below reads from that parsed value, so this call must
                    ' stay first in the branch. The result is kept in sQDBIInt rather than a
                    ' local, so it outlives this call and is replaced on each QDBI read. If
                    ' parsing fails, nothing below runs and control goes to the catch.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' CType to Integer throws when the converted text is not numeric or lies
                    ' outside the Integer range. That throw ends the read of the whole record, not
                    ' just this field. Each line below reads only its own source field, so the
                    ' order of these lines decides which bad field is reported first.
                    t.PcaDiNo = CType(QSSHPNET.DeflateString(sQDBIInt.PcaDiNo, 2, "0", True), Integer)
                    ' An Integer holds at most 2,147,483,647. Any nine-digit value, 999,999,999 at
                    ' most, converts. A ten-digit value above that limit makes CType throw an
                    ' OverflowException, and the record is rejected.
                    t.PcaSsn = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaSsn, 0), Integer)
                    ' PcaYrNo is the only field read through QDBIYearToVBStr, and its result is
                    ' assigned without CType. Under Option Strict Off, a difference between the
                    ' returned type and the field's type is bridged by a run-time conversion. A
                    ' failed conversion throws into the same catch as a failed CType.
                    t.PcaYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PcaYrNo, "XX")
                    ' PcaWrNoPrefix and PcaWrNo are read from two separate source fields and kept
                    ' as two Integers, and this method does not combine them. Both pass 0 to
                    ' HPUnsignedNumToVar and then go through CType, so each is bound by the same
                    ' Integer range as PcaSsn.
                    t.PcaWrNoPrefix = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaWrNoPrefix, 0), Integer)
                    t.PcaWrNo = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaWrNo, 0), Integer)
                    ' Each date goes through HPUnsignedNumToVBDate on its own. The three dates
                    ' here are converted independently, and this method compares PcaDatePerStart
                    ' with neither PcaDatePerEnd nor PcaDatePaid.
                    t.PcaDatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaDatePaid)
                    t.PcaDatePerStart = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaDatePerStart)
                    t.PcaDatePerEnd = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaDatePerEnd)
                    ' Text fields pass through HPStrToVBStr with a single argument and no CType,
                    ' so in this method they carry no Integer range limit. The last name, first
                    ' name and middle initial stay three separate values and are not joined here.
                    t.PcaLastName = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLastName)
                    t.PcaFirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaFirstName)
                    t.PcaMidInit = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaMidInit)
                    ' The address is read one field at a time in source order: street, city,
                    ' state, zip code. PcaZipCode uses the text converter, not HPUnsignedNumToVar
                    ' with CType, so it cannot raise the Integer overflow that the numeric fields
                    ' can.
                    t.PcaStreet = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaStreet)
                    t.PcaCity = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaCity)
                    t.PcaState = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaState)
                    t.PcaZipCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaZipCode)
                    ' PcaSex, PcaEthnic, PcaEmpType and PcaBuNo are single text values, copied
                    ' through HPStrToVBStr. This method checks none of them against a list of
                    ' allowed codes.
                    t.PcaSex = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSex)
                    t.PcaEthnic = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaEthnic)
                    t.PcaEmpType = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaEmpType)
                    t.PcaBuNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBuNo)
                    ' Indexes 0 to 9 take the source fields with suffixes _1 to _10, so element i
                    ' holds field _(i+1). These writes need the array from New PCAREC(Nothing) to
                    ' have at least ten elements. A shorter or unallocated array throws here, and
                    ' the record is rejected.
                    t.PcaLeaveBal(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_1, 2)
                    ' Each balance element has its own source field and its own call. If
                    ' PcaLeaveBal_7 fails to convert, for example, the read stops at index 6 after
                    ' indexes 0 to 5 are already written into t, and t is then dropped when
                    ' control reaches the catch.
                    t.PcaLeaveBal(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_2, 2)
                    t.PcaLeaveBal(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_3, 2)
                    t.PcaLeaveBal(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_4, 2)
                    t.PcaLeaveBal(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_5, 2)
                    t.PcaLeaveBal(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_6, 2)
                    t.PcaLeaveBal(6) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_7, 2)
                    t.PcaLeaveBal(7) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_8, 2)
                    t.PcaLeaveBal(8) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_9, 2)
                    t.PcaLeaveBal(9) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLeaveBal_10, 2)
                    ' PcaLeaveUnitType is a single scalar set between the two ten-element leave
                    ' arrays. It takes no index, so this code does not tie it to any one position
                    ' of PcaLeaveBal or PcaLeaveActive.
                    t.PcaLeaveUnitType = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveUnitType)
                    ' PcaLeaveActive follows the same ten-element rule as PcaLeaveBal: index i
                    ' comes from suffix _(i+1). The same index in both arrays therefore comes from
                    ' the same source position.
                    t.PcaLeaveActive(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_1)
                    ' The leave-active entries are text, so they go through HPStrToVBStr and not
                    ' CType. None of these ten can raise the Integer overflow that the numeric
                    ' groups can.
                    t.PcaLeaveActive(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_2)
                    t.PcaLeaveActive(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_3)
                    t.PcaLeaveActive(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_4)
                    t.PcaLeaveActive(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_5)
                    t.PcaLeaveActive(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_6)
                    t.PcaLeaveActive(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_7)
                    t.PcaLeaveActive(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_8)
                    t.PcaLeaveActive(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_9)
                    t.PcaLeaveActive(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveActive_10)
                    ' The five-element groups from here through PcaAtaxDs all map suffixes _1 to
                    ' _5 onto indexes 0 to 4. The same index in each array comes from the same
                    ' source position. Keep that alignment when a field is added or moved.
                    t.PcaMStat(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaMStat_1)
                    ' PcaMStat holds five text values, so like PcaTaxCc and PcaExempt further down
                    ' it needs an array of at least five elements from New PCAREC(Nothing).
                    t.PcaMStat(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaMStat_2)
                    t.PcaMStat(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaMStat_3)
                    t.PcaMStat(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaMStat_4)
                    t.PcaMStat(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaMStat_5)
                    ' PcaExem is the first five-element group converted to Integer through CType,
                    ' and each element can overflow on its own. If PcaExem_4 holds a value above
                    ' 2,147,483,647, the write to index 3 throws after indexes 0 to 2 are set, and
                    ' the whole record is abandoned.
                    t.PcaExem(0) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExem_1, 0), Integer)
                    t.PcaExem(1) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExem_2, 0), Integer)
                    t.PcaExem(2) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExem_3, 0), Integer)
                    t.PcaExem(3) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExem_4, 0), Integer)
                    t.PcaExem(4) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExem_5, 0), Integer)
                    ' PcaExemA repeats the PcaExem pattern exactly: second argument 0, then CType
                    ' to Integer, with suffix _k going to index k-1.
                    t.PcaExemA(0) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExemA_1, 0), Integer)
                    t.PcaExemA(1) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExemA_2, 0), Integer)
                    t.PcaExemA(2) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExemA_3, 0), Integer)
                    t.PcaExemA(3) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExemA_4, 0), Integer)
                    t.PcaExemA(4) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaExemA_5, 0), Integer)
                    ' PcaTaxCc and PcaExempt use the text converter. A code in either that is not
                    ' numeric is therefore not rejected by a CType here, as it would be in
                    ' PcaExem.
                    t.PcaTaxCc(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTaxCc_1)
                    t.PcaTaxCc(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTaxCc_2)
                    t.PcaTaxCc(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTaxCc_3)
                    t.PcaTaxCc(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTaxCc_4)
                    t.PcaTaxCc(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTaxCc_5)
                    t.PcaExempt(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaExempt_1)
                    t.PcaExempt(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaExempt_2)
                    t.PcaExempt(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaExempt_3)
                    t.PcaExempt(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaExempt_4)
                    t.PcaExempt(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaExempt_5)
                    t.PcaSpecRule(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSpecRule_1)
                    t.PcaSpecRule(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSpecRule_2)
                    t.PcaSpecRule(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSpecRule_3)
                    t.PcaSpecRule(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSpecRule_4)
                    t.PcaSpecRule(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSpecRule_5)
                    ' PcaSpecAmt and PcaAtaxAmt are the first arrays read through
                    ' QDBISignedNumToVar with 2. Their results are assigned without CType, so
                    ' under Option Strict Off the returned value is converted at run time to the
                    ' element type of each array.
                    t.PcaSpecAmt(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSpecAmt_1, 2)
                    t.PcaSpecAmt(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSpecAmt_2, 2)
                    t.PcaSpecAmt(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSpecAmt_3, 2)
                    t.PcaSpecAmt(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSpecAmt_4, 2)
                    t.PcaSpecAmt(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSpecAmt_5, 2)
                    t.PcaAtaxAmt(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtaxAmt_1, 2)
                    t.PcaAtaxAmt(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtaxAmt_2, 2)
                    t.PcaAtaxAmt(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtaxAmt_3, 2)
                    t.PcaAtaxAmt(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtaxAmt_4, 2)
                    t.PcaAtaxAmt(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtaxAmt_5, 2)
                    ' PcaAtaxDs ends the run of five-element groups that started at PcaMStat. The
                    ' scalars after it take no index.
                    t.PcaAtaxDs(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAtaxDs_1)
                    t.PcaAtaxDs(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAtaxDs_2)
                    t.PcaAtaxDs(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAtaxDs_3)
                    t.PcaAtaxDs(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAtaxDs_4)
                    t.PcaAtaxDs(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAtaxDs_5)
                    ' The bank and check-sort fields that follow are all text. PcaBankAbaNo,
                    ' PcaBankAcctNo and PcaCuAcctNo go through HPStrToVBStr, not
                    ' HPUnsignedNumToVar with CType, so a number of ten or more digits is not held
                    ' to the Integer limit that would reject it in PcaSsn.
                    t.PcaBankHoldFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBankHoldFlag)
                    t.PcaBankRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBankRfu)
                    t.PcaPendRet = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaPendRet)
                    t.PcaSmfStatus = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaSmfStatus)
                    ' PcaApdPrenoteDate is the only date among the bank fields. It uses the same
                    ' HPUnsignedNumToVBDate converter as the other dates in this method.
                    t.PcaApdPrenoteDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaApdPrenoteDate)
                    t.PcaBankTrType = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBankTrType)
                    t.PcaBankAbaNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBankAbaNo)
                    t.PcaBankAcctNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBankAcctNo)
                    t.PcaCuAcctNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaCuAcctNo)
                    t.PcaCheckSort1 = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaCheckSort1)
                    t.PcaCheckSort2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaCheckSort2)
                    t.PcaPcNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaPcNo)
                    t.PcaEicMethod = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaEicMethod)
                    t.PcaAccruePayroll = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAccruePayroll)
                    t.PcaControlGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaControlGroup)
                    ' PcaRetSystem is numeric and goes through CType to Integer, while PcaRsAc and
                    ' PcaRsGroup next to it are text. Moving a field from one form to the other
                    ' changes which inputs can abort the record.
                    t.PcaRetSystem = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaRetSystem, 0), Integer)
                    t.PcaRsAc = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaRsAc)
                    t.PcaRsGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaRsGroup)
                    ' The second argument is 6 here. Every other QDBISignedNumToVar call in this
                    ' branch passes 2, except PcaS125CapFte, which passes 4. Copy the argument for
                    ' each field from the layout, not from the line next to it.
                    t.PcaRetRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetRate, 6)
                    ' PcaRetMemberId is text even though it follows a numeric rate, so it takes a
                    ' single argument.
                    t.PcaRetMemberId = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaRetMemberId)
                    ' The five user-defined fields are text, with _1 to _5 going to indexes 0 to
                    ' 4. The PcaUserDefined array from the constructor therefore needs at least
                    ' five elements.
                    t.PcaUserDefined(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaUserDefined_1)
                    t.PcaUserDefined(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaUserDefined_2)
                    t.PcaUserDefined(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaUserDefined_3)
                    t.PcaUserDefined(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaUserDefined_4)
                    t.PcaUserDefined(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaUserDefined_5)
                    ' The last-check data comes as three fields of three kinds. The date goes
                    ' through HPUnsignedNumToVBDate, the number through CType to Integer, and the
                    ' amount through QDBISignedNumToVar with 2. A check number above 2,147,483,647
                    ' overflows and aborts the record.
                    t.PcaLastCheckDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaLastCheckDate)
                    t.PcaLastCheckNum = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaLastCheckNum, 0), Integer)
                    t.PcaLastCheckAmt = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaLastCheckAmt, 2)
                    ' The Beg and Cnt fields come in pairs named by a letter or digit (B, D, F, H,
                    ' 1, 2, 3), and Pca4RecBeg and PcaRecCnt close the run. Each is read as its
                    ' own Integer. This method does not use them to find anything in str, because
                    ' the whole line was already parsed into sQDBIInt.
                    t.PcaBRecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaBRecBeg, 0), Integer)
                    t.PcaBRecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaBRecCnt, 0), Integer)
                    t.PcaDRecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaDRecBeg, 0), Integer)
                    t.PcaDRecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaDRecCnt, 0), Integer)
                    t.PcaFRecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaFRecBeg, 0), Integer)
                    t.PcaFRecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaFRecCnt, 0), Integer)
                    t.PcaHRecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaHRecBeg, 0), Integer)
                    t.PcaHRecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaHRecCnt, 0), Integer)
                    t.Pca1RecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca1RecBeg, 0), Integer)
                    t.Pca1RecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca1RecCnt, 0), Integer)
                    t.Pca2RecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca2RecBeg, 0), Integer)
                    t.Pca2RecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca2RecCnt, 0), Integer)
                    t.Pca3RecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca3RecBeg, 0), Integer)
                    t.Pca3RecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca3RecCnt, 0), Integer)
                    t.Pca4RecBeg = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Pca4RecBeg, 0), Integer)
                    t.PcaRecCnt = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaRecCnt, 0), Integer)
                    ' PcaCtdGross and PcaCtdCarGross are scalars. The PcaCtd arrays after them
                    ' take suffixes _1 to _5 at indexes 0 to 4, the same rule as the earlier
                    ' five-element groups.
                    t.PcaCtdGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdGross, 2)
                    t.PcaCtdCarGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdCarGross, 2)
                    t.PcaCtdImputedGross(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdImputedGross_1, 2)
                    t.PcaCtdImputedGross(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdImputedGross_2, 2)
                    t.PcaCtdImputedGross(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdImputedGross_3, 2)
                    t.PcaCtdImputedGross(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdImputedGross_4, 2)
                    t.PcaCtdImputedGross(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdImputedGross_5, 2)
                    t.PcaCtdTaiGross(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiGross_1, 2)
                    t.PcaCtdTaiGross(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiGross_2, 2)
                    t.PcaCtdTaiGross(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiGross_3, 2)
                    t.PcaCtdTaiGross(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiGross_4, 2)
                    t.PcaCtdTaiGross(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiGross_5, 2)
                    t.PcaCtdTsa(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTsa_1, 2)
                    t.PcaCtdTsa(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTsa_2, 2)
                    t.PcaCtdTsa(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTsa_3, 2)
                    t.PcaCtdTsa(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTsa_4, 2)
                    t.PcaCtdTsa(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTsa_5, 2)
                    ' PcaCtdDefComp is a scalar placed between PcaCtdTsa and PcaCtdNtxGross. It
                    ' has no index and is not tied to any array position.
                    t.PcaCtdDefComp = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdDefComp, 2)
                    t.PcaCtdNtxGross(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdNtxGross_1, 2)
                    t.PcaCtdNtxGross(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdNtxGross_2, 2)
                    t.PcaCtdNtxGross(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdNtxGross_3, 2)
                    t.PcaCtdNtxGross(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdNtxGross_4, 2)
                    t.PcaCtdNtxGross(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdNtxGross_5, 2)
                    t.PcaCtdTaiTax(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiTax_1, 2)
                    t.PcaCtdTaiTax(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiTax_2, 2)
                    t.PcaCtdTaiTax(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiTax_3, 2)
                    t.PcaCtdTaiTax(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiTax_4, 2)
                    t.PcaCtdTaiTax(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdTaiTax_5, 2)
                    ' FICA, Medicare, SDI and SUI are each read as a gross and an amount, gross
                    ' first, with PcaCtdSurvBen a lone scalar between them. Neither value of a
                    ' pair is computed from the other. Both come straight from the source record.
                    t.PcaCtdFicaGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdFicaGross, 2)
                    t.PcaCtdFica = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdFica, 2)
                    t.PcaCtdMedicareGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdMedicareGross, 2)
                    t.PcaCtdMedicare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdMedicare, 2)
                    t.PcaCtdSurvBen = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdSurvBen, 2)
                    t.PcaCtdSdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdSdiGross, 2)
                    t.PcaCtdSdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdSdi, 2)
                    t.PcaCtdSuiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdSuiGross, 2)
                    t.PcaCtdSui = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdSui, 2)
                    ' The retirement groups have three elements, not five: RetSPaid, RetSTs and
                    ' RetSEmpr here, and later RetSEmprEmpr, RetSSubj and the AddRetS forms.
                    ' Suffixes _1 to _3 map to indexes 0 to 2.
                    t.PcaCtdRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSPaid_1, 2)
                    t.PcaCtdRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSPaid_2, 2)
                    t.PcaCtdRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSPaid_3, 2)
                    ' PcaCtdNetPay is read as stored. It is not derived from the gross and
                    ' deduction fields around it.
                    t.PcaCtdDed = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdDed, 2)
                    t.PcaCtdEic = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdEic, 2)
                    t.PcaCtdNetPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdNetPay, 2)
                    t.PcaCtdRetSTs(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSTs_1, 2)
                    t.PcaCtdRetSTs(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSTs_2, 2)
                    t.PcaCtdRetSTs(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSTs_3, 2)
                    t.PcaCtdRetSEmpr(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSEmpr_1, 2)
                    t.PcaCtdRetSEmpr(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSEmpr_2, 2)
                    t.PcaCtdRetSEmpr(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRetSEmpr_3, 2)
                    ' The employer FICA and Medicare shares are scalars, read after the
                    ' three-element employer retirement group and before the five-element
                    ' PcaCtdRfu group.
                    t.PcaCtdFicaEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdFicaEmpr, 2)
                    t.PcaCtdMediEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdMediEmpr, 2)
                    ' PcaCtdRfu holds five numeric values, _1 to _5 at indexes 0 to 4, all read
                    ' with the second argument 2.
                    t.PcaCtdRfu(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRfu_1, 2)
                    t.PcaCtdRfu(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRfu_2, 2)
                    t.PcaCtdRfu(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRfu_3, 2)
                    t.PcaCtdRfu(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRfu_4, 2)
                    t.PcaCtdRfu(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCtdRfu_5, 2)
                    ' The current-period amounts from here through PcaComputedRfu mirror the
                    ' PcaCtd group above. They use the same names without the Ctd prefix, the same
                    ' array sizes, the same converter and the same second argument of 2.
                    ' PcaComputedRfu stands in the place of PcaCtdRfu.
                    t.PcaGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaGross, 2)
                    ' PcaCarGross and PcaImputedGross follow the same layout as their PcaCtd
                    ' counterparts. A change to the array size on one side must be matched on the
                    ' other, or the two groups stop lining up index for index.
                    t.PcaCarGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaCarGross, 2)
                    t.PcaImputedGross(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaImputedGross_1, 2)
                    t.PcaImputedGross(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaImputedGross_2, 2)
                    t.PcaImputedGross(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaImputedGross_3, 2)
                    t.PcaImputedGross(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaImputedGross_4, 2)
                    t.PcaImputedGross(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaImputedGross_5, 2)
                    t.PcaTaiGross(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiGross_1, 2)
                    t.PcaTaiGross(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiGross_2, 2)
                    t.PcaTaiGross(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiGross_3, 2)
                    t.PcaTaiGross(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiGross_4, 2)
                    t.PcaTaiGross(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiGross_5, 2)
                    t.PcaTsa(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTsa_1, 2)
                    t.PcaTsa(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTsa_2, 2)
                    t.PcaTsa(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTsa_3, 2)
                    t.PcaTsa(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTsa_4, 2)
                    t.PcaTsa(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTsa_5, 2)
                    ' PcaDefComp is a scalar between the PcaTsa and PcaNtxGross arrays. It holds
                    ' the same place that PcaCtdDefComp holds in the PcaCtd group.
                    t.PcaDefComp = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaDefComp, 2)
                    t.PcaNtxGross(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNtxGross_1, 2)
                    t.PcaNtxGross(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNtxGross_2, 2)
                    t.PcaNtxGross(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNtxGross_3, 2)
                    t.PcaNtxGross(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNtxGross_4, 2)
                    t.PcaNtxGross(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNtxGross_5, 2)
                    t.PcaTaiTax(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiTax_1, 2)
                    t.PcaTaiTax(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiTax_2, 2)
                    t.PcaTaiTax(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiTax_3, 2)
                    t.PcaTaiTax(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiTax_4, 2)
                    t.PcaTaiTax(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaTaiTax_5, 2)
                    ' PcaAtax is a five-element numeric group read between PcaTaiTax and the FICA
                    ' scalars, with suffixes _1 to _5 going to indexes 0 to 4.
                    t.PcaAtax(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtax_1, 2)
                    t.PcaAtax(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtax_2, 2)
                    t.PcaAtax(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtax_3, 2)
                    t.PcaAtax(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtax_4, 2)
                    t.PcaAtax(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAtax_5, 2)
                    t.PcaFicaGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaFicaGross, 2)
                    t.PcaFica = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaFica, 2)
                    t.PcaMedicareGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMedicareGross, 2)
                    t.PcaMedicare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMedicare, 2)
                    t.PcaSurvBen = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSurvBen, 2)
                    t.PcaSdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSdiGross, 2)
                    t.PcaSdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSdi, 2)
                    t.PcaSuiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSuiGross, 2)
                    t.PcaSui = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaSui, 2)
                    ' Like PcaCtdRetSPaid, PcaRetSPaid has three elements. A fourth index would
                    ' need both the array and the source layout to grow.
                    t.PcaRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSPaid_1, 2)
                    t.PcaRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSPaid_2, 2)
                    t.PcaRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSPaid_3, 2)
                    t.PcaDed = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaDed, 2)
                    t.PcaEic = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaEic, 2)
                    t.PcaNetPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNetPay, 2)
                    t.PcaRetSTs(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSTs_1, 2)
                    t.PcaRetSTs(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSTs_2, 2)
                    t.PcaRetSTs(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSTs_3, 2)
                    t.PcaRetSEmpr(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSEmpr_1, 2)
                    t.PcaRetSEmpr(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSEmpr_2, 2)
                    t.PcaRetSEmpr(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSEmpr_3, 2)
                    ' PcaRetSEmprEmpr and PcaRetSSubj are three-element groups, and this method
                    ' reads no PcaCtd counterpart for them. Indexes 0 to 2 take suffixes _1 to _3.
                    t.PcaRetSEmprEmpr(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSEmprEmpr_1, 2)
                    t.PcaRetSEmprEmpr(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSEmprEmpr_2, 2)
                    t.PcaRetSEmprEmpr(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSEmprEmpr_3, 2)
                    t.PcaRetSSubj(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSSubj_1, 2)
                    t.PcaRetSSubj(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSSubj_2, 2)
                    t.PcaRetSSubj(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRetSSubj_3, 2)
                    t.PcaFicaEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaFicaEmpr, 2)
                    t.PcaMediEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMediEmpr, 2)
                    ' PcaComputedRfu closes the current-period group with five numeric values,
                    ' each read with the second argument 2.
                    t.PcaComputedRfu(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaComputedRfu_1, 2)
                    t.PcaComputedRfu(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaComputedRfu_2, 2)
                    t.PcaComputedRfu(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaComputedRfu_3, 2)
                    t.PcaComputedRfu(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaComputedRfu_4, 2)
                    t.PcaComputedRfu(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaComputedRfu_5, 2)
                    ' PcaPayLoc goes through CType to Integer, so a value that is not numeric or
                    ' is out of range aborts the record here. The option and flag fields after it
                    ' are text and do not pass through CType.
                    t.PcaPayLoc = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaPayLoc, 0), Integer)
                    t.PcaStrsOption = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaStrsOption)
                    t.PcaPersOption = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaPersOption)
                    t.PcaFicaOption = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaFicaOption)
                    t.PcaRegSup = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaRegSup)
                    t.PcaDefMediFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaDefMediFlag)
                    ' PcaVersion is read as text through HPStrToVBStr. This method does not
                    ' compare it with anything or pick a layout from it, because DataFormatString
                    ' has already fixed the layout.
                    t.PcaVersion = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaVersion)
                    ' The three PcaAdd retirement groups have three elements like the other
                    ' retirement groups, while PcaAddRfu further down has five. Both follow the
                    ' rule that suffix _k goes to index k-1.
                    t.PcaAddRetSPaid(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSPaid_1, 2)
                    t.PcaAddRetSPaid(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSPaid_2, 2)
                    t.PcaAddRetSPaid(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSPaid_3, 2)
                    t.PcaAddRetSTs(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSTs_1, 2)
                    t.PcaAddRetSTs(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSTs_2, 2)
                    t.PcaAddRetSTs(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSTs_3, 2)
                    t.PcaAddRetSEmpr(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSEmpr_1, 2)
                    t.PcaAddRetSEmpr(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSEmpr_2, 2)
                    t.PcaAddRetSEmpr(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRetSEmpr_3, 2)
                    ' The Add figures come as amount first and gross second, the reverse of the
                    ' gross-first order in the PcaCtd and current-period groups. The order of
                    ' these lines follows the layout, not the pattern of the lines above.
                    t.PcaAddFica = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddFica, 2)
                    t.PcaAddFicaGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddFicaGross, 2)
                    t.PcaAddMedicare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddMedicare, 2)
                    t.PcaAddMedicareGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddMedicareGross, 2)
                    t.PcaAddSdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddSdi, 2)
                    t.PcaAddSdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddSdiGross, 2)
                    t.PcaAddSui = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddSui, 2)
                    t.PcaAddSuiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddSuiGross, 2)
                    t.PcaAddRfu(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRfu_1, 2)
                    t.PcaAddRfu(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRfu_2, 2)
                    t.PcaAddRfu(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRfu_3, 2)
                    t.PcaAddRfu(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRfu_4, 2)
                    t.PcaAddRfu(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaAddRfu_5, 2)
                    ' The three defer amounts are separate scalars, and none is derived from
                    ' another here.
                    t.PcaDeferPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaDeferPay, 2)
                    t.PcaFtdDeferPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaFtdDeferPay, 2)
                    t.PcaDeferRefund = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaDeferRefund, 2)
                    ' PcaBirthDate, PcaTermDate and PcaHireDate use the same date converter as the
                    ' earlier dates. Each is converted independently of the others.
                    t.PcaBirthDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaBirthDate)
                    t.PcaTrs373b = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTrs373b)
                    t.PcaRetOverride = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaRetOverride)
                    t.PcaDpoFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaDpoFlag)
                    ' PcaErrorCode is stored as an Integer taken from the record. This method does
                    ' not act on its value or raise an error because of it.
                    t.PcaErrorCode = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaErrorCode, 0), Integer)
                    t.PcaTermDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaTermDate)
                    t.PcaHireDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaHireDate)
                    t.PcaFuNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaFuNo)
                    t.PcaBalOfContract = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaBalOfContract)
                    t.PcaOkToPay = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaOkToPay)
                    t.PcaPaySchedule = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaPaySchedule)
                    ' PcaWcDays, PcaSuiWeeks and PcaAnnTaxFactor are read with 0 and CType to
                    ' Integer. Each one on its own aborts the record if it is not numeric or is
                    ' outside the Integer range.
                    t.PcaWcDays = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaWcDays, 0), Integer)
                    t.PcaSuiWeeks = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaSuiWeeks, 0), Integer)
                    t.PcaAnnTaxFactor = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaAnnTaxFactor, 0), Integer)
                    t.PcaTaxCalcType = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaTaxCalcType)
                    ' These hours and subject amounts do not take the Integer path used for
                    ' PcaWcDays and PcaSuiWeeks above. They go through QDBISignedNumToVar with 2.
                    t.PcaOrSuipersHrs = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaOrSuipersHrs, 2)
                    t.PcaNvCtdSuiSubj = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNvCtdSuiSubj, 2)
                    t.PcaOrWcHours = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaOrWcHours, 2)
                    t.PcaNvCtdWcSubj = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaNvCtdWcSubj, 2)
                    t.PcaRegFedGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRegFedGross, 2)
                    t.PcaRegFedTax = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRegFedTax, 2)
                    t.PcaRegStxTax = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaRegStxTax, 2)
                    ' PcaMiscRfu is a five-element numeric group whose elements come from suffixes
                    ' _1 to _5.
                    t.PcaMiscRfu(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMiscRfu_1, 2)
                    t.PcaMiscRfu(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMiscRfu_2, 2)
                    t.PcaMiscRfu(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMiscRfu_3, 2)
                    t.PcaMiscRfu(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMiscRfu_4, 2)
                    t.PcaMiscRfu(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaMiscRfu_5, 2)
                    t.PcaHcFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaHcFlag)
                    ' PcaOldWrNo is read as its own Integer, separate from PcaWrNo and
                    ' PcaWrNoPrefix near the top. This method neither copies nor compares them.
                    t.PcaOldWrNo = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaOldWrNo, 0), Integer)
                    t.PcaHwSeq = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaHwSeq, 0), Integer)
                    ' PcaS125EmprTotal and PcaS125CapAmount use the second argument 2. The next
                    ' field in the same group does not.
                    t.PcaS125EmprTotal = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaS125EmprTotal, 2)
                    t.PcaS125CapAmount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaS125CapAmount, 2)
                    ' The second argument here is 4, unlike the 2 passed for the amounts around
                    ' it.
                    t.PcaS125CapFte = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PcaS125CapFte, 4)
                    ' The three S125 flag and plan fields are text and are read after
                    ' PcaS125CapFte, in layout order.
                    t.PcaS125EmpEnabledFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaS125EmpEnabledFlag)
                    t.PcaS125EmpVdPlan = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaS125EmpVdPlan)
                    t.PcaS125EmpFteOveride = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaS125EmpFteOveride)
                    ' PcaEmpPersGroup and PcaEmpNo go through CType to Integer, so an employee
                    ' number is held to the same Integer range as PcaSsn.
                    t.PcaEmpPersGroup = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaEmpPersGroup, 0), Integer)
                    t.PcaEmpNo = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaEmpNo, 0), Integer)
                    ' PcaLeaveOverrideFlag is the third ten-element group. Index i again comes
                    ' from suffix _(i+1), matching PcaLeaveBal and PcaLeaveActive.
                    t.PcaLeaveOverrideFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_1)
                    t.PcaLeaveOverrideFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_2)
                    t.PcaLeaveOverrideFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_3)
                    t.PcaLeaveOverrideFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_4)
                    t.PcaLeaveOverrideFlag(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_5)
                    t.PcaLeaveOverrideFlag(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_6)
                    t.PcaLeaveOverrideFlag(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_7)
                    t.PcaLeaveOverrideFlag(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_8)
                    t.PcaLeaveOverrideFlag(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_9)
                    t.PcaLeaveOverrideFlag(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaLeaveOverrideFlag_10)
                    ' The audit fields come as an id and a date for each of Pp and Ppm. Each id is
                    ' text, and each date goes through HPUnsignedNumToVBDate.
                    t.PcaAuditValidFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAuditValidFlag)
                    t.PcaAuditIdPp = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAuditIdPp)
                    t.PcaAuditDatePp = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaAuditDatePp)
                    t.PcaAuditIdPpm = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaAuditIdPpm)
                    t.PcaAuditDatePpm = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PcaAuditDatePpm)
                    ' PcaSecRsNo, PcaPriUnitCode and PcaSecUnitCode go through CType to Integer,
                    ' so each can abort the record like any other Integer field.
                    t.PcaSecRsNo = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaSecRsNo, 0), Integer)
                    t.PcaPriUnitCode = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaPriUnitCode, 0), Integer)
                    t.PcaSecUnitCode = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PcaSecUnitCode, 0), Integer)
                    ' PcaRfu is the last field written in the QDBI branch. A field added to the
                    ' layout after it must be assigned here, before the branch ends, or it keeps
                    ' the value New PCAREC(Nothing) gave it.
                    t.PcaRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.PcaRfu)
                Else

                    'Default to HP image.
                    sHPInt = sHPInt.FromString(str)
                    ' The HP branch parses str into sHPInt and leaves sQDBIInt untouched. It
                    ' converts PcaDiNo with HPUnsignedNumToVar and 0 rather than the DeflateString
                    ' call used in the QDBI branch. A failure in either call reaches the same
                    ' catch as a QDBI failure.
                    t.PcaDiNo = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.PcaDiNo, 0), Integer)
                End If

                ' Return sits inside the Try, so it is reached only when every conversion above
                ' has succeeded. The function either returns a fully converted record or throws.
                ' It never returns Nothing or a partly filled value.
                Return t

                'End portion that should be copied to the others.
                ''''''

            Catch ex As Exception
                ' MsgBox is modal, so the exception below is not thrown until the user closes the
                ' dialog. Every failure in either branch passes through here, so a run over many
                ' bad records shows one dialog for each record.
                MsgBox("Error in Public FromString.  " & _
                       "Class>PERPAY and structure>PCAREC.  " & _
                       "message>" & ex.Message.ToString() & _
                       "<stacktrace>" & ex.StackTrace.ToString())
                ' Callers always get an ApplicationException, whatever failed inside the Try. The
                ' original exception is not attached as InnerException. Its message and stack
                ' trace reach the caller only as text inside this message, so code higher up
                ' cannot catch a cast or overflow failure by its own type.
                Throw New System.ApplicationException("Error in Public FromString.  " & _
                       "Class>PERPAY and structure>PCAREC.  " & _
                       "message>" & ex.Message.ToString() & _
                       "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
#End Region

    End Structure

#End Region


End Class
