' Builds a fixed-width record string from the M_PACKAGE_CODE fields, in one of two layouts picked
' by the caller's format argument. "QDBI" fills the sQDBIInt structure, and any other value fills
' sHPInt. Each text field is padded to its slot width, with Nothing replaced by spaces, then
' passed through a conversion helper and cast to a Char array. Once every slot is set, the filled
' structure's own AsString produces the returned record. Any failure shows a message box and then
' throws an ApplicationException, so a caller never gets a partial record.
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class BENMGT
    Partial Structure M_PACKAGE_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so code that holds only the interface can get
        ''' this record's text in either layout. The two branches set the same slots, except
        ''' BpkDist, the audit fields and BpkRfu, which differ in width, encoder or presence.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Both branches assign this before leaving their Try block, and any exception is
            ' rethrown, so the Return below always sees a value.
            Dim lsRecord As String

            ' The format name is trimmed and upper-cased before it is compared. For example, "
            ' qdbi " becomes "QDBI" and takes the first branch, while "hp" or an empty string
            ' falls through to Case Else.
            Select Case Trim(UCase(DataFormatString))
                ' QDBI layout. Its slot widths match the other layout, except BpkDist (3 instead
                ' of 2) and BpkAuditId (8 instead of 4). It uses different numeric encoders for
                ' the audit date and time, and it has no BpkRfu slot.
                Case "QDBI"
                    Try
                        ' Every slot of sQDBIInt that its AsString reads must be assigned before
                        ' the call on the last line of this block.
                        With sQDBIInt
                            ' BpkDist alone goes through InflateString with width 3 and a "0"
                            ' argument instead of VBStrToHPStr. A Nothing value becomes three
                            ' spaces and is then passed through the same call.
                            If Not BpkDist Is Nothing Then .BpkDist = CType(InflateString(BpkDist.PadRight(3), 3, "0", False), Char()) Else .BpkDist = CType(InflateString(Space(3), 3, "0", False), Char())
                            ' Each text slot follows this pattern: Nothing becomes Space(n), and
                            ' anything else is PadRight(n) so it is at least n characters long.
                            ' PadRight never shortens, so a value longer than n reaches
                            ' VBStrToHPStr at full length along with the width n. For example, "A"
                            ' becomes "A " for this 2-character slot.
                            If Not BpkPackage Is Nothing Then .BpkPackage = CType(VBStrToHPStr(BpkPackage.PadRight(2), 2), Char()) Else .BpkPackage = CType(VBStrToHPStr(Space(2), 2), Char())
                            ' The name slot is 30 wide. "DENTAL PLAN" (11 characters) gains 19
                            ' trailing spaces before conversion.
                            If Not BpkName Is Nothing Then .BpkName = CType(VBStrToHPStr(BpkName.PadRight(30), 30), Char()) Else .BpkName = CType(VBStrToHPStr(Space(30), 30), Char())
                            If Not BpkNameAbbr Is Nothing Then .BpkNameAbbr = CType(VBStrToHPStr(BpkNameAbbr.PadRight(8), 8), Char()) Else .BpkNameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                            ' Default level is a 4-character slot. The one-character flags that
                            ' follow (FTE lock, EMPX rule, Section 125, primary, COBRA, salary
                            ' lock) all use width 1.
                            If Not BpkDftLevel Is Nothing Then .BpkDftLevel = CType(VBStrToHPStr(BpkDftLevel.PadRight(4), 4), Char()) Else .BpkDftLevel = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkDftFteCalc Is Nothing Then .BpkDftFteCalc = CType(VBStrToHPStr(BpkDftFteCalc.PadRight(2), 2), Char()) Else .BpkDftFteCalc = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftFteLock Is Nothing Then .BpkDftFteLock = CType(VBStrToHPStr(BpkDftFteLock.PadRight(1), 1), Char()) Else .BpkDftFteLock = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftEmpxRule Is Nothing Then .BpkDftEmpxRule = CType(VBStrToHPStr(BpkDftEmpxRule.PadRight(1), 1), Char()) Else .BpkDftEmpxRule = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftSection125 Is Nothing Then .BpkDftSection125 = CType(VBStrToHPStr(BpkDftSection125.PadRight(1), 1), Char()) Else .BpkDftSection125 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftPrimary Is Nothing Then .BpkDftPrimary = CType(VBStrToHPStr(BpkDftPrimary.PadRight(1), 1), Char()) Else .BpkDftPrimary = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftCobra Is Nothing Then .BpkDftCobra = CType(VBStrToHPStr(BpkDftCobra.PadRight(1), 1), Char()) Else .BpkDftCobra = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' The two user-field defaults each occupy 2 characters, the same in
                            ' both layouts.
                            If Not BpkDftUserFieldM Is Nothing Then .BpkDftUserFieldM = CType(VBStrToHPStr(BpkDftUserFieldM.PadRight(2), 2), Char()) Else .BpkDftUserFieldM = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftUserFieldD Is Nothing Then .BpkDftUserFieldD = CType(VBStrToHPStr(BpkDftUserFieldD.PadRight(2), 2), Char()) Else .BpkDftUserFieldD = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftSalCalc Is Nothing Then .BpkDftSalCalc = CType(VBStrToHPStr(BpkDftSalCalc.PadRight(2), 2), Char()) Else .BpkDftSalCalc = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftSalLock Is Nothing Then .BpkDftSalLock = CType(VBStrToHPStr(BpkDftSalLock.PadRight(1), 1), Char()) Else .BpkDftSalLock = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' BpkDftRfu has a 32-character slot here and in the other layout.
                            If Not BpkDftRfu Is Nothing Then .BpkDftRfu = CType(VBStrToHPStr(BpkDftRfu.PadRight(32), 32), Char()) Else .BpkDftRfu = CType(VBStrToHPStr(Space(32), 32), Char())
                            ' The twenty plan slots map the zero-based array BpkPlan(0) to
                            ' BpkPlan(19) onto the one-based fields BpkPlan_1 to BpkPlan_20. Each
                            ' element is null-checked on its own. BpkPlan itself must exist and
                            ' hold at least 20 entries, or the indexing throws and the Catch below
                            ' reports it.
                            If Not BpkPlan(0) Is Nothing Then .BpkPlan_1 = CType(VBStrToHPStr(BpkPlan(0).PadRight(4), 4), Char()) Else .BpkPlan_1 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(1) Is Nothing Then .BpkPlan_2 = CType(VBStrToHPStr(BpkPlan(1).PadRight(4), 4), Char()) Else .BpkPlan_2 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(2) Is Nothing Then .BpkPlan_3 = CType(VBStrToHPStr(BpkPlan(2).PadRight(4), 4), Char()) Else .BpkPlan_3 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(3) Is Nothing Then .BpkPlan_4 = CType(VBStrToHPStr(BpkPlan(3).PadRight(4), 4), Char()) Else .BpkPlan_4 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(4) Is Nothing Then .BpkPlan_5 = CType(VBStrToHPStr(BpkPlan(4).PadRight(4), 4), Char()) Else .BpkPlan_5 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(5) Is Nothing Then .BpkPlan_6 = CType(VBStrToHPStr(BpkPlan(5).PadRight(4), 4), Char()) Else .BpkPlan_6 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(6) Is Nothing Then .BpkPlan_7 = CType(VBStrToHPStr(BpkPlan(6).PadRight(4), 4), Char()) Else .BpkPlan_7 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(7) Is Nothing Then .BpkPlan_8 = CType(VBStrToHPStr(BpkPlan(7).PadRight(4), 4), Char()) Else .BpkPlan_8 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(8) Is Nothing Then .BpkPlan_9 = CType(VBStrToHPStr(BpkPlan(8).PadRight(4), 4), Char()) Else .BpkPlan_9 = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' A null entry in the middle of the list, such as BpkPlan(9), only
                            ' blanks slot 10. The later slots are still filled from their own
                            ' entries.
                            If Not BpkPlan(9) Is Nothing Then .BpkPlan_10 = CType(VBStrToHPStr(BpkPlan(9).PadRight(4), 4), Char()) Else .BpkPlan_10 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(10) Is Nothing Then .BpkPlan_11 = CType(VBStrToHPStr(BpkPlan(10).PadRight(4), 4), Char()) Else .BpkPlan_11 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(11) Is Nothing Then .BpkPlan_12 = CType(VBStrToHPStr(BpkPlan(11).PadRight(4), 4), Char()) Else .BpkPlan_12 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(12) Is Nothing Then .BpkPlan_13 = CType(VBStrToHPStr(BpkPlan(12).PadRight(4), 4), Char()) Else .BpkPlan_13 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(13) Is Nothing Then .BpkPlan_14 = CType(VBStrToHPStr(BpkPlan(13).PadRight(4), 4), Char()) Else .BpkPlan_14 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(14) Is Nothing Then .BpkPlan_15 = CType(VBStrToHPStr(BpkPlan(14).PadRight(4), 4), Char()) Else .BpkPlan_15 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(15) Is Nothing Then .BpkPlan_16 = CType(VBStrToHPStr(BpkPlan(15).PadRight(4), 4), Char()) Else .BpkPlan_16 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(16) Is Nothing Then .BpkPlan_17 = CType(VBStrToHPStr(BpkPlan(16).PadRight(4), 4), Char()) Else .BpkPlan_17 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(17) Is Nothing Then .BpkPlan_18 = CType(VBStrToHPStr(BpkPlan(17).PadRight(4), 4), Char()) Else .BpkPlan_18 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(18) Is Nothing Then .BpkPlan_19 = CType(VBStrToHPStr(BpkPlan(18).PadRight(4), 4), Char()) Else .BpkPlan_19 = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' The last plan slot, BpkPlan_20, reads array index 19.
                            If Not BpkPlan(19) Is Nothing Then .BpkPlan_20 = CType(VBStrToHPStr(BpkPlan(19).PadRight(4), 4), Char()) Else .BpkPlan_20 = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' The audit date is a date value, so it has no null check. It is
                            ' encoded by VBDateToHPUnsignedNum rather than by the VBDateToCOMP
                            ' used in the other layout.
                            .BpkAuditDate = CType(VBDateToHPUnsignedNum(BpkAuditDate), Char())
                            ' The audit time goes through VarToHPUnsignedNum with arguments 8 and
                            ' 0, where the other layout uses VarToCOMP with 6 and 0.
                            .BpkAuditTime = CType(VarToHPUnsignedNum(BpkAuditTime, 8, 0), Char())
                            ' The audit ID slot is 8 characters here and only 4 in the other
                            ' layout.
                            If Not BpkAuditId Is Nothing Then .BpkAuditId = CType(VBStrToHPStr(BpkAuditId.PadRight(8), 8), Char()) Else .BpkAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            ' The record is whatever sQDBIInt.AsString returns after all slots
                            ' above are filled. BpkRfu is not written in this layout.
                            lsRecord = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox stops the current thread until the user closes the dialog. Only
                        ' then is the error rethrown. The new ApplicationException carries the
                        ' original message and stack trace as text, not as an inner exception.
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Rethrowing stops the Return from running after a failed conversion, so
                        ' callers never receive an unset or partly built record.
                        Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format other than "QDBI", including an empty string, uses this layout.
                Case Else
                    Try
                        ' sHPInt is filled field by field in the same order as the other branch.
                        ' Its AsString on the last line of the block yields the record.
                        With sHPInt
                            ' Here BpkDist is a 2-character slot converted by VBStrToHPStr. A
                            ' Nothing value gives two spaces.
                            If Not BpkDist Is Nothing Then .BpkDist = CType(VBStrToHPStr(BpkDist.PadRight(2), 2), Char()) Else .BpkDist = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkPackage Is Nothing Then .BpkPackage = CType(VBStrToHPStr(BpkPackage.PadRight(2), 2), Char()) Else .BpkPackage = CType(VBStrToHPStr(Space(2), 2), Char())
                            ' The name is padded to 30 characters and the abbreviation below to 8,
                            ' the same widths as the QDBI layout.
                            If Not BpkName Is Nothing Then .BpkName = CType(VBStrToHPStr(BpkName.PadRight(30), 30), Char()) Else .BpkName = CType(VBStrToHPStr(Space(30), 30), Char())
                            If Not BpkNameAbbr Is Nothing Then .BpkNameAbbr = CType(VBStrToHPStr(BpkNameAbbr.PadRight(8), 8), Char()) Else .BpkNameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                            ' The defaults from level through salary lock keep the same widths as
                            ' the QDBI branch: 4, 2, 1, 1, 1, 1, 1, 2, 2, 2, 1.
                            If Not BpkDftLevel Is Nothing Then .BpkDftLevel = CType(VBStrToHPStr(BpkDftLevel.PadRight(4), 4), Char()) Else .BpkDftLevel = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkDftFteCalc Is Nothing Then .BpkDftFteCalc = CType(VBStrToHPStr(BpkDftFteCalc.PadRight(2), 2), Char()) Else .BpkDftFteCalc = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftFteLock Is Nothing Then .BpkDftFteLock = CType(VBStrToHPStr(BpkDftFteLock.PadRight(1), 1), Char()) Else .BpkDftFteLock = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftEmpxRule Is Nothing Then .BpkDftEmpxRule = CType(VBStrToHPStr(BpkDftEmpxRule.PadRight(1), 1), Char()) Else .BpkDftEmpxRule = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftSection125 Is Nothing Then .BpkDftSection125 = CType(VBStrToHPStr(BpkDftSection125.PadRight(1), 1), Char()) Else .BpkDftSection125 = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftPrimary Is Nothing Then .BpkDftPrimary = CType(VBStrToHPStr(BpkDftPrimary.PadRight(1), 1), Char()) Else .BpkDftPrimary = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftCobra Is Nothing Then .BpkDftCobra = CType(VBStrToHPStr(BpkDftCobra.PadRight(1), 1), Char()) Else .BpkDftCobra = CType(VBStrToHPStr(Space(1), 1), Char())
                            If Not BpkDftUserFieldM Is Nothing Then .BpkDftUserFieldM = CType(VBStrToHPStr(BpkDftUserFieldM.PadRight(2), 2), Char()) Else .BpkDftUserFieldM = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftUserFieldD Is Nothing Then .BpkDftUserFieldD = CType(VBStrToHPStr(BpkDftUserFieldD.PadRight(2), 2), Char()) Else .BpkDftUserFieldD = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftSalCalc Is Nothing Then .BpkDftSalCalc = CType(VBStrToHPStr(BpkDftSalCalc.PadRight(2), 2), Char()) Else .BpkDftSalCalc = CType(VBStrToHPStr(Space(2), 2), Char())
                            If Not BpkDftSalLock Is Nothing Then .BpkDftSalLock = CType(VBStrToHPStr(BpkDftSalLock.PadRight(1), 1), Char()) Else .BpkDftSalLock = CType(VBStrToHPStr(Space(1), 1), Char())
                            ' BpkDftRfu keeps its 32-character width in this layout.
                            If Not BpkDftRfu Is Nothing Then .BpkDftRfu = CType(VBStrToHPStr(BpkDftRfu.PadRight(32), 32), Char()) Else .BpkDftRfu = CType(VBStrToHPStr(Space(32), 32), Char())
                            ' The plan list uses the same mapping as the QDBI branch, array index
                            ' i to slot i+1, with the same need for at least 20 array entries.
                            If Not BpkPlan(0) Is Nothing Then .BpkPlan_1 = CType(VBStrToHPStr(BpkPlan(0).PadRight(4), 4), Char()) Else .BpkPlan_1 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(1) Is Nothing Then .BpkPlan_2 = CType(VBStrToHPStr(BpkPlan(1).PadRight(4), 4), Char()) Else .BpkPlan_2 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(2) Is Nothing Then .BpkPlan_3 = CType(VBStrToHPStr(BpkPlan(2).PadRight(4), 4), Char()) Else .BpkPlan_3 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(3) Is Nothing Then .BpkPlan_4 = CType(VBStrToHPStr(BpkPlan(3).PadRight(4), 4), Char()) Else .BpkPlan_4 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(4) Is Nothing Then .BpkPlan_5 = CType(VBStrToHPStr(BpkPlan(4).PadRight(4), 4), Char()) Else .BpkPlan_5 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(5) Is Nothing Then .BpkPlan_6 = CType(VBStrToHPStr(BpkPlan(5).PadRight(4), 4), Char()) Else .BpkPlan_6 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(6) Is Nothing Then .BpkPlan_7 = CType(VBStrToHPStr(BpkPlan(6).PadRight(4), 4), Char()) Else .BpkPlan_7 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(7) Is Nothing Then .BpkPlan_8 = CType(VBStrToHPStr(BpkPlan(7).PadRight(4), 4), Char()) Else .BpkPlan_8 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(8) Is Nothing Then .BpkPlan_9 = CType(VBStrToHPStr(BpkPlan(8).PadRight(4), 4), Char()) Else .BpkPlan_9 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(9) Is Nothing Then .BpkPlan_10 = CType(VBStrToHPStr(BpkPlan(9).PadRight(4), 4), Char()) Else .BpkPlan_10 = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' Index 10 fills BpkPlan_11. The offset by one holds for every plan
                            ' line.
                            If Not BpkPlan(10) Is Nothing Then .BpkPlan_11 = CType(VBStrToHPStr(BpkPlan(10).PadRight(4), 4), Char()) Else .BpkPlan_11 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(11) Is Nothing Then .BpkPlan_12 = CType(VBStrToHPStr(BpkPlan(11).PadRight(4), 4), Char()) Else .BpkPlan_12 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(12) Is Nothing Then .BpkPlan_13 = CType(VBStrToHPStr(BpkPlan(12).PadRight(4), 4), Char()) Else .BpkPlan_13 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(13) Is Nothing Then .BpkPlan_14 = CType(VBStrToHPStr(BpkPlan(13).PadRight(4), 4), Char()) Else .BpkPlan_14 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(14) Is Nothing Then .BpkPlan_15 = CType(VBStrToHPStr(BpkPlan(14).PadRight(4), 4), Char()) Else .BpkPlan_15 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(15) Is Nothing Then .BpkPlan_16 = CType(VBStrToHPStr(BpkPlan(15).PadRight(4), 4), Char()) Else .BpkPlan_16 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(16) Is Nothing Then .BpkPlan_17 = CType(VBStrToHPStr(BpkPlan(16).PadRight(4), 4), Char()) Else .BpkPlan_17 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(17) Is Nothing Then .BpkPlan_18 = CType(VBStrToHPStr(BpkPlan(17).PadRight(4), 4), Char()) Else .BpkPlan_18 = CType(VBStrToHPStr(Space(4), 4), Char())
                            If Not BpkPlan(18) Is Nothing Then .BpkPlan_19 = CType(VBStrToHPStr(BpkPlan(18).PadRight(4), 4), Char()) Else .BpkPlan_19 = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' Index 19 fills BpkPlan_20, the last plan slot.
                            If Not BpkPlan(19) Is Nothing Then .BpkPlan_20 = CType(VBStrToHPStr(BpkPlan(19).PadRight(4), 4), Char()) Else .BpkPlan_20 = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' This layout encodes the audit date with VBDateToCOMP instead of the
                            ' unsigned-number encoder.
                            .BpkAuditDate = CType(VBDateToCOMP(BpkAuditDate), Char())
                            ' The audit time uses VarToCOMP with arguments 6 and 0, in place of 8
                            ' and 0 in the QDBI branch.
                            .BpkAuditTime = CType(VarToCOMP(BpkAuditTime, 6, 0), Char())
                            ' The audit ID is padded to only 4 characters here. With a longer ID,
                            ' PadRight leaves it unchanged, and the full value goes to
                            ' VBStrToHPStr with width 4.
                            If Not BpkAuditId Is Nothing Then .BpkAuditId = CType(VBStrToHPStr(BpkAuditId.PadRight(4), 4), Char()) Else .BpkAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            ' BpkRfu, a 50-character slot, exists only in this layout. A Nothing
                            ' value becomes 50 spaces.
                            If Not BpkRfu Is Nothing Then .BpkRfu = CType(VBStrToHPStr(BpkRfu.PadRight(50), 50), Char()) Else .BpkRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                            ' This record comes from sHPInt.AsString once every slot, including
                            ' BpkRfu, has been assigned.
                            lsRecord = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This handler works the same way as the QDBI branch: it blocks on a
                        ' dialog, then rethrows the message and stack trace text as an
                        ' ApplicationException.
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' Reached only when the chosen branch finished without an exception, so lsRecord holds
            ' that layout's record.
            Return lsRecord
        End Function

    End Structure

End Class
