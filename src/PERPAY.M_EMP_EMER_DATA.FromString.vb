' Decodes a fixed-layout record string into an M_EMP_EMER_DATA value and exposes that decoding,
' along with AsString encoding, through the IMasterfileRetriever interface. FromString picks one
' of two raw layouts by the format name, fills the matching raw structure (sQDBIInt or sHPInt)
' from the string, then converts each raw field into a typed member of a new value. StringToObject
' and ObjectToString are thin adapters that route interface calls to FromString and AsString. The
' two layouts differ: only the QDBI layout carries the two extra emergency contacts, and only the
' other layout carries Ssn0 and Rfu.
Option Explicit On
Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSHPStructures


Partial Public Class PERPAY
    Partial Structure M_EMP_EMER_DATA
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns a new value and leaves this instance's typed members alone, but it does
        ''' overwrite sQDBIInt or sHPInt, which live outside the method, so the last raw record
        ''' parsed stays visible on this instance afterwards. Any exception from parsing or
        ''' conversion is reported and rethrown as an ApplicationException, so callers never receive
        ''' a partly filled value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_EMP_EMER_DATA
            Try
                ' The indexed writes below into MedicalCodes, HandicapCodes, ImmunizeCodes and
                ' ImmuDates rely on this constructor having allocated those arrays. Members that a
                ' branch does not assign keep whatever value the constructor gave them.
                Dim ldata As New M_EMP_EMER_DATA(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " selects
                ' the QDBI layout. Every other name, including an empty one, falls to Case Else
                ' and is read as the other layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The raw structure's own FromString slices the string into its fields.
                        ' Its result is assigned back, so the With block below reads the freshly
                        ' parsed copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' DiSsn is the only field in this branch that goes through
                            ' DeflateString with these arguments. The other branch reads the same
                            ' field with plain HPStrToVBStr, so the two layouts can produce
                            ' different DiSsn text.
                            ldata.DiSsn = DeflateString(.DiSsn, 2, "0", True)
                            ' Numeric fields in this layout are unsigned numbers converted with
                            ' HPUnsignedNumToVar, each passing 0 as the second argument.
                            ldata.Ssn = HPUnsignedNumToVar(.Ssn, 0)
                            ldata.PhysName = HPStrToVBStr(.PhysName)
                            ldata.PhysAreaCode = HPUnsignedNumToVar(.PhysAreaCode, 0)
                            ldata.PhysPhoneNo = HPUnsignedNumToVar(.PhysPhoneNo, 0)
                            ldata.PhysPhoneExt = HPStrToVBStr(.PhysPhoneExt)
                            ldata.EmerPerson = HPStrToVBStr(.EmerPerson)
                            ldata.EmerAreaCode = HPUnsignedNumToVar(.EmerAreaCode, 0)
                            ldata.EmerPhoneNo = HPUnsignedNumToVar(.EmerPhoneNo, 0)
                            ldata.EmerPhoneExt = HPStrToVBStr(.EmerPhoneExt)
                            ldata.EmerRelation = HPStrToVBStr(.EmerRelation)
                            ldata.SpouseName = HPStrToVBStr(.SpouseName)
                            ' Dates in the QDBI layout go through HPUnsignedNumToVBDate. The other
                            ' branch decodes the same dates with COMPToVBDate, so a date's raw
                            ' encoding depends on the chosen layout.
                            ldata.LastPhysicalDate = HPUnsignedNumToVBDate(.LastPhysicalDate)
                            ldata.PreferredHospital = HPStrToVBStr(.PreferredHospital)
                            ldata.Medication = HPStrToVBStr(.Medication)
                            ldata.InsurCarrier = HPStrToVBStr(.InsurCarrier)
                            ldata.InsurAccnt = HPStrToVBStr(.InsurAccnt)

                            ' Raw fields numbered from 1 map to array slots numbered from 0. For
                            ' example, MedicalCodes_12 lands in MedicalCodes(11), so the twelve
                            ' raw fields fill indexes 0 through 11.
                            ldata.MedicalCodes(0) = HPStrToVBStr(.MedicalCodes_1)
                            ldata.MedicalCodes(1) = HPStrToVBStr(.MedicalCodes_2)
                            ldata.MedicalCodes(2) = HPStrToVBStr(.MedicalCodes_3)
                            ldata.MedicalCodes(3) = HPStrToVBStr(.MedicalCodes_4)
                            ldata.MedicalCodes(4) = HPStrToVBStr(.MedicalCodes_5)
                            ldata.MedicalCodes(5) = HPStrToVBStr(.MedicalCodes_6)
                            ldata.MedicalCodes(6) = HPStrToVBStr(.MedicalCodes_7)
                            ldata.MedicalCodes(7) = HPStrToVBStr(.MedicalCodes_8)
                            ldata.MedicalCodes(8) = HPStrToVBStr(.MedicalCodes_9)
                            ldata.MedicalCodes(9) = HPStrToVBStr(.MedicalCodes_10)
                            ldata.MedicalCodes(10) = HPStrToVBStr(.MedicalCodes_11)
                            ldata.MedicalCodes(11) = HPStrToVBStr(.MedicalCodes_12)

                            ' Handicap codes have six slots, unlike the twelve used for medical
                            ' and immunization codes. The raw fields _1 to _6 fill indexes 0 to 5.
                            ldata.HandicapCodes(0) = HPStrToVBStr(.HandicapCodes_1)
                            ldata.HandicapCodes(1) = HPStrToVBStr(.HandicapCodes_2)
                            ldata.HandicapCodes(2) = HPStrToVBStr(.HandicapCodes_3)
                            ldata.HandicapCodes(3) = HPStrToVBStr(.HandicapCodes_4)
                            ldata.HandicapCodes(4) = HPStrToVBStr(.HandicapCodes_5)
                            ldata.HandicapCodes(5) = HPStrToVBStr(.HandicapCodes_6)

                            ldata.ImmunizeCodes(0) = HPStrToVBStr(.ImmunizeCodes_1)
                            ldata.ImmunizeCodes(1) = HPStrToVBStr(.ImmunizeCodes_2)
                            ldata.ImmunizeCodes(2) = HPStrToVBStr(.ImmunizeCodes_3)
                            ldata.ImmunizeCodes(3) = HPStrToVBStr(.ImmunizeCodes_4)
                            ldata.ImmunizeCodes(4) = HPStrToVBStr(.ImmunizeCodes_5)
                            ldata.ImmunizeCodes(5) = HPStrToVBStr(.ImmunizeCodes_6)
                            ldata.ImmunizeCodes(6) = HPStrToVBStr(.ImmunizeCodes_7)
                            ldata.ImmunizeCodes(7) = HPStrToVBStr(.ImmunizeCodes_8)
                            ldata.ImmunizeCodes(8) = HPStrToVBStr(.ImmunizeCodes_9)
                            ldata.ImmunizeCodes(9) = HPStrToVBStr(.ImmunizeCodes_10)
                            ldata.ImmunizeCodes(10) = HPStrToVBStr(.ImmunizeCodes_11)
                            ldata.ImmunizeCodes(11) = HPStrToVBStr(.ImmunizeCodes_12)

                            ' Each ImmuDates slot is filled from the raw field with the same
                            ' number, so ImmuDates(i) is paired with ImmunizeCodes(i) in this
                            ' layout.
                            ldata.ImmuDates(0) = HPUnsignedNumToVBDate(.ImmuDates_1)
                            ldata.ImmuDates(1) = HPUnsignedNumToVBDate(.ImmuDates_2)
                            ldata.ImmuDates(2) = HPUnsignedNumToVBDate(.ImmuDates_3)
                            ldata.ImmuDates(3) = HPUnsignedNumToVBDate(.ImmuDates_4)
                            ldata.ImmuDates(4) = HPUnsignedNumToVBDate(.ImmuDates_5)
                            ldata.ImmuDates(5) = HPUnsignedNumToVBDate(.ImmuDates_6)
                            ldata.ImmuDates(6) = HPUnsignedNumToVBDate(.ImmuDates_7)
                            ldata.ImmuDates(7) = HPUnsignedNumToVBDate(.ImmuDates_8)
                            ldata.ImmuDates(8) = HPUnsignedNumToVBDate(.ImmuDates_9)
                            ldata.ImmuDates(9) = HPUnsignedNumToVBDate(.ImmuDates_10)
                            ldata.ImmuDates(10) = HPUnsignedNumToVBDate(.ImmuDates_11)
                            ldata.ImmuDates(11) = HPUnsignedNumToVBDate(.ImmuDates_12)

                            ldata.AuditId = HPStrToVBStr(.AuditId)
                            ldata.AuditDate = HPUnsignedNumToVBDate(.AuditDate)
                            ' In this branch AuditTime is an unsigned number. The other branch
                            ' decodes it with COMPToVar instead.
                            ldata.AuditTime = HPUnsignedNumToVar(.AuditTime, 0)
                            ' The second and third emergency contacts, suffixed 1 and 2, exist
                            ' only in the QDBI layout. Records read through Case Else leave these
                            ' members at their constructor values.
                            ldata.EmerPerson1 = HPStrToVBStr(.EmerPerson1)
                            ldata.EmerAreaCode1 = HPUnsignedNumToVar(.EmerAreaCode1, 0)
                            ldata.EmerPhoneNo1 = HPUnsignedNumToVar(.EmerPhoneNo1, 0)
                            ldata.EmerPhoneExt1 = HPStrToVBStr(.EmerPhoneExt1)
                            ldata.EmerRelation1 = HPStrToVBStr(.EmerRelation1)
                            ldata.EmerPerson2 = HPStrToVBStr(.EmerPerson2)
                            ldata.EmerAreaCode2 = HPUnsignedNumToVar(.EmerAreaCode2, 0)
                            ldata.EmerPhoneNo2 = HPUnsignedNumToVar(.EmerPhoneNo2, 0)
                            ldata.EmerPhoneExt2 = HPStrToVBStr(.EmerPhoneExt2)
                            ldata.EmerRelation2 = HPStrToVBStr(.EmerRelation2)
                        End With

                    Case Else
                        ' Case Else handles every non-QDBI format name and parses into sHPInt.
                        ' That raw structure also carries Ssn0 and Rfu, which the QDBI branch
                        ' never sets.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            ldata.DiSsn = HPStrToVBStr(.DiSsn)
                            ' Ssn0 is filled only here, alongside Ssn. Both are unsigned numbers
                            ' converted with HPUnsignedNumToVar.
                            ldata.Ssn0 = HPUnsignedNumToVar(.Ssn0, 0)
                            ldata.Ssn = HPUnsignedNumToVar(.Ssn, 0)
                            ldata.PhysName = HPStrToVBStr(.PhysName)
                            ldata.PhysAreaCode = HPUnsignedNumToVar(.PhysAreaCode, 0)
                            ldata.PhysPhoneNo = HPUnsignedNumToVar(.PhysPhoneNo, 0)
                            ldata.PhysPhoneExt = HPStrToVBStr(.PhysPhoneExt)
                            ldata.EmerPerson = HPStrToVBStr(.EmerPerson)
                            ldata.EmerAreaCode = HPUnsignedNumToVar(.EmerAreaCode, 0)
                            ldata.EmerPhoneNo = HPUnsignedNumToVar(.EmerPhoneNo, 0)
                            ldata.EmerPhoneExt = HPStrToVBStr(.EmerPhoneExt)
                            ldata.EmerRelation = HPStrToVBStr(.EmerRelation)
                            ldata.SpouseName = HPStrToVBStr(.SpouseName)
                            ' In this layout dates are COMP-encoded and go through COMPToVBDate,
                            ' rather than the unsigned-number conversion used for QDBI.
                            ldata.LastPhysicalDate = COMPToVBDate(.LastPhysicalDate)
                            ldata.PreferredHospital = HPStrToVBStr(.PreferredHospital)
                            ldata.Medication = HPStrToVBStr(.Medication)
                            ldata.InsurCarrier = HPStrToVBStr(.InsurCarrier)
                            ldata.InsurAccnt = HPStrToVBStr(.InsurAccnt)

                            ldata.MedicalCodes(0) = HPStrToVBStr(.MedicalCodes_1)
                            ldata.MedicalCodes(1) = HPStrToVBStr(.MedicalCodes_2)
                            ldata.MedicalCodes(2) = HPStrToVBStr(.MedicalCodes_3)
                            ldata.MedicalCodes(3) = HPStrToVBStr(.MedicalCodes_4)
                            ldata.MedicalCodes(4) = HPStrToVBStr(.MedicalCodes_5)
                            ldata.MedicalCodes(5) = HPStrToVBStr(.MedicalCodes_6)
                            ldata.MedicalCodes(6) = HPStrToVBStr(.MedicalCodes_7)
                            ldata.MedicalCodes(7) = HPStrToVBStr(.MedicalCodes_8)
                            ldata.MedicalCodes(8) = HPStrToVBStr(.MedicalCodes_9)
                            ldata.MedicalCodes(9) = HPStrToVBStr(.MedicalCodes_10)
                            ldata.MedicalCodes(10) = HPStrToVBStr(.MedicalCodes_11)
                            ldata.MedicalCodes(11) = HPStrToVBStr(.MedicalCodes_12)

                            ldata.HandicapCodes(0) = HPStrToVBStr(.HandicapCodes_1)
                            ldata.HandicapCodes(1) = HPStrToVBStr(.HandicapCodes_2)
                            ldata.HandicapCodes(2) = HPStrToVBStr(.HandicapCodes_3)
                            ldata.HandicapCodes(3) = HPStrToVBStr(.HandicapCodes_4)
                            ldata.HandicapCodes(4) = HPStrToVBStr(.HandicapCodes_5)
                            ldata.HandicapCodes(5) = HPStrToVBStr(.HandicapCodes_6)

                            ldata.ImmunizeCodes(0) = HPStrToVBStr(.ImmunizeCodes_1)
                            ldata.ImmunizeCodes(1) = HPStrToVBStr(.ImmunizeCodes_2)
                            ldata.ImmunizeCodes(2) = HPStrToVBStr(.ImmunizeCodes_3)
                            ldata.ImmunizeCodes(3) = HPStrToVBStr(.ImmunizeCodes_4)
                            ldata.ImmunizeCodes(4) = HPStrToVBStr(.ImmunizeCodes_5)
                            ldata.ImmunizeCodes(5) = HPStrToVBStr(.ImmunizeCodes_6)
                            ldata.ImmunizeCodes(6) = HPStrToVBStr(.ImmunizeCodes_7)
                            ldata.ImmunizeCodes(7) = HPStrToVBStr(.ImmunizeCodes_8)
                            ldata.ImmunizeCodes(8) = HPStrToVBStr(.ImmunizeCodes_9)
                            ldata.ImmunizeCodes(9) = HPStrToVBStr(.ImmunizeCodes_10)
                            ldata.ImmunizeCodes(10) = HPStrToVBStr(.ImmunizeCodes_11)
                            ldata.ImmunizeCodes(11) = HPStrToVBStr(.ImmunizeCodes_12)

                            ' ImmuDates follow the same 1-to-0 index shift as in the QDBI branch.
                            ' Only the conversion differs: COMPToVBDate here instead of
                            ' HPUnsignedNumToVBDate.
                            ldata.ImmuDates(0) = COMPToVBDate(.ImmuDates_1)
                            ldata.ImmuDates(1) = COMPToVBDate(.ImmuDates_2)
                            ldata.ImmuDates(2) = COMPToVBDate(.ImmuDates_3)
                            ldata.ImmuDates(3) = COMPToVBDate(.ImmuDates_4)
                            ldata.ImmuDates(4) = COMPToVBDate(.ImmuDates_5)
                            ldata.ImmuDates(5) = COMPToVBDate(.ImmuDates_6)
                            ldata.ImmuDates(6) = COMPToVBDate(.ImmuDates_7)
                            ldata.ImmuDates(7) = COMPToVBDate(.ImmuDates_8)
                            ldata.ImmuDates(8) = COMPToVBDate(.ImmuDates_9)
                            ldata.ImmuDates(9) = COMPToVBDate(.ImmuDates_10)
                            ldata.ImmuDates(10) = COMPToVBDate(.ImmuDates_11)
                            ldata.ImmuDates(11) = COMPToVBDate(.ImmuDates_12)

                            ldata.AuditId = HPStrToVBStr(.AuditId)
                            ldata.AuditDate = COMPToVBDate(.AuditDate)
                            ' AuditTime is COMP-encoded in this layout, so it goes through
                            ' COMPToVar with 0 as the second argument.
                            ldata.AuditTime = COMPToVar(.AuditTime, 0)
                            ' Rfu is copied only for this layout and has no counterpart in the
                            ' QDBI branch.
                            ldata.Rfu = HPStrToVBStr(.Rfu)
                        End With
                End Select
                ' The result is assigned to the function name. A structure value is returned, so
                ' the caller receives its own copy of the decoded record.
                FromString = ldata
            Catch e As Exception
                ' A modal message box shows the error text and stack trace before the rethrow.
                ' Execution pauses here until the box is dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' The new exception's text embeds the original message and stack trace. Callers
                ' therefore see both, whichever exception type was first raised.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The text always comes from this instance's own AsString
        ''' for the given format, so callers must invoke it on the value they want encoded.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString with the same format name. The structure returned is boxed as
        ''' IMasterfileRetriever, and any parse failure surfaces as the ApplicationException thrown
        ''' there.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
