' Turns one employee emergency-contact and medical record into a single fixed-width text record,
' using one of two layouts that the caller picks by format name. AsString fills every field of
' either sQDBIInt or sHPInt from this structure's own values, then returns that member's own
' AsString text. Text fields are padded to their width before conversion; numbers and dates go
' through the shared conversion helpers. The "QDBI" layout has a three-character DiSsn, an
' eight-character AuditId and two extra emergency contacts, and writes dates as unsigned numbers.
' The other layout has a two-character DiSsn, a one-digit Ssn0, a four-character AuditId, a
' fifty-character Rfu and COMP-converted dates.
Imports LorroZo
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.TELTANORNetObject

Partial Public Class PERPAY

#Region "structures"

    Partial Public Structure M_EMP_EMER_DATA
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Returns the record text for the layout named by DataFormatString. Any failure while
        ''' fields are being filled ends in a message box and then an ApplicationException. This
        ''' includes a NullReferenceException from a missing MedicalCodes, HandicapCodes,
        ''' ImmunizeCodes or ImmuDates array, and an IndexOutOfRangeException when one of those
        ''' arrays is shorter than the code reads. The code reads indexes 0 to 11 of the medical,
        ''' immunize and date arrays and 0 to 5 of the handicap array. No partial record is ever
        ''' returned.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Set only at the end of a Try block that succeeded; every Catch rethrows, so Return
            ' is reached only after one of the two assignments has run.
            Dim OutString As String

            ' The name is upper-cased and trimmed before matching, so "qdbi", " QDBI " and "Qdbi"
            ' all pick the QDBI layout. Any other value, such as "HP" or a misspelling, quietly
            ' gets the Case Else layout rather than an error.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout has no Ssn0 or Rfu field. It is the only layout that writes the
                ' EmerPerson1 and EmerPerson2 contact groups, so values set in those members are
                ' lost when any other format is requested.
                Case "QDBI"
                    Try
                        ' Every field of sQDBIInt is overwritten in turn, so nothing left over
                        ' from an earlier call can leak into this record. The order of the
                        ' assignments does not affect the output, because the layout is decided by
                        ' sQDBIInt.AsString, not by the order in which fields are set here.
                        With sQDBIInt
                            '' init and populate rowid fields.
                            If Not DiSsn Is Nothing Then
                                ' DiSsn is padded to three characters and then passed to
                                ' InflateString with "0" as its fill argument and a width of 3. It
                                ' is the only text field in either layout that goes through
                                ' InflateString instead of VBStrToHPStr. For example, "A" becomes
                                ' "A  " before the call.
                                .DiSsn = QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                ' A missing DiSsn is replaced by three spaces, so InflateString
                                ' still gets input of the full field width.
                                .DiSsn = InflateString(Microsoft.VisualBasic.Space(3), 3, "0", False).ToCharArray
                            End If
                            ' The Ssn goes to the unsigned-number helper as a nine-digit value
                            ' with zero decimal places, the same width the other layout uses.
                            .Ssn = varToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                            '' end rowid

                            If Not PhysName Is Nothing Then
                                ' PadRight only lengthens, so "SMITH" becomes "SMITH" followed by
                                ' 25 spaces, while a 35-character name is passed through
                                ' unchanged. Fitting an over-long value to 30 is left to the width
                                ' argument of VBStrToHPStr. The same pad-then-convert pattern,
                                ' with a Space() of equal width when the value is Nothing, repeats
                                ' for every text field below.
                                .PhysName = VBStrToHPStr(PhysName.PadRight(30), 30).ToCharArray
                            Else
                                .PhysName = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            ' The physician phone is held as two numeric members: a 3-digit area
                            ' code and a 7-digit number, both with no decimals. Only the
                            ' extension, four characters, is treated as text.
                            .PhysAreaCode = varToHPUnsignedNum(PhysAreaCode, 3, 0).ToCharArray
                            ' Seven digits with zero decimals; the value is passed as it is held,
                            ' and any shaping to seven digits happens inside varToHPUnsignedNum.
                            .PhysPhoneNo = varToHPUnsignedNum(PhysPhoneNo, 7, 0).ToCharArray
                            If Not PhysPhoneExt Is Nothing Then
                                ' Extensions are text rather than numbers, so a value such as "12"
                                ' becomes "12  " and keeps its characters as entered instead of
                                ' being converted to digits.
                                .PhysPhoneExt = VBStrToHPStr(PhysPhoneExt.PadRight(4), 4).ToCharArray
                            Else
                                .PhysPhoneExt = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            ' The primary emergency contact uses the same shape as the physician
                            ' block: a 30-character name, a 3-digit area code, a 7-digit number
                            ' and a 4-character extension, followed by an 8-character relation.
                            If Not EmerPerson Is Nothing Then
                                .EmerPerson = VBStrToHPStr(EmerPerson.PadRight(30), 30).ToCharArray
                            Else
                                .EmerPerson = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            .EmerAreaCode = varToHPUnsignedNum(EmerAreaCode, 3, 0).ToCharArray
                            .EmerPhoneNo = varToHPUnsignedNum(EmerPhoneNo, 7, 0).ToCharArray
                            If Not EmerPhoneExt Is Nothing Then
                                .EmerPhoneExt = VBStrToHPStr(EmerPhoneExt.PadRight(4), 4).ToCharArray
                            Else
                                .EmerPhoneExt = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not EmerRelation Is Nothing Then
                                .EmerRelation = VBStrToHPStr(EmerRelation.PadRight(8), 8).ToCharArray
                            Else
                                .EmerRelation = VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8).ToCharArray
                            End If
                            If Not SpouseName Is Nothing Then
                                .SpouseName = VBStrToHPStr(SpouseName.PadRight(20), 20).ToCharArray
                            Else
                                .SpouseName = VBStrToHPStr(Microsoft.VisualBasic.Space(20), 20).ToCharArray
                            End If
                            ' In this layout, dates go through VBDateToHPUnsignedNum, which takes
                            ' no width argument; the other layout converts the same dates with
                            ' VBDateToCOMP instead.
                            .LastPhysicalDate = VBDateToHPUnsignedNum(LastPhysicalDate).ToCharArray
                            If Not PreferredHospital Is Nothing Then
                                .PreferredHospital = VBStrToHPStr(PreferredHospital.PadRight(4), 4).ToCharArray
                            Else
                                .PreferredHospital = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not Medication Is Nothing Then
                                .Medication = VBStrToHPStr(Medication.PadRight(30), 30).ToCharArray
                            Else
                                .Medication = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            If Not InsurCarrier Is Nothing Then
                                .InsurCarrier = VBStrToHPStr(InsurCarrier.PadRight(4), 4).ToCharArray
                            Else
                                .InsurCarrier = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not InsurAccnt Is Nothing Then
                                .InsurAccnt = VBStrToHPStr(InsurAccnt.PadRight(16), 16).ToCharArray
                            Else
                                .InsurAccnt = VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16).ToCharArray
                            End If
                            ' The twelve medical codes, MedicalCodes(0) to MedicalCodes(11), map
                            ' one-to-one onto MedicalCodes_1 to MedicalCodes_12, each four
                            ' characters wide. A Nothing entry becomes four spaces, but a missing
                            ' or short array throws and goes to the Catch below.
                            If Not MedicalCodes(0) Is Nothing Then
                                .MedicalCodes_1 = VBStrToHPStr(MedicalCodes(0).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(1) Is Nothing Then
                                .MedicalCodes_2 = VBStrToHPStr(MedicalCodes(1).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(2) Is Nothing Then
                                .MedicalCodes_3 = VBStrToHPStr(MedicalCodes(2).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_3 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(3) Is Nothing Then
                                .MedicalCodes_4 = VBStrToHPStr(MedicalCodes(3).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_4 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(4) Is Nothing Then
                                .MedicalCodes_5 = VBStrToHPStr(MedicalCodes(4).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_5 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(5) Is Nothing Then
                                .MedicalCodes_6 = VBStrToHPStr(MedicalCodes(5).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_6 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(6) Is Nothing Then
                                .MedicalCodes_7 = VBStrToHPStr(MedicalCodes(6).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_7 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(7) Is Nothing Then
                                .MedicalCodes_8 = VBStrToHPStr(MedicalCodes(7).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_8 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(8) Is Nothing Then
                                .MedicalCodes_9 = VBStrToHPStr(MedicalCodes(8).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_9 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(9) Is Nothing Then
                                .MedicalCodes_10 = VBStrToHPStr(MedicalCodes(9).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_10 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(10) Is Nothing Then
                                .MedicalCodes_11 = VBStrToHPStr(MedicalCodes(10).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_11 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(11) Is Nothing Then
                                .MedicalCodes_12 = VBStrToHPStr(MedicalCodes(11).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_12 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            ' Only six handicap codes are written, so HandicapCodes must have at
                            ' least indexes 0 to 5. Any entries past index 5 are ignored by this
                            ' layout.
                            If Not HandicapCodes(0) Is Nothing Then
                                .HandicapCodes_1 = VBStrToHPStr(HandicapCodes(0).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(1) Is Nothing Then
                                .HandicapCodes_2 = VBStrToHPStr(HandicapCodes(1).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(2) Is Nothing Then
                                .HandicapCodes_3 = VBStrToHPStr(HandicapCodes(2).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_3 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(3) Is Nothing Then
                                .HandicapCodes_4 = VBStrToHPStr(HandicapCodes(3).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_4 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(4) Is Nothing Then
                                .HandicapCodes_5 = VBStrToHPStr(HandicapCodes(4).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_5 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(5) Is Nothing Then
                                .HandicapCodes_6 = VBStrToHPStr(HandicapCodes(5).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_6 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            ' Twelve immunize codes, each four characters, are stored in the same
                            ' way as the medical codes. ImmunizeCodes(i) pairs with ImmuDates(i)
                            ' by position, and both land in the fields numbered i + 1.
                            If Not ImmunizeCodes(0) Is Nothing Then
                                .ImmunizeCodes_1 = VBStrToHPStr(ImmunizeCodes(0).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(1) Is Nothing Then
                                .ImmunizeCodes_2 = VBStrToHPStr(ImmunizeCodes(1).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(2) Is Nothing Then
                                .ImmunizeCodes_3 = VBStrToHPStr(ImmunizeCodes(2).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_3 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(3) Is Nothing Then
                                .ImmunizeCodes_4 = VBStrToHPStr(ImmunizeCodes(3).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_4 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(4) Is Nothing Then
                                .ImmunizeCodes_5 = VBStrToHPStr(ImmunizeCodes(4).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_5 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(5) Is Nothing Then
                                .ImmunizeCodes_6 = VBStrToHPStr(ImmunizeCodes(5).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_6 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(6) Is Nothing Then
                                .ImmunizeCodes_7 = VBStrToHPStr(ImmunizeCodes(6).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_7 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(7) Is Nothing Then
                                .ImmunizeCodes_8 = VBStrToHPStr(ImmunizeCodes(7).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_8 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(8) Is Nothing Then
                                .ImmunizeCodes_9 = VBStrToHPStr(ImmunizeCodes(8).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_9 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(9) Is Nothing Then
                                .ImmunizeCodes_10 = VBStrToHPStr(ImmunizeCodes(9).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_10 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(10) Is Nothing Then
                                .ImmunizeCodes_11 = VBStrToHPStr(ImmunizeCodes(10).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_11 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(11) Is Nothing Then
                                .ImmunizeCodes_12 = VBStrToHPStr(ImmunizeCodes(11).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_12 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If

                            ' Each of the twelve immunization dates is converted with no null
                            ' check, so the ImmuDates array must exist and have twelve entries.
                            ' How an empty date is written is left to VBDateToHPUnsignedNum.
                            .ImmuDates_1 = VBDateToHPUnsignedNum(ImmuDates(0)).ToCharArray
                            .ImmuDates_2 = VBDateToHPUnsignedNum(ImmuDates(1)).ToCharArray
                            .ImmuDates_3 = VBDateToHPUnsignedNum(ImmuDates(2)).ToCharArray
                            .ImmuDates_4 = VBDateToHPUnsignedNum(ImmuDates(3)).ToCharArray
                            .ImmuDates_5 = VBDateToHPUnsignedNum(ImmuDates(4)).ToCharArray
                            .ImmuDates_6 = VBDateToHPUnsignedNum(ImmuDates(5)).ToCharArray
                            .ImmuDates_7 = VBDateToHPUnsignedNum(ImmuDates(6)).ToCharArray
                            .ImmuDates_8 = VBDateToHPUnsignedNum(ImmuDates(7)).ToCharArray
                            .ImmuDates_9 = VBDateToHPUnsignedNum(ImmuDates(8)).ToCharArray
                            .ImmuDates_10 = VBDateToHPUnsignedNum(ImmuDates(9)).ToCharArray
                            .ImmuDates_11 = VBDateToHPUnsignedNum(ImmuDates(10)).ToCharArray
                            .ImmuDates_12 = VBDateToHPUnsignedNum(ImmuDates(11)).ToCharArray
                            ' AuditId is eight characters wide here but only four in the other
                            ' layout, so the same value can fit in one record and be cut short in
                            ' the other.
                            If Not AuditId Is Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray
                            Else
                                .AuditId = VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8).ToCharArray
                            End If
                            ' The audit date uses the same unsigned-number date conversion as the
                            ' other dates in this layout.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate).ToCharArray
                            ' AuditTime is passed as an eight-digit number with zero decimals, the
                            ' same width the other layout gives it through varToCOMP.
                            .AuditTime = varToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
                            ' The second emergency contact repeats the primary contact's field
                            ' widths: a 30-character name, a 3-digit area code, a 7-digit number,
                            ' a 4-character extension and an 8-character relation.
                            If Not EmerPerson1 Is Nothing Then
                                .EmerPerson1 = VBStrToHPStr(EmerPerson1.PadRight(30), 30).ToCharArray
                            Else
                                .EmerPerson1 = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            ' Contact 1's area code and number are numeric members converted like
                            ' the physician's: 3 and 7 digits with no decimals.
                            .EmerAreaCode1 = varToHPUnsignedNum(EmerAreaCode1, 3, 0).ToCharArray
                            .EmerPhoneNo1 = varToHPUnsignedNum(EmerPhoneNo1, 7, 0).ToCharArray
                            If Not EmerPhoneExt1 Is Nothing Then
                                .EmerPhoneExt1 = VBStrToHPStr(EmerPhoneExt1.PadRight(4), 4).ToCharArray
                            Else
                                .EmerPhoneExt1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not EmerRelation1 Is Nothing Then
                                .EmerRelation1 = VBStrToHPStr(EmerRelation1.PadRight(8), 8).ToCharArray
                            Else
                                .EmerRelation1 = VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8).ToCharArray
                            End If
                            ' The third contact group has the same widths as the second. Both
                            ' extra groups exist only in this layout.
                            If Not EmerPerson2 Is Nothing Then
                                .EmerPerson2 = VBStrToHPStr(EmerPerson2.PadRight(30), 30).ToCharArray
                            Else
                                .EmerPerson2 = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            .EmerAreaCode2 = varToHPUnsignedNum(EmerAreaCode2, 3, 0).ToCharArray
                            .EmerPhoneNo2 = varToHPUnsignedNum(EmerPhoneNo2, 7, 0).ToCharArray
                            If Not EmerPhoneExt2 Is Nothing Then
                                .EmerPhoneExt2 = VBStrToHPStr(EmerPhoneExt2.PadRight(4), 4).ToCharArray
                            Else
                                .EmerPhoneExt2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not EmerRelation2 Is Nothing Then
                                .EmerRelation2 = VBStrToHPStr(EmerRelation2.PadRight(8), 8).ToCharArray
                            Else
                                .EmerRelation2 = VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8).ToCharArray
                            End If

                            ' Builds the record from the filled sQDBIInt, so the final text layout
                            ' and field order are set by that member's own AsString, not by the
                            ' order of the assignments above.
                            OutString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The dialog shows the original message and stack trace before the
                        ' exception is rethrown, so an interactive caller sees the error even if
                        ' the code that called it later catches the rethrown exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString())
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text, with no InnerException attached. Callers can
                        ' therefore catch it by type, but cannot tell which original exception
                        ' type caused it.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                        'end catch
                    End Try
                    'end try
                Case Else
                    ' This default layout is used for every format name other than QDBI. It has a
                    ' one-digit Ssn0 and a fifty-character Rfu, but none of the EmerPerson1 or
                    ' EmerPerson2 fields.
                    Try
                        ' Every field of sHPInt is overwritten, as in the QDBI branch. sQDBIInt is
                        ' left alone, so it keeps whatever an earlier QDBI call put there.
                        With sHPInt
                            '' init and populate rowid fields.
                            If Not DiSsn Is Nothing Then
                                ' In this layout DiSsn is two characters and goes through
                                ' VBStrToHPStr like any other text field, with no "0" fill step.
                                ' For example, "A" becomes "A " before conversion.
                                .DiSsn = VBStrToHPStr(DiSsn.PadRight(2), 2).ToCharArray
                            Else
                                .DiSsn = VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2).ToCharArray
                            End If
                            ' Ssn0 is a single digit with no decimals that only this layout
                            ' writes, and it is placed right before the nine-digit Ssn.
                            .Ssn0 = varToHPUnsignedNum(Ssn0, 1, 0).ToCharArray
                            ' Same nine-digit, zero-decimal Ssn as the QDBI layout, so the two
                            ' layouts differ in the fields around the Ssn, not in the Ssn field
                            ' itself.
                            .Ssn = varToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                            '' end rowid

                            If Not PhysName Is Nothing Then
                                ' The physician, primary contact, spouse, hospital, medication and
                                ' insurance text fields below use the same widths as the QDBI
                                ' layout: 30, 4, 30, 4, 8, 20, 4, 30, 4 and 16.
                                .PhysName = VBStrToHPStr(PhysName.PadRight(30), 30).ToCharArray
                            Else
                                .PhysName = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            .PhysAreaCode = varToHPUnsignedNum(PhysAreaCode, 3, 0).ToCharArray
                            .PhysPhoneNo = varToHPUnsignedNum(PhysPhoneNo, 7, 0).ToCharArray
                            If Not PhysPhoneExt Is Nothing Then
                                .PhysPhoneExt = VBStrToHPStr(PhysPhoneExt.PadRight(4), 4).ToCharArray
                            Else
                                .PhysPhoneExt = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not EmerPerson Is Nothing Then
                                .EmerPerson = VBStrToHPStr(EmerPerson.PadRight(30), 30).ToCharArray
                            Else
                                .EmerPerson = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            .EmerAreaCode = varToHPUnsignedNum(EmerAreaCode, 3, 0).ToCharArray
                            .EmerPhoneNo = varToHPUnsignedNum(EmerPhoneNo, 7, 0).ToCharArray
                            If Not EmerPhoneExt Is Nothing Then
                                .EmerPhoneExt = VBStrToHPStr(EmerPhoneExt.PadRight(4), 4).ToCharArray
                            Else
                                .EmerPhoneExt = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not EmerRelation Is Nothing Then
                                .EmerRelation = VBStrToHPStr(EmerRelation.PadRight(8), 8).ToCharArray
                            Else
                                .EmerRelation = VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8).ToCharArray
                            End If
                            If Not SpouseName Is Nothing Then
                                .SpouseName = VBStrToHPStr(SpouseName.PadRight(20), 20).ToCharArray
                            Else
                                .SpouseName = VBStrToHPStr(Microsoft.VisualBasic.Space(20), 20).ToCharArray
                            End If
                            ' Dates in this layout go through VBDateToCOMP rather than the
                            ' unsigned-number helper. The same LastPhysicalDate may therefore be
                            ' written as a different character sequence here than in the QDBI
                            ' record.
                            .LastPhysicalDate = VBDateToCOMP(LastPhysicalDate).ToCharArray
                            If Not PreferredHospital Is Nothing Then
                                .PreferredHospital = VBStrToHPStr(PreferredHospital.PadRight(4), 4).ToCharArray
                            Else
                                .PreferredHospital = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not Medication Is Nothing Then
                                .Medication = VBStrToHPStr(Medication.PadRight(30), 30).ToCharArray
                            Else
                                .Medication = VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30).ToCharArray
                            End If
                            If Not InsurCarrier Is Nothing Then
                                .InsurCarrier = VBStrToHPStr(InsurCarrier.PadRight(4), 4).ToCharArray
                            Else
                                .InsurCarrier = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not InsurAccnt Is Nothing Then
                                .InsurAccnt = VBStrToHPStr(InsurAccnt.PadRight(16), 16).ToCharArray
                            Else
                                .InsurAccnt = VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16).ToCharArray
                            End If
                            ' The medical, handicap and immunize code blocks are written exactly
                            ' as in the QDBI branch: 12, 6 and 12 four-character codes, each read
                            ' by fixed index from its array.
                            If Not MedicalCodes(0) Is Nothing Then
                                .MedicalCodes_1 = VBStrToHPStr(MedicalCodes(0).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(1) Is Nothing Then
                                .MedicalCodes_2 = VBStrToHPStr(MedicalCodes(1).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(2) Is Nothing Then
                                .MedicalCodes_3 = VBStrToHPStr(MedicalCodes(2).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_3 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(3) Is Nothing Then
                                .MedicalCodes_4 = VBStrToHPStr(MedicalCodes(3).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_4 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(4) Is Nothing Then
                                .MedicalCodes_5 = VBStrToHPStr(MedicalCodes(4).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_5 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(5) Is Nothing Then
                                .MedicalCodes_6 = VBStrToHPStr(MedicalCodes(5).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_6 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(6) Is Nothing Then
                                .MedicalCodes_7 = VBStrToHPStr(MedicalCodes(6).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_7 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(7) Is Nothing Then
                                .MedicalCodes_8 = VBStrToHPStr(MedicalCodes(7).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_8 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(8) Is Nothing Then
                                .MedicalCodes_9 = VBStrToHPStr(MedicalCodes(8).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_9 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(9) Is Nothing Then
                                .MedicalCodes_10 = VBStrToHPStr(MedicalCodes(9).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_10 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(10) Is Nothing Then
                                .MedicalCodes_11 = VBStrToHPStr(MedicalCodes(10).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_11 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not MedicalCodes(11) Is Nothing Then
                                .MedicalCodes_12 = VBStrToHPStr(MedicalCodes(11).PadRight(4), 4).ToCharArray
                            Else
                                .MedicalCodes_12 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(0) Is Nothing Then
                                .HandicapCodes_1 = VBStrToHPStr(HandicapCodes(0).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(1) Is Nothing Then
                                .HandicapCodes_2 = VBStrToHPStr(HandicapCodes(1).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(2) Is Nothing Then
                                .HandicapCodes_3 = VBStrToHPStr(HandicapCodes(2).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_3 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(3) Is Nothing Then
                                .HandicapCodes_4 = VBStrToHPStr(HandicapCodes(3).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_4 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(4) Is Nothing Then
                                .HandicapCodes_5 = VBStrToHPStr(HandicapCodes(4).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_5 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not HandicapCodes(5) Is Nothing Then
                                .HandicapCodes_6 = VBStrToHPStr(HandicapCodes(5).PadRight(4), 4).ToCharArray
                            Else
                                .HandicapCodes_6 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(0) Is Nothing Then
                                .ImmunizeCodes_1 = VBStrToHPStr(ImmunizeCodes(0).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_1 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(1) Is Nothing Then
                                .ImmunizeCodes_2 = VBStrToHPStr(ImmunizeCodes(1).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_2 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(2) Is Nothing Then
                                .ImmunizeCodes_3 = VBStrToHPStr(ImmunizeCodes(2).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_3 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(3) Is Nothing Then
                                .ImmunizeCodes_4 = VBStrToHPStr(ImmunizeCodes(3).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_4 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(4) Is Nothing Then
                                .ImmunizeCodes_5 = VBStrToHPStr(ImmunizeCodes(4).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_5 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(5) Is Nothing Then
                                .ImmunizeCodes_6 = VBStrToHPStr(ImmunizeCodes(5).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_6 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(6) Is Nothing Then
                                .ImmunizeCodes_7 = VBStrToHPStr(ImmunizeCodes(6).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_7 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(7) Is Nothing Then
                                .ImmunizeCodes_8 = VBStrToHPStr(ImmunizeCodes(7).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_8 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(8) Is Nothing Then
                                .ImmunizeCodes_9 = VBStrToHPStr(ImmunizeCodes(8).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_9 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(9) Is Nothing Then
                                .ImmunizeCodes_10 = VBStrToHPStr(ImmunizeCodes(9).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_10 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(10) Is Nothing Then
                                .ImmunizeCodes_11 = VBStrToHPStr(ImmunizeCodes(10).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_11 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            If Not ImmunizeCodes(11) Is Nothing Then
                                .ImmunizeCodes_12 = VBStrToHPStr(ImmunizeCodes(11).PadRight(4), 4).ToCharArray
                            Else
                                .ImmunizeCodes_12 = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If


                            ' The twelve immunization dates use VBDateToCOMP, again with no null
                            ' check on the array and indexes 0 to 11 all required.
                            .ImmuDates_1 = VBDateToCOMP(ImmuDates(0)).ToCharArray
                            .ImmuDates_2 = VBDateToCOMP(ImmuDates(1)).ToCharArray
                            .ImmuDates_3 = VBDateToCOMP(ImmuDates(2)).ToCharArray
                            .ImmuDates_4 = VBDateToCOMP(ImmuDates(3)).ToCharArray
                            .ImmuDates_5 = VBDateToCOMP(ImmuDates(4)).ToCharArray
                            .ImmuDates_6 = VBDateToCOMP(ImmuDates(5)).ToCharArray
                            .ImmuDates_7 = VBDateToCOMP(ImmuDates(6)).ToCharArray
                            .ImmuDates_8 = VBDateToCOMP(ImmuDates(7)).ToCharArray
                            .ImmuDates_9 = VBDateToCOMP(ImmuDates(8)).ToCharArray
                            .ImmuDates_10 = VBDateToCOMP(ImmuDates(9)).ToCharArray
                            .ImmuDates_11 = VBDateToCOMP(ImmuDates(10)).ToCharArray
                            .ImmuDates_12 = VBDateToCOMP(ImmuDates(11)).ToCharArray
                            ' Only four characters are allowed for AuditId here. For example,
                            ' "ABCD" padded with four spaces to eight characters would fit the
                            ' QDBI layout, but this layout passes VBStrToHPStr a width of 4.
                            If Not AuditId Is Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray
                            Else
                                .AuditId = VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4).ToCharArray
                            End If
                            ' The audit date follows the same COMP conversion as the other dates
                            ' in this layout.
                            .AuditDate = VBDateToCOMP(AuditDate).ToCharArray
                            ' AuditTime keeps its width of eight digits with no decimals but uses
                            ' varToCOMP. Only the conversion helper differs from the QDBI branch.
                            .AuditTime = varToCOMP(AuditTime, 8, 0).ToCharArray
                            ' Rfu is a fifty-character text field that only this layout writes.
                            ' When it is Nothing it becomes fifty spaces, so the record keeps the
                            ' same length either way.
                            If Not Rfu Is Nothing Then
                                .Rfu = VBStrToHPStr(Rfu.PadRight(50), 50).ToCharArray
                            Else
                                .Rfu = VBStrToHPStr(Microsoft.VisualBasic.Space(50), 50).ToCharArray
                            End If

                            ' Builds the record from the filled sHPInt, whose own AsString sets
                            ' the final field order and length for this layout.
                            OutString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same report as the QDBI branch. The text names the class and structure
                        ' but not the layout, so the stack trace is what shows which branch
                        ' failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString())
                        ' As in the QDBI branch, the original exception is kept only as text.
                        ' Callers see an ApplicationException whatever the underlying error was.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                        'end catch
                    End Try
                    'end try
            End Select
            'end select

            Return OutString
        End Function 'AsString

    End Structure


#End Region


End Class
