' Rebuilds a D_EMP_ABT_LEAVE record from a fixed-layout text record and exposes that conversion
' through the IMasterfileRetriever interface. FromString picks one of two raw layouts by format
' name and lets that layout's own FromString split the text into per-field character arrays. It
' then decodes each array with a QSSHPNET helper into the structure's typed members, including
' four groups of ten indexed values. StringToObject forwards to FromString and ObjectToString
' forwards to AsString, so both directions must agree on format names and layouts. Parsing stores
' the split layout in sQDBIInt or sHPInt, which keep it after the call returns.
Option Explicit On
Option Strict On
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
#Region "D_EMP_ABT_LEAVE"
    Partial Public Structure D_EMP_ABT_LEAVE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new record rather than filling Me; Me only changes through the sQDBIInt or
        ''' sHPInt member it uses for splitting. Only the exact name QDBI, after trimming and
        ''' upper-casing, takes the first branch; every other name takes the second.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_ABT_LEAVE
            ' Any failure while splitting, decoding or converting a field ends up in the single
            ' handler below, so one bad field fails the whole record.
            Try
                ' The returned record starts from this constructor, so a member neither branch
                ' assigns keeps whatever value the constructor gives it.
                Dim rtn As New D_EMP_ABT_LEAVE(Nothing)
                ' Case and surrounding spaces are ignored here. For example, " qdbi " becomes
                ' "QDBI" and selects the first branch, while "HP" or an empty string falls through
                ' to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    ' In this branch, numbers and dates are read with the HP and QDBI decoders
                    ' rather than the COMP decoders used in the other branch. The same member can
                    ' therefore have a different raw encoding in each format.
                    Case "QDBI"
                        ' The layout's FromString splits the raw text into per-field character
                        ' arrays. Its result is stored back into the sQDBIInt member, and every
                        ' read below comes from that stored copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With rtn
                            ' Each layout member is a character array and is wrapped in a New
                            ' String before decoding. Here the identifier text is passed through
                            ' DeflateString with the arguments 2, "0" and True, not through plain
                            ' HPStrToVBStr as in the other branch.
                            .EalDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EalDiSsn), 2, "0", True)
                            ' Under Option Strict On, the CType calls are required because these
                            ' helpers are not assigned to the fields without an explicit
                            ' conversion. A value that cannot convert to Integer throws and is
                            ' reported by the Catch block.
                            .EalSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EalSsn), 0), Integer)
                            .EalLg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalLg))
                            .EalDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.EalDiSsn), 2, "0", True)
                            .EalLgNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalLg))
                            .EalLgCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalLgCode))
                            ' Dates in this layout go through HPUnsignedNumToVBDate. The other
                            ' branch uses COMPToVBDate for the same members, so a date field added
                            ' later needs the decoder that matches each layout.
                            .EalLgStartDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalLgStartDate))
                            .EalLgEndDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalLgEndDate))
                            .EalBaseDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalBaseDate))
                            ' Every signed numeric field in this branch is decoded with the same
                            ' second argument, 2, and then converted to Double. Keep that argument
                            ' consistent with the layout when adding or changing a numeric field.
                            .EalPayRate = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalPayRate), 2), Double)
                            ' The layout numbers its repeated fields from 1, but the record's
                            ' arrays are indexed from 0. For example, EalBalance_3 lands in
                            ' EalBalance(2). The arrays must already hold at least ten elements
                            ' after construction, or these assignments throw.
                            .EalBalance(0) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_1), 2), Double)
                            .EalBalance(1) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_2), 2), Double)
                            .EalBalance(2) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_3), 2), Double)
                            .EalBalance(3) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_4), 2), Double)
                            .EalBalance(4) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_5), 2), Double)
                            .EalBalance(5) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_6), 2), Double)
                            .EalBalance(6) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_7), 2), Double)
                            .EalBalance(7) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_8), 2), Double)
                            .EalBalance(8) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_9), 2), Double)
                            .EalBalance(9) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalBalance_10), 2), Double)
                            ' The ten probation flags follow the same 1-to-0 index shift as the
                            ' balances. Flags are plain text, so they use HPStrToVBStr in both
                            ' branches.
                            .EalProbFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_1))
                            .EalProbFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_2))
                            .EalProbFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_3))
                            .EalProbFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_4))
                            .EalProbFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_5))
                            .EalProbFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_6))
                            .EalProbFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_7))
                            .EalProbFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_8))
                            .EalProbFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_9))
                            .EalProbFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalProbFlag_10))
                            .EalProbEndDate(0) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_1))
                            .EalProbEndDate(1) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_2))
                            .EalProbEndDate(2) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_3))
                            .EalProbEndDate(3) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_4))
                            .EalProbEndDate(4) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_5))
                            .EalProbEndDate(5) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_6))
                            .EalProbEndDate(6) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_7))
                            .EalProbEndDate(7) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_8))
                            .EalProbEndDate(8) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_9))
                            .EalProbEndDate(9) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalProbEndDate_10))
                            ' EalHrsOrDys is a single text field between the probation groups and
                            ' the override groups. Its position here has no effect on decoding,
                            ' because each value comes from its own named layout member.
                            .EalHrsOrDys = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalHrsOrDys))
                            .EalOverrideFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_1))
                            .EalOverrideFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_2))
                            .EalOverrideFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_3))
                            .EalOverrideFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_4))
                            .EalOverrideFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_5))
                            .EalOverrideFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_6))
                            .EalOverrideFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_7))
                            .EalOverrideFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_8))
                            .EalOverrideFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_9))
                            .EalOverrideFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalOverrideFlag_10))
                            ' The override rates use the same signed decoder and argument as the
                            ' balances, again shifting EalOverrideRate_n into slot n-1.
                            .EalOverrideRate(0) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_1), 2), Double)
                            .EalOverrideRate(1) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_2), 2), Double)
                            .EalOverrideRate(2) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_3), 2), Double)
                            .EalOverrideRate(3) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_4), 2), Double)
                            .EalOverrideRate(4) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_5), 2), Double)
                            .EalOverrideRate(5) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_6), 2), Double)
                            .EalOverrideRate(6) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_7), 2), Double)
                            .EalOverrideRate(7) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_8), 2), Double)
                            .EalOverrideRate(8) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_9), 2), Double)
                            .EalOverrideRate(9) = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalOverrideRate_10), 2), Double)
                            ' The hours, days and months values are stored as Doubles with the
                            ' same decoder argument as the rates, so fractional values survive the
                            ' conversion.
                            .EalHoursPerDay = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalHoursPerDay), 2), Double)
                            .EalDaysPerYear = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalDaysPerYear), 2), Double)
                            .EalMonthsPerYear = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalMonthsPerYear), 2), Double)
                            .EalDateLastRolled = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalDateLastRolled))
                            .EalDateLastChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalDateLastChanged))
                            ' The audit fields are decoded in three ways: the identifier as text,
                            ' the date through the date decoder, and the time as an Integer.
                            .EalAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EalAuditId))
                            .EalAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EalAuditDate))
                            ' The time is decoded with a second argument of 0 and then narrowed to
                            ' Integer. A value too large for Integer raises an overflow, which the
                            ' Catch block reports.
                            .EalAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EalAuditTime), 0), Integer)
                            .EalDockRate = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalDockRate), 2), Double)
                            .EalAltDockRate = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EalAltDockRate), 2), Double)
                        End With
                    ' Any format name other than QDBI lands here, including an empty or misspelled
                    ' one. A typo in the format string therefore silently selects this layout.
                    Case Else  'If QSSHP Mode
                        ' Works like the QDBI split above but with the sHPInt layout. The parsed
                        ' layout remains in sHPInt after the call.
                        sHPInt = sHPInt.FromString(str)
                        With rtn
                            ' This branch reads EalSsn0 and separate EalDiNo and EalLgNo members
                            ' from its layout, so its field set is not identical to the QDBI
                            ' layout's.
                            .EalDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalDiSsn))
                            ' COMPToVar and HPUnsignedNumToVar results still need CType to Integer
                            ' here. COMP3ToVar results below are assigned directly, so under
                            ' Option Strict they must already be assignable to the Double members.
                            .EalSsn0 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EalSsn0), 0), Integer)
                            .EalSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EalSsn), 0), Integer)
                            .EalLg = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalLg))
                            .EalDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalDiNo))
                            .EalLgNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalLgNo))
                            .EalLgCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalLgCode))
                            ' Dates in this layout are decoded with COMPToVBDate, matching the
                            ' other date members of this branch down to EalAuditDate.
                            .EalLgStartDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EalLgStartDate))
                            .EalLgEndDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EalLgEndDate))
                            .EalBaseDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EalBaseDate))
                            ' Every packed numeric field in this branch is decoded with the same
                            ' pair of arguments, 5 and 2. A field with a different raw width or
                            ' scale would need its own arguments here.
                            .EalPayRate = QSSHPNET.COMP3ToVar(New String(sHPInt.EalPayRate), 5, 2)
                            ' The same one-based field names map to zero-based slots as in the
                            ' QDBI branch. For example, EalBalance_10 fills EalBalance(9), the
                            ' last of the ten slots.
                            .EalBalance(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_1), 5, 2)
                            .EalBalance(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_2), 5, 2)
                            .EalBalance(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_3), 5, 2)
                            .EalBalance(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_4), 5, 2)
                            .EalBalance(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_5), 5, 2)
                            .EalBalance(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_6), 5, 2)
                            .EalBalance(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_7), 5, 2)
                            .EalBalance(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_8), 5, 2)
                            .EalBalance(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_9), 5, 2)
                            .EalBalance(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalBalance_10), 5, 2)
                            .EalProbFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_1))
                            .EalProbFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_2))
                            .EalProbFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_3))
                            .EalProbFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_4))
                            .EalProbFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_5))
                            .EalProbFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_6))
                            .EalProbFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_7))
                            .EalProbFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_8))
                            .EalProbFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_9))
                            .EalProbFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalProbFlag_10))
                            .EalProbEndDate(0) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_1))
                            .EalProbEndDate(1) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_2))
                            .EalProbEndDate(2) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_3))
                            .EalProbEndDate(3) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_4))
                            .EalProbEndDate(4) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_5))
                            .EalProbEndDate(5) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_6))
                            .EalProbEndDate(6) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_7))
                            .EalProbEndDate(7) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_8))
                            .EalProbEndDate(8) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_9))
                            .EalProbEndDate(9) = QSSHPNET.COMPToVBDate(New String(sHPInt.EalProbEndDate_10))
                            .EalHrsOrDys = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalHrsOrDys))
                            .EalOverrideFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_1))
                            .EalOverrideFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_2))
                            .EalOverrideFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_3))
                            .EalOverrideFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_4))
                            .EalOverrideFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_5))
                            .EalOverrideFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_6))
                            .EalOverrideFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_7))
                            .EalOverrideFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_8))
                            .EalOverrideFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_9))
                            .EalOverrideFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalOverrideFlag_10))
                            .EalOverrideRate(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_1), 5, 2)
                            .EalOverrideRate(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_2), 5, 2)
                            .EalOverrideRate(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_3), 5, 2)
                            .EalOverrideRate(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_4), 5, 2)
                            .EalOverrideRate(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_5), 5, 2)
                            .EalOverrideRate(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_6), 5, 2)
                            .EalOverrideRate(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_7), 5, 2)
                            .EalOverrideRate(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_8), 5, 2)
                            .EalOverrideRate(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_9), 5, 2)
                            .EalOverrideRate(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.EalOverrideRate_10), 5, 2)
                            .EalHoursPerDay = QSSHPNET.COMP3ToVar(New String(sHPInt.EalHoursPerDay), 5, 2)
                            .EalDaysPerYear = QSSHPNET.COMP3ToVar(New String(sHPInt.EalDaysPerYear), 5, 2)
                            .EalMonthsPerYear = QSSHPNET.COMP3ToVar(New String(sHPInt.EalMonthsPerYear), 5, 2)
                            .EalDateLastRolled = QSSHPNET.COMPToVBDate(New String(sHPInt.EalDateLastRolled))
                            .EalDateLastChanged = QSSHPNET.COMPToVBDate(New String(sHPInt.EalDateLastChanged))
                            .EalAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.EalAuditId))
                            .EalAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EalAuditDate))
                            ' The audit time is the only COMPToVar call, and it uses 0 as its
                            ' second argument, like the QDBI branch's time decoding. The result is
                            ' then narrowed to Integer.
                            .EalAuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.EalAuditTime), 0), Integer)
                            .EalDockRate = QSSHPNET.COMP3ToVar(New String(sHPInt.EalDockRate), 5, 2)
                            .EalAltDockRate = QSSHPNET.COMP3ToVar(New String(sHPInt.EalAltDockRate), 5, 2)
                        End With
                End Select
                ' The record is returned by value, so callers get their own copy of the decoded
                ' structure.
                Return rtn
            Catch e As Exception
                ' In an interactive session, MsgBox blocks until the message is dismissed. The
                ' rethrow below therefore happens only after the user closes the dialog.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' Callers receive an ApplicationException whose message embeds the original
                ' message and stack trace as text. The original exception object is not attached
                ' as InnerException.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Encodes the instance this is called on through AsString. The obj argument is not read,
        ''' so callers must call it on the record they want encoded.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses into a new record and returns it through the interface. Converting the structure
        ''' to the interface type boxes a copy, so changes made through the returned reference do
        ''' not reach any other copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
#End Region
End Class
