' Builds a D_AT_BATCH_TRAN value from one raw record string that may be in either of two layouts.
' The format name picks the layout: "QDBI" goes through the sQDBIInt intermediate, and every other
' name goes through sHPInt. Each branch parses the whole string into its intermediate and stores
' that back into a field of the instance the method is called on. It then converts field by field
' into a new structure, which is returned. The two branches use different helpers for the same
' output fields, and any failure is shown in a message box and rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure D_AT_BATCH_TRAN
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new structure rather than filling the current one. The only fields of the
        ''' calling instance that change are sQDBIInt (QDBI format) or sHPInt (any other format),
        ''' which keep the last parsed record after the call returns.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_AT_BATCH_TRAN
            ' The Try wraps parsing, every conversion and every array assignment, so a failure in
            ' any of them goes to the single Catch below.
            Try
                ' The constructor call with Nothing must leave DatArNo, DatHoursAbsent and
                ' DatDateAbsent allocated with at least 25 elements. Both branches write indexes 0
                ' through 24, and a shorter or unallocated array throws into the Catch.
                Dim dummy As New D_AT_BATCH_TRAN(Nothing)
                ' The comparison is case-insensitive and ignores surrounding spaces, so " qdbi "
                ' selects the QDBI branch. Any other value, including an empty one, falls through
                ' to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    ' In this branch several output fields share one source field, because the
                    ' intermediate exposes only one DatDiSsn, one DatSsn and one DatRefYear.
                    Case "QDBI"
                        ' The parsed result is assigned back to sQDBIInt before it is read, so
                        ' every line in this With block reads the record just parsed and not an
                        ' earlier one.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With dummy
                            ' DatDiSsn comes through DeflateString with the arguments 2 and "0",
                            ' while the Case Else branch sets the same field with HPStrToVBStr. A
                            ' change to one format's handling of this field does not carry over to
                            ' the other.
                            .DatDiSsn = DeflateString(sQDBIInt.DatDiSsn, 2, "0")
                            ' DatSsn0 and DatSsn02 are assigned only in the Case Else branch. For
                            ' QDBI input they keep whatever value the constructor gave them.
                            .DatSsn = HPUnsignedNumToVar(sQDBIInt.DatSsn)
                            ' DatDiSsn2 and DatDiSsn3 below are filled from the same
                            ' sQDBIInt.DatDiSsn as DatDiSsn, with the same call, so all three hold
                            ' equal values in this branch.
                            .DatDiSsn2 = DeflateString(sQDBIInt.DatDiSsn, 2, "0")
                            .DatSsn2 = HPUnsignedNumToVar(sQDBIInt.DatSsn)
                            ' The extra parentheses around the argument make it an expression, so
                            ' it is passed by value and QDBIYearToVBStr cannot write back into
                            ' sQDBIInt.DatRefYear. DatRefYear3 is filled from the same source the
                            ' same way.
                            .DatRefYear = QDBIYearToVBStr((sQDBIInt.DatRefYear))
                            .DatNo = HPStrToVBStr(sQDBIInt.DatNo)
                            .DatSite = HPStrToVBStr(sQDBIInt.DatSite)
                            .DatDiSsn3 = DeflateString(sQDBIInt.DatDiSsn, 2, "0")
                            .DatRefYear3 = QDBIYearToVBStr((sQDBIInt.DatRefYear))
                            ' DatFormNo is converted as an unsigned number, while DatFormSeqNo and
                            ' DatPppSeqNo are converted as strings.
                            .DatFormNo = HPUnsignedNumToVar(sQDBIInt.DatFormNo)
                            .DatFormSeqNo = HPStrToVBStr(sQDBIInt.DatFormSeqNo)
                            .DatPppSeqNo = HPStrToVBStr(sQDBIInt.DatPppSeqNo)
                            ' Each array is filled from suffix-numbered source fields, with the
                            ' index one lower than the suffix. For example, DatArNo_1 goes into
                            ' DatArNo(0) and DatArNo_25 into DatArNo(24). Adding or removing a
                            ' slot means editing this run, the matching runs in Case Else, and the
                            ' intermediate structures.
                            .DatArNo(0) = HPStrToVBStr(sQDBIInt.DatArNo_1)
                            .DatArNo(1) = HPStrToVBStr(sQDBIInt.DatArNo_2)
                            .DatArNo(2) = HPStrToVBStr(sQDBIInt.DatArNo_3)
                            .DatArNo(3) = HPStrToVBStr(sQDBIInt.DatArNo_4)
                            .DatArNo(4) = HPStrToVBStr(sQDBIInt.DatArNo_5)
                            .DatArNo(5) = HPStrToVBStr(sQDBIInt.DatArNo_6)
                            .DatArNo(6) = HPStrToVBStr(sQDBIInt.DatArNo_7)
                            .DatArNo(7) = HPStrToVBStr(sQDBIInt.DatArNo_8)
                            .DatArNo(8) = HPStrToVBStr(sQDBIInt.DatArNo_9)
                            .DatArNo(9) = HPStrToVBStr(sQDBIInt.DatArNo_10)
                            .DatArNo(10) = HPStrToVBStr(sQDBIInt.DatArNo_11)
                            .DatArNo(11) = HPStrToVBStr(sQDBIInt.DatArNo_12)
                            .DatArNo(12) = HPStrToVBStr(sQDBIInt.DatArNo_13)
                            .DatArNo(13) = HPStrToVBStr(sQDBIInt.DatArNo_14)
                            .DatArNo(14) = HPStrToVBStr(sQDBIInt.DatArNo_15)
                            .DatArNo(15) = HPStrToVBStr(sQDBIInt.DatArNo_16)
                            .DatArNo(16) = HPStrToVBStr(sQDBIInt.DatArNo_17)
                            .DatArNo(17) = HPStrToVBStr(sQDBIInt.DatArNo_18)
                            .DatArNo(18) = HPStrToVBStr(sQDBIInt.DatArNo_19)
                            .DatArNo(19) = HPStrToVBStr(sQDBIInt.DatArNo_20)
                            .DatArNo(20) = HPStrToVBStr(sQDBIInt.DatArNo_21)
                            .DatArNo(21) = HPStrToVBStr(sQDBIInt.DatArNo_22)
                            .DatArNo(22) = HPStrToVBStr(sQDBIInt.DatArNo_23)
                            .DatArNo(23) = HPStrToVBStr(sQDBIInt.DatArNo_24)
                            .DatArNo(24) = HPStrToVBStr(sQDBIInt.DatArNo_25)
                            ' Each hours value is converted by QDBISignedNumToVar with a second
                            ' argument of 2, the same for all 25 slots. The Case Else branch
                            ' converts the same slots with COMP3ToVar instead.
                            .DatHoursAbsent(0) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_1, 2)
                            .DatHoursAbsent(1) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_2, 2)
                            .DatHoursAbsent(2) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_3, 2)
                            .DatHoursAbsent(3) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_4, 2)
                            .DatHoursAbsent(4) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_5, 2)
                            .DatHoursAbsent(5) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_6, 2)
                            .DatHoursAbsent(6) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_7, 2)
                            .DatHoursAbsent(7) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_8, 2)
                            .DatHoursAbsent(8) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_9, 2)
                            .DatHoursAbsent(9) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_10, 2)
                            .DatHoursAbsent(10) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_11, 2)
                            .DatHoursAbsent(11) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_12, 2)
                            .DatHoursAbsent(12) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_13, 2)
                            .DatHoursAbsent(13) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_14, 2)
                            .DatHoursAbsent(14) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_15, 2)
                            .DatHoursAbsent(15) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_16, 2)
                            .DatHoursAbsent(16) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_17, 2)
                            .DatHoursAbsent(17) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_18, 2)
                            .DatHoursAbsent(18) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_19, 2)
                            .DatHoursAbsent(19) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_20, 2)
                            .DatHoursAbsent(20) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_21, 2)
                            .DatHoursAbsent(21) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_22, 2)
                            .DatHoursAbsent(22) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_23, 2)
                            .DatHoursAbsent(23) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_24, 2)
                            .DatHoursAbsent(24) = QDBISignedNumToVar(sQDBIInt.DatHoursAbsent_25, 2)
                            ' In this branch the absence dates, the posted date and the audit date
                            ' all go through HPUnsignedNumToVBDate. Case Else decodes them with
                            ' COMPToVBDate.
                            .DatDateAbsent(0) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_1)
                            .DatDateAbsent(1) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_2)
                            .DatDateAbsent(2) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_3)
                            .DatDateAbsent(3) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_4)
                            .DatDateAbsent(4) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_5)
                            .DatDateAbsent(5) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_6)
                            .DatDateAbsent(6) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_7)
                            .DatDateAbsent(7) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_8)
                            .DatDateAbsent(8) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_9)
                            .DatDateAbsent(9) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_10)
                            .DatDateAbsent(10) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_11)
                            .DatDateAbsent(11) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_12)
                            .DatDateAbsent(12) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_13)
                            .DatDateAbsent(13) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_14)
                            .DatDateAbsent(14) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_15)
                            .DatDateAbsent(15) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_16)
                            .DatDateAbsent(16) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_17)
                            .DatDateAbsent(17) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_18)
                            .DatDateAbsent(18) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_19)
                            .DatDateAbsent(19) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_20)
                            .DatDateAbsent(20) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_21)
                            .DatDateAbsent(21) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_22)
                            .DatDateAbsent(22) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_23)
                            .DatDateAbsent(23) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_24)
                            .DatDateAbsent(24) = HPUnsignedNumToVBDate(sQDBIInt.DatDateAbsent_25)
                            ' DatNoAbsence and Filler are converted the same way in both branches.
                            .DatNoAbsence = HPStrToVBStr(sQDBIInt.DatNoAbsence)
                            .Filler = HPStrToVBStr(sQDBIInt.Filler)
                            .DatPostedDate = HPUnsignedNumToVBDate(sQDBIInt.DatPostedDate)
                            .DatAuditDate = HPUnsignedNumToVBDate(sQDBIInt.DatAuditDate)
                            ' DatAuditTime is read here as an unsigned number. Case Else uses
                            ' COMPToVar with a second argument of 0, so a record's audit time
                            ' depends on which format name the caller passes.
                            .DatAuditTime = HPUnsignedNumToVar(sQDBIInt.DatAuditTime)
                            .DatAuditId = HPStrToVBStr(sQDBIInt.DatAuditId)
                        End With
                    ' Any format name other than QDBI reaches this branch, so a misspelled name is
                    ' parsed with the sHPInt layout rather than rejected.
                    Case Else
                        ' As in the QDBI branch, the parsed record is stored in sHPInt before any
                        ' field is read, so the conversions below use this call's input.
                        sHPInt = sHPInt.FromString(str)
                        With dummy
                            ' Unlike the QDBI branch, DatDiSsn, DatDiSsn2 and DatDiSsn3 each come
                            ' from their own source field, so they can hold different values.
                            .DatDiSsn = HPStrToVBStr(sHPInt.DatDiSsn)
                            ' DatSsn0 and DatSsn02 are set only in this branch.
                            .DatSsn0 = HPUnsignedNumToVar(sHPInt.DatSsn0)
                            .DatSsn = HPUnsignedNumToVar(sHPInt.DatSsn)
                            .DatDiSsn2 = HPStrToVBStr(sHPInt.DatDiSsn2)
                            .DatSsn02 = HPUnsignedNumToVar(sHPInt.DatSsn02)
                            .DatSsn2 = HPUnsignedNumToVar(sHPInt.DatSsn2)
                            ' DatRefYear and DatRefYear3 are plain strings here. The QDBI branch
                            ' instead passes its single year field through QDBIYearToVBStr.
                            .DatRefYear = HPStrToVBStr(sHPInt.DatRefYear)
                            .DatNo = HPStrToVBStr(sHPInt.DatNo)
                            .DatSite = HPStrToVBStr(sHPInt.DatSite)
                            .DatDiSsn3 = HPStrToVBStr(sHPInt.DatDiSsn3)
                            .DatRefYear3 = HPStrToVBStr(sHPInt.DatRefYear3)
                            .DatFormNo = HPUnsignedNumToVar(sHPInt.DatFormNo)
                            .DatFormSeqNo = HPStrToVBStr(sHPInt.DatFormSeqNo)
                            .DatPppSeqNo = HPStrToVBStr(sHPInt.DatPppSeqNo)
                            ' The same index-minus-one mapping as the QDBI branch: suffix _1 goes
                            ' into index 0, and suffix _25 into index 24.
                            .DatArNo(0) = HPStrToVBStr(sHPInt.DatArNo_1)
                            .DatArNo(1) = HPStrToVBStr(sHPInt.DatArNo_2)
                            .DatArNo(2) = HPStrToVBStr(sHPInt.DatArNo_3)
                            .DatArNo(3) = HPStrToVBStr(sHPInt.DatArNo_4)
                            .DatArNo(4) = HPStrToVBStr(sHPInt.DatArNo_5)
                            .DatArNo(5) = HPStrToVBStr(sHPInt.DatArNo_6)
                            .DatArNo(6) = HPStrToVBStr(sHPInt.DatArNo_7)
                            .DatArNo(7) = HPStrToVBStr(sHPInt.DatArNo_8)
                            .DatArNo(8) = HPStrToVBStr(sHPInt.DatArNo_9)
                            .DatArNo(9) = HPStrToVBStr(sHPInt.DatArNo_10)
                            .DatArNo(10) = HPStrToVBStr(sHPInt.DatArNo_11)
                            .DatArNo(11) = HPStrToVBStr(sHPInt.DatArNo_12)
                            .DatArNo(12) = HPStrToVBStr(sHPInt.DatArNo_13)
                            .DatArNo(13) = HPStrToVBStr(sHPInt.DatArNo_14)
                            .DatArNo(14) = HPStrToVBStr(sHPInt.DatArNo_15)
                            .DatArNo(15) = HPStrToVBStr(sHPInt.DatArNo_16)
                            .DatArNo(16) = HPStrToVBStr(sHPInt.DatArNo_17)
                            .DatArNo(17) = HPStrToVBStr(sHPInt.DatArNo_18)
                            .DatArNo(18) = HPStrToVBStr(sHPInt.DatArNo_19)
                            .DatArNo(19) = HPStrToVBStr(sHPInt.DatArNo_20)
                            .DatArNo(20) = HPStrToVBStr(sHPInt.DatArNo_21)
                            .DatArNo(21) = HPStrToVBStr(sHPInt.DatArNo_22)
                            .DatArNo(22) = HPStrToVBStr(sHPInt.DatArNo_23)
                            .DatArNo(23) = HPStrToVBStr(sHPInt.DatArNo_24)
                            .DatArNo(24) = HPStrToVBStr(sHPInt.DatArNo_25)
                            ' Every hours slot passes range_digits 5 and numDec 2 to COMP3ToVar.
                            ' These arguments must match the width and scale of the source fields
                            ' in sHPInt, and all 25 calls need to change together if that layout
                            ' changes.
                            .DatHoursAbsent(0) = COMP3ToVar(sHPInt.DatHoursAbsent_1, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(1) = COMP3ToVar(sHPInt.DatHoursAbsent_2, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(2) = COMP3ToVar(sHPInt.DatHoursAbsent_3, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(3) = COMP3ToVar(sHPInt.DatHoursAbsent_4, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(4) = COMP3ToVar(sHPInt.DatHoursAbsent_5, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(5) = COMP3ToVar(sHPInt.DatHoursAbsent_6, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(6) = COMP3ToVar(sHPInt.DatHoursAbsent_7, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(7) = COMP3ToVar(sHPInt.DatHoursAbsent_8, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(8) = COMP3ToVar(sHPInt.DatHoursAbsent_9, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(9) = COMP3ToVar(sHPInt.DatHoursAbsent_10, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(10) = COMP3ToVar(sHPInt.DatHoursAbsent_11, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(11) = COMP3ToVar(sHPInt.DatHoursAbsent_12, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(12) = COMP3ToVar(sHPInt.DatHoursAbsent_13, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(13) = COMP3ToVar(sHPInt.DatHoursAbsent_14, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(14) = COMP3ToVar(sHPInt.DatHoursAbsent_15, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(15) = COMP3ToVar(sHPInt.DatHoursAbsent_16, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(16) = COMP3ToVar(sHPInt.DatHoursAbsent_17, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(17) = COMP3ToVar(sHPInt.DatHoursAbsent_18, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(18) = COMP3ToVar(sHPInt.DatHoursAbsent_19, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(19) = COMP3ToVar(sHPInt.DatHoursAbsent_20, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(20) = COMP3ToVar(sHPInt.DatHoursAbsent_21, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(21) = COMP3ToVar(sHPInt.DatHoursAbsent_22, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(22) = COMP3ToVar(sHPInt.DatHoursAbsent_23, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(23) = COMP3ToVar(sHPInt.DatHoursAbsent_24, range_digits:=5, numDec:=2)
                            .DatHoursAbsent(24) = COMP3ToVar(sHPInt.DatHoursAbsent_25, range_digits:=5, numDec:=2)
                            ' Absence dates here go through COMPToVBDate, as do the posted and
                            ' audit dates further down.
                            .DatDateAbsent(0) = COMPToVBDate(sHPInt.DatDateAbsent_1)
                            .DatDateAbsent(1) = COMPToVBDate(sHPInt.DatDateAbsent_2)
                            .DatDateAbsent(2) = COMPToVBDate(sHPInt.DatDateAbsent_3)
                            .DatDateAbsent(3) = COMPToVBDate(sHPInt.DatDateAbsent_4)
                            .DatDateAbsent(4) = COMPToVBDate(sHPInt.DatDateAbsent_5)
                            .DatDateAbsent(5) = COMPToVBDate(sHPInt.DatDateAbsent_6)
                            .DatDateAbsent(6) = COMPToVBDate(sHPInt.DatDateAbsent_7)
                            .DatDateAbsent(7) = COMPToVBDate(sHPInt.DatDateAbsent_8)
                            .DatDateAbsent(8) = COMPToVBDate(sHPInt.DatDateAbsent_9)
                            .DatDateAbsent(9) = COMPToVBDate(sHPInt.DatDateAbsent_10)
                            .DatDateAbsent(10) = COMPToVBDate(sHPInt.DatDateAbsent_11)
                            .DatDateAbsent(11) = COMPToVBDate(sHPInt.DatDateAbsent_12)
                            .DatDateAbsent(12) = COMPToVBDate(sHPInt.DatDateAbsent_13)
                            .DatDateAbsent(13) = COMPToVBDate(sHPInt.DatDateAbsent_14)
                            .DatDateAbsent(14) = COMPToVBDate(sHPInt.DatDateAbsent_15)
                            .DatDateAbsent(15) = COMPToVBDate(sHPInt.DatDateAbsent_16)
                            .DatDateAbsent(16) = COMPToVBDate(sHPInt.DatDateAbsent_17)
                            .DatDateAbsent(17) = COMPToVBDate(sHPInt.DatDateAbsent_18)
                            .DatDateAbsent(18) = COMPToVBDate(sHPInt.DatDateAbsent_19)
                            .DatDateAbsent(19) = COMPToVBDate(sHPInt.DatDateAbsent_20)
                            .DatDateAbsent(20) = COMPToVBDate(sHPInt.DatDateAbsent_21)
                            .DatDateAbsent(21) = COMPToVBDate(sHPInt.DatDateAbsent_22)
                            .DatDateAbsent(22) = COMPToVBDate(sHPInt.DatDateAbsent_23)
                            .DatDateAbsent(23) = COMPToVBDate(sHPInt.DatDateAbsent_24)
                            .DatDateAbsent(24) = COMPToVBDate(sHPInt.DatDateAbsent_25)
                            .DatNoAbsence = HPStrToVBStr(sHPInt.DatNoAbsence)
                            .Filler = HPStrToVBStr(sHPInt.Filler)
                            ' DatPostedDate and DatAuditDate use the same date conversion as the
                            ' absence dates in this branch.
                            .DatPostedDate = COMPToVBDate(sHPInt.DatPostedDate)
                            .DatAuditDate = COMPToVBDate(sHPInt.DatAuditDate)
                            ' The 0 passed here differs from the 2 used for the hours fields.
                            .DatAuditTime = COMPToVar(sHPInt.DatAuditTime, 0)
                            .DatAuditId = HPStrToVBStr(sHPInt.DatAuditId)
                        End With
                End Select
                ' Return is reached only when parsing and every conversion have succeeded, so a
                ' caller never receives a partly filled structure.
                Return dummy
            Catch e As Exception
                ' MsgBox shows a modal box before the exception is rethrown, so execution waits
                ' until the box is closed. The text names the class and structure and includes the
                ' inner message and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' Callers always get an ApplicationException, whatever the original exception type
                ' was. The original exception is not attached as InnerException; only its message
                ' and stack trace are carried, as text in the new message.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

            End Try
        End Function


    End Structure

End Class
