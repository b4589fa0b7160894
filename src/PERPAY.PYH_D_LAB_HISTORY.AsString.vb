' Builds a fixed-width text record from the PYH_D_LAB_HISTORY members in one of two layouts,
' chosen by the format argument. Each member is passed through a converter from the imported
' module, cast to a Char array and stored into the matching field of a layout structure, sQDBIInt
' or sHPInt. That structure's own AsString then produces the returned text. The two layouts carry
' different sets of members and use different widths and numeric and date converters. Any failure
' while filling a layout is shown in a message box and then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure PYH_D_LAB_HISTORY
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Satisfies IMasterfileRetriever.AsString by filling one of the two layout structures,
        ''' sQDBIInt or sHPInt, and returning that structure's AsString. The chosen structure is
        ''' assigned in full before its AsString is called, so the fields it holds are only read
        ''' after every assignment in the branch has run. An exception thrown part way through
        ''' leaves that structure with a mix of new and earlier values.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is compared after trimming and upper-casing, so " qdbi " selects the
            ' first layout. Every other value, including an empty string, falls through to the
            ' second layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' With binds every ".Field" assignment below to the structure field
                        ' sQDBIInt, and the Return inside the block reads that same field.
                        With sQDBIInt
                            ' For each string member, Nothing becomes a run of spaces of the slot
                            ' width; any other value is right-padded to that width. For example,
                            ' "AB" in a 6-wide slot becomes "AB" followed by four spaces. PadRight
                            ' never shortens a value, so an over-long value reaches the converter
                            ' at its full length.
                            If DlhDiSsn Is Nothing Then
                                ' Only this slot in the first layout goes through InflateString
                                ' with "0" as an extra argument, at width 3. The second layout
                                ' stores DlhDiSsn at width 2 through VBStrToHPStr instead.
                                .DlhDiSsn = CType(InflateString(Space(3), 3, "0"), Char())
                            Else
                                .DlhDiSsn = CType(InflateString(DlhDiSsn.PadRight(3), 3, "0"), Char())
                            End If
                            ' Numeric members are passed straight to the converter, with no
                            ' Nothing check, together with a width; DlhSsn uses 9 in both layouts.
                            .DlhSsn = CType(VarToHPUnsignedNum(DlhSsn, 9), Char())
                            If DlhYearNo Is Nothing Then
                                ' In this layout the year is 4 wide and goes through
                                ' VBStrToQDBIYear with a "XXXX" argument. The second layout stores
                                ' DlhYearNo as a plain 2-wide string.
                                .DlhYearNo = CType(VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            Else
                                .DlhYearNo = CType(VBStrToQDBIYear(DlhYearNo.PadRight(4), "XXXX"), Char())
                            End If
                            If DlhWrNoKey Is Nothing Then
                                .DlhWrNoKey = CType(VBStrToHPStr(Space(8), 8), Char())
                            Else
                                .DlhWrNoKey = CType(VBStrToHPStr(DlhWrNoKey.PadRight(8), 8), Char())
                            End If
                            If DlhAcctclass Is Nothing Then
                                ' DlhAcctclass is 50 wide here, compared with 40 in the second
                                ' layout.
                                .DlhAcctclass = CType(VBStrToHPStr(Space(50), 50), Char())
                            Else
                                .DlhAcctclass = CType(VBStrToHPStr(DlhAcctclass.PadRight(50), 50), Char())
                            End If
                            If DlhPlSeqNo Is Nothing Then
                                .DlhPlSeqNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhPlSeqNo = CType(VBStrToHPStr(DlhPlSeqNo.PadRight(2), 2), Char())
                            End If
                            If DlhAcSeqNo Is Nothing Then
                                .DlhAcSeqNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhAcSeqNo = CType(VBStrToHPStr(DlhAcSeqNo.PadRight(2), 2), Char())
                            End If
                            If DlhAuditId Is Nothing Then
                                ' DlhAuditId is 8 wide here, compared with 4 in the second layout.
                                .DlhAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            Else
                                .DlhAuditId = CType(VBStrToHPStr(DlhAuditId.PadRight(8), 8), Char())
                            End If
                            ' In this layout the dates DlhAuditDate, DlhDatePaid and DlhDatePerEnd
                            ' go through VBDateToHPUnsignedNum. The second layout uses
                            ' VBDateToCOMP for the same members.
                            .DlhAuditDate = CType(VBDateToHPUnsignedNum(DlhAuditDate), Char())
                            .DlhAuditTime = CType(VarToHPUnsignedNum(DlhAuditTime, 8), Char())
                            If DlhRetSystem Is Nothing Then
                                .DlhRetSystem = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhRetSystem = CType(VBStrToHPStr(DlhRetSystem.PadRight(2), 2), Char())
                            End If
                            If DlhPcNo Is Nothing Then
                                .DlhPcNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhPcNo = CType(VBStrToHPStr(DlhPcNo.PadRight(2), 2), Char())
                            End If
                            If DlhBankTrType Is Nothing Then
                                .DlhBankTrType = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhBankTrType = CType(VBStrToHPStr(DlhBankTrType.PadRight(2), 2), Char())
                            End If
                            .DlhDatePaid = CType(VBDateToHPUnsignedNum(DlhDatePaid), Char())
                            .DlhDatePerEnd = CType(VBDateToHPUnsignedNum(DlhDatePerEnd), Char())
                            If DlhPayName Is Nothing Then
                                .DlhPayName = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhPayName = CType(VBStrToHPStr(DlhPayName.PadRight(6), 6), Char())
                            End If
                            If DlhPosition Is Nothing Then
                                .DlhPosition = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhPosition = CType(VBStrToHPStr(DlhPosition.PadRight(6), 6), Char())
                            End If
                            ' In this layout signed amounts go through VarToQDBISignedNum. Each
                            ' member keeps the same pair of size arguments in both layouts, for
                            ' example (5, 2) for DlhRate and DlhUnits.
                            .DlhRate = CType(VarToQDBISignedNum(DlhRate, 5, 2), Char())
                            .DlhUnits = CType(VarToQDBISignedNum(DlhUnits, 5, 2), Char())
                            If DlhRateType Is Nothing Then
                                .DlhRateType = CType(VBStrToHPStr(Space(1), 1), Char())
                            Else
                                .DlhRateType = CType(VBStrToHPStr(DlhRateType.PadRight(1), 1), Char())
                            End If
                            If DlhUnitType Is Nothing Then
                                .DlhUnitType = CType(VBStrToHPStr(Space(1), 1), Char())
                            Else
                                .DlhUnitType = CType(VBStrToHPStr(DlhUnitType.PadRight(1), 1), Char())
                            End If
                            If DlhPayType Is Nothing Then
                                .DlhPayType = CType(VBStrToHPStr(Space(4), 4), Char())
                            Else
                                .DlhPayType = CType(VBStrToHPStr(DlhPayType.PadRight(4), 4), Char())
                            End If
                            If DlhStaDedProfile Is Nothing Then
                                .DlhStaDedProfile = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhStaDedProfile = CType(VBStrToHPStr(DlhStaDedProfile.PadRight(6), 6), Char())
                            End If
                            If DlhPaySchedule Is Nothing Then
                                .DlhPaySchedule = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhPaySchedule = CType(VBStrToHPStr(DlhPaySchedule.PadRight(6), 6), Char())
                            End If
                            ' DlhRetBase is the only amount here that takes (9, 2).
                            .DlhRetBase = CType(VarToQDBISignedNum(DlhRetBase, 9, 2), Char())
                            If DlhRetCodes Is Nothing Then
                                .DlhRetCodes = CType(VBStrToHPStr(Space(8), 8), Char())
                            Else
                                .DlhRetCodes = CType(VBStrToHPStr(DlhRetCodes.PadRight(8), 8), Char())
                            End If
                            ' DlhRetAdj takes (1, 6) and DlhFte takes (3, 4). These are the only
                            ' amounts whose second size argument is larger than 2.
                            .DlhRetAdj = CType(VarToQDBISignedNum(DlhRetAdj, 1, 6), Char())
                            .DlhAdjGross = CType(VarToQDBISignedNum(DlhAdjGross, 5, 2), Char())
                            .DlhFte = CType(VarToQDBISignedNum(DlhFte, 3, 4), Char())
                            If DlhGrossType Is Nothing Then
                                .DlhGrossType = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhGrossType = CType(VBStrToHPStr(DlhGrossType.PadRight(2), 2), Char())
                            End If
                            ' Reached only after every field in this layout has been assigned. The
                            ' first layout has no DlhSsn0, DlhDiNo, DlhYrNo, DlhDist, DlhYear,
                            ' DlhWrNo or DlhRfu46 slot, so those members never affect its output.
                            Return sQDBIInt.AsString
                        End With
                    Catch x As Exception
                        ' MsgBox waits for the user to dismiss the dialog before the exception
                        ' below is thrown. Code running without a user interface will therefore
                        ' stall or fail at this call before the caller sees the error.
                        MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(PYH_D_LAB_HISTORY).Name & ".  message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text, with no inner exception, so callers can catch it only as
                        ' ApplicationException.
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(PYH_D_LAB_HISTORY).Name & ".  message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    End Try
                ' The second layout is longer in member count: it adds DlhSsn0, DlhDiNo, DlhYrNo,
                ' DlhDist, DlhYear, DlhWrNo and DlhRfu46 to the members of the first.
                Case Else
                    Try
                        ' With binds every ".Field" assignment below to the structure field
                        ' sHPInt. This structure is separate from sQDBIInt, so filling one layout
                        ' leaves the other as it was.
                        With sHPInt
                            If DlhDiSsn Is Nothing Then
                                .DlhDiSsn = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhDiSsn = CType(VBStrToHPStr(DlhDiSsn.PadRight(2), 2), Char())
                            End If
                            ' DlhSsn0 is a one-wide numeric slot that comes just before the 9-wide
                            ' DlhSsn. Only this layout has it.
                            .DlhSsn0 = CType(VarToHPUnsignedNum(DlhSsn0, 1), Char())
                            .DlhSsn = CType(VarToHPUnsignedNum(DlhSsn, 9), Char())
                            If DlhYearNo Is Nothing Then
                                .DlhYearNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhYearNo = CType(VBStrToHPStr(DlhYearNo.PadRight(2), 2), Char())
                            End If
                            ' DlhDiNo, DlhYrNo, DlhDist and DlhYear are 2-wide string slots found
                            ' only in this layout.
                            If DlhDiNo Is Nothing Then
                                .DlhDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhDiNo = CType(VBStrToHPStr(DlhDiNo.PadRight(2), 2), Char())
                            End If
                            If DlhYrNo Is Nothing Then
                                .DlhYrNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhYrNo = CType(VBStrToHPStr(DlhYrNo.PadRight(2), 2), Char())
                            End If
                            If DlhWrNoKey Is Nothing Then
                                .DlhWrNoKey = CType(VBStrToHPStr(Space(8), 8), Char())
                            Else
                                .DlhWrNoKey = CType(VBStrToHPStr(DlhWrNoKey.PadRight(8), 8), Char())
                            End If
                            If DlhDist Is Nothing Then
                                .DlhDist = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhDist = CType(VBStrToHPStr(DlhDist.PadRight(2), 2), Char())
                            End If
                            If DlhYear Is Nothing Then
                                .DlhYear = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhYear = CType(VBStrToHPStr(DlhYear.PadRight(2), 2), Char())
                            End If
                            If DlhAcctclass Is Nothing Then
                                .DlhAcctclass = CType(VBStrToHPStr(Space(40), 40), Char())
                            Else
                                .DlhAcctclass = CType(VBStrToHPStr(DlhAcctclass.PadRight(40), 40), Char())
                            End If
                            ' DlhWrNo is stored alongside DlhWrNoKey, each 8 wide. The first
                            ' layout keeps only DlhWrNoKey.
                            If DlhWrNo Is Nothing Then
                                .DlhWrNo = CType(VBStrToHPStr(Space(8), 8), Char())
                            Else
                                .DlhWrNo = CType(VBStrToHPStr(DlhWrNo.PadRight(8), 8), Char())
                            End If
                            If DlhPlSeqNo Is Nothing Then
                                .DlhPlSeqNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhPlSeqNo = CType(VBStrToHPStr(DlhPlSeqNo.PadRight(2), 2), Char())
                            End If
                            If DlhAcSeqNo Is Nothing Then
                                .DlhAcSeqNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhAcSeqNo = CType(VBStrToHPStr(DlhAcSeqNo.PadRight(2), 2), Char())
                            End If
                            If DlhAuditId Is Nothing Then
                                .DlhAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            Else
                                .DlhAuditId = CType(VBStrToHPStr(DlhAuditId.PadRight(4), 4), Char())
                            End If
                            ' In this layout dates go through VBDateToCOMP, and DlhAuditTime goes
                            ' through VarToCOMP with width 8. The first layout passes DlhAuditTime
                            ' to VarToHPUnsignedNum with the same width.
                            .DlhAuditDate = CType(VBDateToCOMP(DlhAuditDate), Char())
                            .DlhAuditTime = CType(VarToCOMP(DlhAuditTime, 8), Char())
                            If DlhRetSystem Is Nothing Then
                                .DlhRetSystem = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhRetSystem = CType(VBStrToHPStr(DlhRetSystem.PadRight(2), 2), Char())
                            End If
                            If DlhPcNo Is Nothing Then
                                .DlhPcNo = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhPcNo = CType(VBStrToHPStr(DlhPcNo.PadRight(2), 2), Char())
                            End If
                            If DlhBankTrType Is Nothing Then
                                .DlhBankTrType = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhBankTrType = CType(VBStrToHPStr(DlhBankTrType.PadRight(2), 2), Char())
                            End If
                            .DlhDatePaid = CType(VBDateToCOMP(DlhDatePaid), Char())
                            .DlhDatePerEnd = CType(VBDateToCOMP(DlhDatePerEnd), Char())
                            If DlhPayName Is Nothing Then
                                .DlhPayName = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhPayName = CType(VBStrToHPStr(DlhPayName.PadRight(6), 6), Char())
                            End If
                            If DlhPosition Is Nothing Then
                                .DlhPosition = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhPosition = CType(VBStrToHPStr(DlhPosition.PadRight(6), 6), Char())
                            End If
                            ' In this layout signed amounts go through VarToCOMP3 with the same
                            ' size pairs the first layout passes to VarToQDBISignedNum. A change
                            ' to one layout's sizes does not carry over to the other.
                            .DlhRate = CType(VarToCOMP3(DlhRate, 5, 2), Char())
                            .DlhUnits = CType(VarToCOMP3(DlhUnits, 5, 2), Char())
                            If DlhRateType Is Nothing Then
                                .DlhRateType = CType(VBStrToHPStr(Space(1), 1), Char())
                            Else
                                .DlhRateType = CType(VBStrToHPStr(DlhRateType.PadRight(1), 1), Char())
                            End If
                            If DlhUnitType Is Nothing Then
                                .DlhUnitType = CType(VBStrToHPStr(Space(1), 1), Char())
                            Else
                                .DlhUnitType = CType(VBStrToHPStr(DlhUnitType.PadRight(1), 1), Char())
                            End If
                            If DlhPayType Is Nothing Then
                                .DlhPayType = CType(VBStrToHPStr(Space(4), 4), Char())
                            Else
                                .DlhPayType = CType(VBStrToHPStr(DlhPayType.PadRight(4), 4), Char())
                            End If
                            If DlhStaDedProfile Is Nothing Then
                                .DlhStaDedProfile = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhStaDedProfile = CType(VBStrToHPStr(DlhStaDedProfile.PadRight(6), 6), Char())
                            End If
                            If DlhPaySchedule Is Nothing Then
                                .DlhPaySchedule = CType(VBStrToHPStr(Space(6), 6), Char())
                            Else
                                .DlhPaySchedule = CType(VBStrToHPStr(DlhPaySchedule.PadRight(6), 6), Char())
                            End If
                            .DlhRetBase = CType(VarToCOMP3(DlhRetBase, 9, 2), Char())
                            If DlhRetCodes Is Nothing Then
                                .DlhRetCodes = CType(VBStrToHPStr(Space(8), 8), Char())
                            Else
                                .DlhRetCodes = CType(VBStrToHPStr(DlhRetCodes.PadRight(8), 8), Char())
                            End If
                            ' This is the same (1, 6) for DlhRetAdj and (3, 4) for DlhFte as in
                            ' the first layout.
                            .DlhRetAdj = CType(VarToCOMP3(DlhRetAdj, 1, 6), Char())
                            .DlhAdjGross = CType(VarToCOMP3(DlhAdjGross, 5, 2), Char())
                            .DlhFte = CType(VarToCOMP3(DlhFte, 3, 4), Char())
                            If DlhGrossType Is Nothing Then
                                .DlhGrossType = CType(VBStrToHPStr(Space(2), 2), Char())
                            Else
                                .DlhGrossType = CType(VBStrToHPStr(DlhGrossType.PadRight(2), 2), Char())
                            End If
                            ' DlhRfu46 is the final and widest slot at 44 characters, and only
                            ' this layout has it. A Nothing value fills the slot with 44 spaces.
                            If DlhRfu46 Is Nothing Then
                                .DlhRfu46 = CType(VBStrToHPStr(Space(44), 44), Char())
                            Else
                                .DlhRfu46 = CType(VBStrToHPStr(DlhRfu46.PadRight(44), 44), Char())
                            End If
                            ' Reached only after all of this layout's fields have been assigned,
                            ' including DlhRfu46.
                            Return sHPInt.AsString
                        End With
                    Catch x As Exception
                        ' This error handling is identical to the first layout's: a blocking
                        ' dialog first, then an ApplicationException holding the original message
                        ' and stack trace as text.
                        MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(PYH_D_LAB_HISTORY).Name & ".  message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(PYH_D_LAB_HISTORY).Name & ".  message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure

End Class
