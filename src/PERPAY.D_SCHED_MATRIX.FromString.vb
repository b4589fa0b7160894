Partial Public Class PERPAY

    Partial Public Structure D_SCHED_MATRIX
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Converts one raw record string into a D_SCHED_MATRIX, choosing the field layout by
        ''' DataFormatString. The result is a new value, and the instance this is called on changes
        ''' only through the parse buffer sQDBIInt or sHPInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_SCHED_MATRIX
            ' Everything from the parse-buffer call to the final Return sits inside this Try, so a
            ' failure in the buffer's own FromString, in any decoder, or in any CType conversion
            ' ends in the same Catch. If the buffer call itself throws, the assignment to sQDBIInt
            ' or sHPInt does not happen and that field keeps its value from the previous call.
            Try
                ' x is built fresh on each call, so no field values carry over from the instance
                ' FromString is called on.
                Dim x As New D_SCHED_MATRIX(Nothing)

                ' The format name is compared after trimming and upper-casing, so " qdbi " selects
                ' the QDBI layout. Any other value, an empty one included, falls through to the
                ' compressed layout rather than raising an error.
                Select Case Trim(UCase(DataFormatString))
                    ' Only the exact text QDBI after normalising matches here. A value such as
                    ' QDBI2 or Q DBI goes to Case Else, where the string is split by sHPInt's
                    ' layout and decoded with different routines.
                    Case "QDBI"
                        ' Ensure To Use QDBI Len 
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The dotted names below read from the buffer filled on the line above, so
                        ' this block must stay after that assignment. The buffer is written before
                        ' any decoding, so when a later line throws, sQDBIInt is left holding the
                        ' raw fields of the rejected record.
                        With sQDBIInt
                            ' New String copies the raw characters into a fresh String before each
                            ' decode, so the decoders work on text and cannot alter sQDBIInt. In
                            ' this file DeflateString is applied only to .SsDiNoR, here and in its
                            ' two copies below.
                            x.SsDiNoR = TELTANORNetBase.QSSHPNET.DeflateString(New String(.SsDiNoR), 2, "0", True)
                            ' SsYrNoR is the only R key decoded by a year routine. SsNoR,
                            ' SsModelNoR and SsRange below go through the plain text conversion
                            ' instead.
                            x.SsYrNoR = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(.SsYrNoR), "XX")
                            ' HPStrToVBStr handles text fields in both layouts, so SsNoR from a
                            ' QDBI record and from a compressed record pass through the same
                            ' conversion even though the raw field comes from a different buffer.
                            x.SsNoR = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsNoR))
                            x.SsModelNoR = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsModelNoR))
                            ' SsRange is read from .SsRange in both branches. Its decode does not
                            ' depend on which layout supplied the record.
                            x.SsRange = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsRange))
                            ' In this format the plain key fields are read from the R fields
                            ' (.SsDiNoR, .SsYrNoR, .SsNoR, .SsModelNoR). The other branch reads
                            ' .SsDiNo, .SsYrNo, .SsNo and .SsModelNo separately.
                            x.SsDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(.SsDiNoR), 2, "0", True)
                            x.SsYrNo = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(.SsYrNoR), "XX")
                            ' SsNo repeats the SsNoR conversion exactly. If the QDBI decoding of
                            ' the R key ever changes, this line has to change with it to keep the
                            ' two keys equal.
                            x.SsNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsNoR))
                            ' The same pairing holds for the model: SsModelNo and SsModelNoR are
                            ' both built from .SsModelNoR with one identical call.
                            x.SsModelNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsModelNoR))

                            ' DiNo repeats the decode of .SsDiNoR used for SsDiNoR and SsDiNo
                            ' above. Any change to how the district is decoded must be made in all
                            ' three places, or SsDiNoR, SsDiNo and DiNo stop matching for this
                            ' format.
                            x.DiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(.SsDiNoR), 2, "0", True)
                            ' Same rule for the year. YrNo, SsYrNo and SsYrNoR all come from
                            ' .SsYrNoR with the "XX" argument, so they agree only while the three
                            ' calls stay identical.
                            x.YrNo = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(.SsYrNoR), "XX")
                            ' IncrementType and RangeIncType are decoded from their own raw fields
                            ' with HPStrToVBStr in both layouts, so these two lines and their
                            ' twins in Case Else should stay identical.
                            x.IncrementType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.IncrementType))
                            x.RangeIncType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.RangeIncType))

                            ' For each numeric field the last decoder argument is the same in both
                            ' formats: 4 for the percent, 2 for money and 0 for unit counts.
                            ' Change one branch without the other and the same schedule will
                            ' decode differently depending on its source format.
                            x.IncrementPercent = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.IncrementPercent), 4)
                            ' Field Amount_n goes to Amount(n - 1), so Amount_1 is Amount(0) and
                            ' Amount_30 is Amount(29). Amount, InserviceUnits and CollegeUnits
                            ' each need at least 30 slots, or the assignment throws
                            ' IndexOutOfRangeException and the Catch below turns it into an
                            ' ApplicationException.
                            x.Amount(0) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_1), 2), Double)
                            ' Amount_2 fills Amount(1), and each following line moves both numbers
                            ' up by one. Inserting or reordering a line shifts every later amount
                            ' into a different slot unless the field name and index change
                            ' together.
                            x.Amount(1) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_2), 2), Double)
                            x.Amount(2) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_3), 2), Double)
                            x.Amount(3) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_4), 2), Double)
                            x.Amount(4) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_5), 2), Double)
                            x.Amount(5) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_6), 2), Double)
                            x.Amount(6) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_7), 2), Double)
                            x.Amount(7) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_8), 2), Double)
                            x.Amount(8) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_9), 2), Double)
                            ' The CType to Double runs on whatever QDBISignedNumToVar returns. A
                            ' result that Visual Basic cannot convert to Double raises
                            ' InvalidCastException, which the Catch reports like any other decode
                            ' failure.
                            x.Amount(9) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_10), 2), Double)
                            x.Amount(10) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_11), 2), Double)
                            x.Amount(11) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_12), 2), Double)
                            x.Amount(12) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_13), 2), Double)
                            x.Amount(13) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_14), 2), Double)
                            x.Amount(14) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_15), 2), Double)
                            ' Every amount here passes 2 to the decoder, so all thirty slots share
                            ' one scale. A single slot given a different argument would disagree
                            ' both with its neighbours and with the compressed branch.
                            x.Amount(15) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_16), 2), Double)
                            x.Amount(16) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_17), 2), Double)
                            x.Amount(17) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_18), 2), Double)
                            x.Amount(18) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_19), 2), Double)
                            x.Amount(19) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_20), 2), Double)
                            x.Amount(20) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_21), 2), Double)
                            x.Amount(21) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_22), 2), Double)
                            x.Amount(22) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_23), 2), Double)
                            x.Amount(23) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_24), 2), Double)
                            x.Amount(24) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_25), 2), Double)
                            x.Amount(25) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_26), 2), Double)
                            x.Amount(26) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_27), 2), Double)
                            x.Amount(27) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_28), 2), Double)
                            x.Amount(28) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_29), 2), Double)
                            ' Amount_30 is the last amount read. Any Amount slot beyond index 29
                            ' is not written by this method and keeps what the constructor call
                            ' gave it.
                            x.Amount(29) = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.Amount_30), 2), Double)

                            ' RangeNo is text and sits between the amount block and
                            ' RangeIncDollar. It is converted with HPStrToVBStr in both layouts.
                            x.RangeNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.RangeNo))

                            ' RangeIncDollar uses the same signed decoder and argument 2 as the
                            ' amounts, so in QDBI records it is decoded exactly like an amount
                            ' slot.
                            x.RangeIncDollar = CType(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(.RangeIncDollar), 2), Double)


                            ' Unit thresholds and the audit stamp use the HP unsigned decoders
                            ' even in the QDBI layout. Only the money and percent fields in this
                            ' branch go through QDBISignedNumToVar.
                            x.InserviceUnits(0) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_1), 0), Integer)
                            ' If the decoder hands back a fractional value, CType to Integer
                            ' rounds it to the nearest whole number with ties going to the even
                            ' value, so 2.5 becomes 2 and 3.5 becomes 4. A value outside the
                            ' Integer range raises OverflowException, which ends up in the Catch
                            ' below.
                            x.InserviceUnits(1) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_2), 0), Integer)
                            x.InserviceUnits(2) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_3), 0), Integer)
                            x.InserviceUnits(3) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_4), 0), Integer)
                            x.InserviceUnits(4) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_5), 0), Integer)
                            x.InserviceUnits(5) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_6), 0), Integer)
                            x.InserviceUnits(6) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_7), 0), Integer)
                            x.InserviceUnits(7) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_8), 0), Integer)
                            x.InserviceUnits(8) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_9), 0), Integer)
                            ' InserviceUnits_10 fills InserviceUnits(9), the same n to n - 1 shift
                            ' as the amounts.
                            x.InserviceUnits(9) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_10), 0), Integer)
                            x.InserviceUnits(10) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_11), 0), Integer)
                            x.InserviceUnits(11) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_12), 0), Integer)
                            x.InserviceUnits(12) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_13), 0), Integer)
                            x.InserviceUnits(13) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_14), 0), Integer)
                            x.InserviceUnits(14) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_15), 0), Integer)
                            x.InserviceUnits(15) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_16), 0), Integer)
                            x.InserviceUnits(16) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_17), 0), Integer)
                            x.InserviceUnits(17) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_18), 0), Integer)
                            x.InserviceUnits(18) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_19), 0), Integer)
                            ' In the compressed branch the same slots are read with COMP3ToVar and
                            ' arguments 7 and 0. Changing the decoder or its 0 argument here
                            ' without looking there lets one schedule produce different unit
                            ' counts depending on its format.
                            x.InserviceUnits(19) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_20), 0), Integer)
                            x.InserviceUnits(20) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_21), 0), Integer)
                            x.InserviceUnits(21) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_22), 0), Integer)
                            x.InserviceUnits(22) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_23), 0), Integer)
                            x.InserviceUnits(23) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_24), 0), Integer)
                            x.InserviceUnits(24) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_25), 0), Integer)
                            x.InserviceUnits(25) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_26), 0), Integer)
                            x.InserviceUnits(26) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_27), 0), Integer)
                            x.InserviceUnits(27) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_28), 0), Integer)
                            x.InserviceUnits(28) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_29), 0), Integer)
                            ' InserviceUnits_30 ends this array at index 29. The amount and unit
                            ' arrays are all filled before any audit field is read, so an array
                            ' that is too short fails before AuditId is touched.
                            x.InserviceUnits(29) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.InserviceUnits_30), 0), Integer)

                            ' CollegeUnits uses the identical decoder and argument as
                            ' InserviceUnits, so the two arrays differ only in which raw fields
                            ' feed them.
                            x.CollegeUnits(0) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_1), 0), Integer)
                            x.CollegeUnits(1) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_2), 0), Integer)
                            x.CollegeUnits(2) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_3), 0), Integer)
                            x.CollegeUnits(3) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_4), 0), Integer)
                            x.CollegeUnits(4) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_5), 0), Integer)
                            x.CollegeUnits(5) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_6), 0), Integer)
                            x.CollegeUnits(6) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_7), 0), Integer)
                            x.CollegeUnits(7) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_8), 0), Integer)
                            x.CollegeUnits(8) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_9), 0), Integer)
                            x.CollegeUnits(9) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_10), 0), Integer)
                            x.CollegeUnits(10) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_11), 0), Integer)
                            x.CollegeUnits(11) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_12), 0), Integer)
                            x.CollegeUnits(12) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_13), 0), Integer)
                            x.CollegeUnits(13) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_14), 0), Integer)
                            ' Like every unit slot, this conversion raises OverflowException for a
                            ' numeric value beyond the Integer range. One such value in any of the
                            ' thirty slots rejects the whole record.
                            x.CollegeUnits(14) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_15), 0), Integer)
                            x.CollegeUnits(15) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_16), 0), Integer)
                            x.CollegeUnits(16) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_17), 0), Integer)
                            x.CollegeUnits(17) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_18), 0), Integer)
                            x.CollegeUnits(18) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_19), 0), Integer)
                            x.CollegeUnits(19) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_20), 0), Integer)
                            x.CollegeUnits(20) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_21), 0), Integer)
                            x.CollegeUnits(21) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_22), 0), Integer)
                            x.CollegeUnits(22) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_23), 0), Integer)
                            x.CollegeUnits(23) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_24), 0), Integer)
                            x.CollegeUnits(24) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_25), 0), Integer)
                            x.CollegeUnits(25) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_26), 0), Integer)
                            x.CollegeUnits(26) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_27), 0), Integer)
                            x.CollegeUnits(27) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_28), 0), Integer)
                            x.CollegeUnits(28) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_29), 0), Integer)
                            ' CollegeUnits_30 closes the unit arrays. As with the amounts, any
                            ' slot past index 29 is not assigned here.
                            x.CollegeUnits(29) = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.CollegeUnits_30), 0), Integer)

                            ' AuditId is plain text through HPStrToVBStr, the same call as the key
                            ' fields, and is decoded the same way in both layouts.
                            x.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.AuditId))
                            ' AuditDate goes through HPUnsignedNumToVBDate with no extra arguments
                            ' and is assigned as returned, with no CType here.
                            x.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                            ' AuditTime is the only audit field passed through CType to Integer,
                            ' with the decoder's last argument 0 as for the unit counts. The same
                            ' rounding and overflow rules as the unit slots apply.
                            x.AuditTime = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0), Integer)

                        End With

                    ' Both branches assign the same set of fields. A field left out of one branch
                    ' would keep whatever New D_SCHED_MATRIX(Nothing) gave it, but only for
                    ' records in that format.
                    Case Else
                        ' Ensure To Use Compressed Len 
                        sHPInt = sHPInt.FromString(str)

                        ' As in the QDBI branch, the dotted names read from the buffer just
                        ' filled, and sHPInt keeps this record's raw fields even when a decode
                        ' below throws. On this path sQDBIInt is not touched, so it may still hold
                        ' a record from an earlier QDBI call.
                        With sHPInt
                            ' Here every key field, DiNo and YrNo included, comes from its own raw
                            ' field through HPStrToVBStr only. The R and plain keys can therefore
                            ' differ, and neither DeflateString nor QDBIYearToVBStr is applied,
                            ' unlike the QDBI branch.
                            x.SsDiNoR = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsDiNoR))
                            ' Each R key and its plain twin are read from separate raw fields in
                            ' this layout. A change to one of these lines does not carry over to
                            ' its twin below, unlike the QDBI branch where each pair shares one
                            ' raw field.
                            x.SsYrNoR = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsYrNoR))
                            x.SsNoR = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsNoR))
                            x.SsModelNoR = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsModelNoR))
                            x.SsRange = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsRange))
                            ' For example, a compressed record whose raw SsDiNoR and SsDiNo hold
                            ' different text yields different SsDiNoR and SsDiNo values. The same
                            ' record in QDBI form would give both values from SsDiNoR.
                            x.SsDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsDiNo))
                            x.SsYrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsYrNo))
                            x.SsNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsNo))
                            x.SsModelNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.SsModelNo))

                            x.DiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.DiNo))
                            x.YrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.YrNo))
                            x.IncrementType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.IncrementType))
                            x.RangeIncType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.RangeIncType))

                            ' IncrementPercent is passed 3 and 4 and, as in the QDBI line,
                            ' assigned without CType. Among the numeric and date fields, only this
                            ' one and AuditDate skip the CType wrapper in both branches.
                            x.IncrementPercent = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.IncrementPercent), 3, 4)
                            ' COMP3ToVar takes two numeric arguments here, where
                            ' QDBISignedNumToVar takes one. The last one, 2, matches the QDBI
                            ' amounts, and the middle one, 9, is shared by all thirty amount
                            ' slots.
                            x.Amount(0) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_1), 9, 2), Double)
                            x.Amount(1) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_2), 9, 2), Double)
                            x.Amount(2) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_3), 9, 2), Double)
                            x.Amount(3) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_4), 9, 2), Double)
                            x.Amount(4) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_5), 9, 2), Double)
                            x.Amount(5) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_6), 9, 2), Double)
                            x.Amount(6) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_7), 9, 2), Double)
                            x.Amount(7) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_8), 9, 2), Double)
                            ' Amount_9 goes to Amount(8). Each line keeps the n to n - 1 shift
                            ' used in the QDBI branch, so a given raw position lands in the same
                            ' slot whichever layout the record came from.
                            x.Amount(8) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_9), 9, 2), Double)
                            x.Amount(9) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_10), 9, 2), Double)
                            x.Amount(10) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_11), 9, 2), Double)
                            x.Amount(11) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_12), 9, 2), Double)
                            x.Amount(12) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_13), 9, 2), Double)
                            x.Amount(13) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_14), 9, 2), Double)
                            x.Amount(14) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_15), 9, 2), Double)
                            x.Amount(15) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_16), 9, 2), Double)
                            x.Amount(16) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_17), 9, 2), Double)
                            x.Amount(17) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_18), 9, 2), Double)
                            x.Amount(18) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_19), 9, 2), Double)
                            x.Amount(19) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_20), 9, 2), Double)
                            x.Amount(20) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_21), 9, 2), Double)
                            x.Amount(21) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_22), 9, 2), Double)
                            x.Amount(22) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_23), 9, 2), Double)
                            x.Amount(23) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_24), 9, 2), Double)
                            x.Amount(24) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_25), 9, 2), Double)
                            x.Amount(25) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_26), 9, 2), Double)
                            x.Amount(26) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_27), 9, 2), Double)
                            x.Amount(27) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_28), 9, 2), Double)
                            x.Amount(28) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_29), 9, 2), Double)
                            ' Amount_30 closes the amounts at index 29, the same upper bound as
                            ' the QDBI branch, so both layouts fill exactly slots 0 to 29.
                            x.Amount(29) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.Amount_30), 9, 2), Double)

                            ' RangeNo uses HPStrToVBStr here as in the QDBI branch, so it is one
                            ' of the text fields that decode identically in both layouts.
                            x.RangeNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.RangeNo))

                            ' RangeIncDollar is the one money field in this layout whose middle
                            ' argument is 5 rather than the 9 used for every amount. The last
                            ' argument, 2, still matches its QDBI twin.
                            x.RangeIncDollar = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.RangeIncDollar), 5, 2), Double)

                            ' The index shift matches the amounts: InserviceUnits_1 goes to
                            ' InserviceUnits(0) and CollegeUnits_30 goes to CollegeUnits(29).
                            x.InserviceUnits(0) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_1), 7, 0), Integer)
                            ' Each unit slot passes 7 and 0 to COMP3ToVar and then goes through
                            ' CType to Integer, so a result outside the Integer range raises
                            ' OverflowException and rejects the record through the Catch.
                            x.InserviceUnits(1) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_2), 7, 0), Integer)
                            x.InserviceUnits(2) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_3), 7, 0), Integer)
                            x.InserviceUnits(3) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_4), 7, 0), Integer)
                            x.InserviceUnits(4) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_5), 7, 0), Integer)
                            x.InserviceUnits(5) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_6), 7, 0), Integer)
                            x.InserviceUnits(6) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_7), 7, 0), Integer)
                            x.InserviceUnits(7) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_8), 7, 0), Integer)
                            x.InserviceUnits(8) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_9), 7, 0), Integer)
                            x.InserviceUnits(9) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_10), 7, 0), Integer)
                            x.InserviceUnits(10) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_11), 7, 0), Integer)
                            ' InserviceUnits_12 fills InserviceUnits(11). As in the amount block,
                            ' inserting or removing a line here shifts every later slot unless the
                            ' field name and index change together.
                            x.InserviceUnits(11) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_12), 7, 0), Integer)
                            x.InserviceUnits(12) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_13), 7, 0), Integer)
                            x.InserviceUnits(13) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_14), 7, 0), Integer)
                            x.InserviceUnits(14) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_15), 7, 0), Integer)
                            x.InserviceUnits(15) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_16), 7, 0), Integer)
                            x.InserviceUnits(16) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_17), 7, 0), Integer)
                            x.InserviceUnits(17) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_18), 7, 0), Integer)
                            x.InserviceUnits(18) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_19), 7, 0), Integer)
                            x.InserviceUnits(19) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_20), 7, 0), Integer)
                            x.InserviceUnits(20) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_21), 7, 0), Integer)
                            x.InserviceUnits(21) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_22), 7, 0), Integer)
                            x.InserviceUnits(22) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_23), 7, 0), Integer)
                            x.InserviceUnits(23) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_24), 7, 0), Integer)
                            x.InserviceUnits(24) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_25), 7, 0), Integer)
                            x.InserviceUnits(25) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_26), 7, 0), Integer)
                            x.InserviceUnits(26) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_27), 7, 0), Integer)
                            x.InserviceUnits(27) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_28), 7, 0), Integer)
                            x.InserviceUnits(28) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_29), 7, 0), Integer)
                            ' InserviceUnits_30 ends this block at index 29, matching the QDBI
                            ' branch, before CollegeUnits is read with the same arguments.
                            x.InserviceUnits(29) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.InserviceUnits_30), 7, 0), Integer)

                            ' CollegeUnits shares the 7 and 0 arguments with InserviceUnits, so
                            ' the two arrays in this layout are decoded identically and differ
                            ' only in the raw fields they read.
                            x.CollegeUnits(0) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_1), 7, 0), Integer)
                            x.CollegeUnits(1) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_2), 7, 0), Integer)
                            x.CollegeUnits(2) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_3), 7, 0), Integer)
                            x.CollegeUnits(3) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_4), 7, 0), Integer)
                            x.CollegeUnits(4) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_5), 7, 0), Integer)
                            x.CollegeUnits(5) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_6), 7, 0), Integer)
                            x.CollegeUnits(6) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_7), 7, 0), Integer)
                            x.CollegeUnits(7) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_8), 7, 0), Integer)
                            x.CollegeUnits(8) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_9), 7, 0), Integer)
                            x.CollegeUnits(9) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_10), 7, 0), Integer)
                            x.CollegeUnits(10) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_11), 7, 0), Integer)
                            x.CollegeUnits(11) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_12), 7, 0), Integer)
                            x.CollegeUnits(12) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_13), 7, 0), Integer)
                            x.CollegeUnits(13) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_14), 7, 0), Integer)
                            x.CollegeUnits(14) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_15), 7, 0), Integer)
                            ' CollegeUnits_16 fills CollegeUnits(15). The QDBI branch reads the
                            ' same raw position into the same slot, but with HPUnsignedNumToVar
                            ' instead of COMP3ToVar.
                            x.CollegeUnits(15) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_16), 7, 0), Integer)
                            x.CollegeUnits(16) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_17), 7, 0), Integer)
                            x.CollegeUnits(17) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_18), 7, 0), Integer)
                            x.CollegeUnits(18) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_19), 7, 0), Integer)
                            x.CollegeUnits(19) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_20), 7, 0), Integer)
                            x.CollegeUnits(20) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_21), 7, 0), Integer)
                            x.CollegeUnits(21) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_22), 7, 0), Integer)
                            x.CollegeUnits(22) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_23), 7, 0), Integer)
                            x.CollegeUnits(23) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_24), 7, 0), Integer)
                            x.CollegeUnits(24) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_25), 7, 0), Integer)
                            x.CollegeUnits(25) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_26), 7, 0), Integer)
                            x.CollegeUnits(26) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_27), 7, 0), Integer)
                            x.CollegeUnits(27) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_28), 7, 0), Integer)
                            x.CollegeUnits(28) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_29), 7, 0), Integer)
                            ' This is the last array slot written in either branch. After it, only
                            ' the three audit fields remain.
                            x.CollegeUnits(29) = CType(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(.CollegeUnits_30), 7, 0), Integer)

                            ' AuditId is text and goes through HPStrToVBStr here, just as in the
                            ' QDBI branch.
                            x.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.AuditId))
                            ' The audit date and time are read with COMPToVBDate and COMPToVar,
                            ' not with the COMP3 decoders used for the other numbers in this
                            ' layout.
                            x.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(.AuditDate))
                            ' AuditTime is passed 0 as its last argument, as in the QDBI branch,
                            ' and converted to Integer, so the rounding and overflow rules of the
                            ' unit slots apply here too. It is the last assignment before Return,
                            ' so a failure here still discards an otherwise complete record.
                            x.AuditTime = CType(TELTANORNetBase.QSSHPNET.COMPToVar(New String(.AuditTime), 0), Integer)
                        End With

                End Select

                ' x is returned only when every field decoded. Any exception discards it, so
                ' callers never get a partly filled record.
                Return x
            Catch ex As Exception
                ' MsgBox is modal, so the exception below is not thrown until the user closes the
                ' dialog. When many records are converted in a row, processing halts at each bad
                ' record until someone responds.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' Callers receive an ApplicationException that carries the original message and
                ' stack trace as text only. The original exception is not attached as
                ' InnerException, so a caller cannot tell an overflow from a cast error by
                ' exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function


    End Structure
End Class
