' Builds a GLDSYS.DISTRICT value from one text record. The DataFormatString argument selects which
' of two source layouts the text is in. FromString first has a layout member, sQDBIInt or sHPInt,
' split the raw string into fields through that member's own FromString. It then converts each raw
' field with a QSSHPNET helper, stores the result in a fresh DISTRICT and returns it. Both
' branches write the same target members in the same order, so callers get one record shape
' whichever layout the text came from. Any failure during parsing or conversion is shown in a
' message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

#Region "Partial Class GLDSYS - Structures for the records"

#Region "Record DISTRICT - GL District Names."
    Partial Public Structure DISTRICT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Instance function that returns a new DISTRICT instead of filling the receiver. Apart
        ''' from sQDBIInt or sHPInt, no member of Me is assigned here, so callers must use the
        ''' return value. The declaration has no Implements clause, so it is not bound to an
        ''' IMasterfileRetriever member. str is the whole record text and DataFormatString picks its
        ''' layout. Only a value that becomes "QDBI" after trimming and uppercasing is recognised;
        ''' every other value selects the second layout.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As DISTRICT
            ' The Try covers the layout parse as well as every conversion. A malformed str, a raw
            ' value a converter rejects, or an undersized array therefore all end in the same
            ' Catch. No partially filled DISTRICT leaves the method, because Return is reached
            ' only after the last assignment of the chosen branch.
            Try
                ' temp starts from the one-argument DISTRICT constructor, called with Nothing. The
                ' branches below write indexes 0 through 15 of twelve array members, from
                ' MappingBeg to AcFieldBalsheet. This constructor must therefore leave each of
                ' those arrays allocated with at least 16 elements. If one is missing or shorter,
                ' the first such write throws and control goes to the Catch.
                Dim temp As DISTRICT = New DISTRICT(Nothing)
                ' Normalising with UCase and Trim makes the test tolerant of letter case and
                ' surrounding spaces: " qdbi " becomes "QDBI" and takes the first branch. "QDB I"
                ' or "QDBI2" do not match and fall silently to Case Else. A typo in the format
                ' name therefore picks the other layout rather than raising an error.
                Select Case Trim(UCase(DataFormatString))
                    ' First layout. Its raw fields come from sQDBIInt, and a few members need
                    ' converters that differ from the other branch, as noted below. The set and
                    ' order of target members written is the same in both branches.
                    Case "QDBI"
                        ' The raw record is split by the FromString of the layout member sQDBIInt,
                        ' and the result is stored back into that member rather than a local.
                        ' Every read in the rest of this branch takes its value from that member,
                        ' so it must not change between this parse and the last read. After the
                        ' method returns, the member still holds the fields of the most recent
                        ' record parsed in this layout.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout No is not copied as plain text. It goes through
                        ' DeflateString with the arguments 2 and "0", while the Case Else branch
                        ' only applies HPStrToVBStr to it. Any code that compares No values from
                        ' both layouts relies on these two helpers yielding the same form.
                        temp.No = QSSHPNET.DeflateString(sQDBIInt.No, 2, "0")
                        ' The year number has its own converter in this layout, QDBIYearToVBStr,
                        ' which also receives "XX" as a second argument. In Case Else, YrNo is a
                        ' plain HPStrToVBStr copy.
                        temp.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        ' From Name onward, each text member is converted with HPStrToVBStr, the
                        ' same helper the other layout uses for it. These members therefore differ
                        ' between branches only in which raw record they are read from.
                        temp.Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        ' Status1, Status2 and Status3 are three separate members rather than an
                        ' array, so each is assigned by name and not by index.
                        temp.Status1 = QSSHPNET.HPStrToVBStr(sQDBIInt.Status1)
                        temp.Status2 = QSSHPNET.HPStrToVBStr(sQDBIInt.Status2)
                        temp.Status3 = QSSHPNET.HPStrToVBStr(sQDBIInt.Status3)
                        ' CollapseLevel and NoCollapseOption are stored as converted text. Nothing
                        ' here checks one against the other or limits their values.
                        temp.CollapseLevel = QSSHPNET.HPStrToVBStr(sQDBIInt.CollapseLevel)
                        temp.NoCollapseOption = QSSHPNET.HPStrToVBStr(sQDBIInt.NoCollapseOption)
                        ' GlDiNo gets the same DeflateString call with 2 and "0" as No above, so
                        ' both keys are formed the same way within this layout. Keep the two calls
                        ' in step if either one changes.
                        temp.GlDiNo = QSSHPNET.DeflateString(sQDBIInt.GlDiNo, 2, "0")
                        ' ActbalFlag and OveridePwd are passed through HPStrToVBStr only; this
                        ' method neither validates nor interprets either value.
                        temp.ActbalFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.ActbalFlag)
                        temp.OveridePwd = QSSHPNET.HPStrToVBStr(sQDBIInt.OveridePwd)
                        ' The raw record holds sixteen separately named fields per repeating
                        ' group, numbered from 1, while the DISTRICT arrays are zero-based. The
                        ' raw field with suffix _n lands at index n - 1, so MappingBeg_1 goes to
                        ' MappingBeg(0) and MappingBeg_16 to MappingBeg(15). The same mapping
                        ' holds for every repeating group below, in both branches.
                        temp.MappingBeg(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_1)
                        temp.MappingBeg(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_2)
                        temp.MappingBeg(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_3)
                        temp.MappingBeg(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_4)
                        temp.MappingBeg(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_5)
                        temp.MappingBeg(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_6)
                        temp.MappingBeg(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_7)
                        temp.MappingBeg(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_8)
                        temp.MappingBeg(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_9)
                        temp.MappingBeg(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_10)
                        temp.MappingBeg(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_11)
                        temp.MappingBeg(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_12)
                        temp.MappingBeg(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_13)
                        temp.MappingBeg(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_14)
                        temp.MappingBeg(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_15)
                        temp.MappingBeg(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingBeg_16)
                        ' MappingLen is filled through the text converter HPStrToVBStr, as
                        ' MappingBeg is. It does not use the numeric converter applied later to
                        ' AcFieldStart and AcFieldLen, so each MappingLen element receives the
                        ' string result whatever the array's element type.
                        temp.MappingLen(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_1)
                        temp.MappingLen(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_2)
                        temp.MappingLen(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_3)
                        temp.MappingLen(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_4)
                        temp.MappingLen(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_5)
                        temp.MappingLen(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_6)
                        temp.MappingLen(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_7)
                        temp.MappingLen(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_8)
                        temp.MappingLen(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_9)
                        temp.MappingLen(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_10)
                        temp.MappingLen(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_11)
                        temp.MappingLen(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_12)
                        temp.MappingLen(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_13)
                        temp.MappingLen(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_14)
                        temp.MappingLen(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_15)
                        temp.MappingLen(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.MappingLen_16)
                        ' AcctTitle, AcctPreset and AcctPresetReq are single text fields and use
                        ' the same HPStrToVBStr conversion as the earlier text members.
                        temp.AcctTitle = QSSHPNET.HPStrToVBStr(sQDBIInt.AcctTitle)
                        temp.AcctPreset = QSSHPNET.HPStrToVBStr(sQDBIInt.AcctPreset)
                        temp.AcctPresetReq = QSSHPNET.HPStrToVBStr(sQDBIInt.AcctPresetReq)
                        ' From FundLoc through AcNoFields the values are numeric. In this layout
                        ' they go through HPUnsignedNumToVar with 0 as the second argument, while
                        ' Case Else reads the same members through COMPToVar, also with 0. Each
                        ' helper receives the raw field exactly as its own layout parser left it,
                        ' so the helper stays paired with the layout.
                        temp.FundLoc = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.FundLoc, 0)
                        temp.SubfundLoc = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SubfundLoc, 0)
                        temp.Resource = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Resource, 0)
                        temp.ProjectYear = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ProjectYear, 0)
                        temp.Program = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Program, 0)
                        temp.Subprogram = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subprogram, 0)
                        temp.Function1 = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Function1, 0)
                        temp.ObjectLoc = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ObjectLoc, 0)
                        temp.SubobjectLoc = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SubobjectLoc, 0)
                        temp.School = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.School, 0)
                        temp.LocalLoc = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LocalLoc, 0)
                        temp.UserLoc = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.UserLoc, 0)
                        ' FyNo uses the same numeric helper and second argument as the location
                        ' members before it.
                        temp.FyNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.FyNo, 0)
                        ' AcctclassLen and PseudocodeLen are stored as converted numbers only.
                        ' Nothing here compares them with the per-field lengths held in
                        ' AcFieldLen.
                        temp.AcctclassLen = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcctclassLen, 0)
                        temp.PseudocodeLen = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PseudocodeLen, 0)
                        ' AcNoFields is read here but never used by this method. All sixteen slots
                        ' of every per-field array below are converted and stored whatever its
                        ' value. For example, a record with AcNoFields of 3 still fills indexes 3
                        ' through 15 with whatever the raw fields hold.
                        temp.AcNoFields = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcNoFields, 0)
                        ' AcFieldId is the first per-field group. Each group from here to
                        ' AcFieldBalsheet is written as a block of sixteen, indexes 0 to 15 in
                        ' order. Index i of every group comes from raw fields with suffix i + 1,
                        ' so the groups stay aligned slot by slot.
                        temp.AcFieldId(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_1)
                        temp.AcFieldId(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_2)
                        temp.AcFieldId(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_3)
                        temp.AcFieldId(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_4)
                        temp.AcFieldId(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_5)
                        temp.AcFieldId(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_6)
                        temp.AcFieldId(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_7)
                        temp.AcFieldId(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_8)
                        temp.AcFieldId(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_9)
                        temp.AcFieldId(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_10)
                        temp.AcFieldId(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_11)
                        temp.AcFieldId(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_12)
                        temp.AcFieldId(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_13)
                        temp.AcFieldId(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_14)
                        temp.AcFieldId(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_15)
                        temp.AcFieldId(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldId_16)
                        ' AcFieldDelim values are copied as text with HPStrToVBStr, one slot per
                        ' raw suffix.
                        temp.AcFieldDelim(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_1)
                        temp.AcFieldDelim(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_2)
                        temp.AcFieldDelim(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_3)
                        temp.AcFieldDelim(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_4)
                        temp.AcFieldDelim(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_5)
                        temp.AcFieldDelim(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_6)
                        temp.AcFieldDelim(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_7)
                        temp.AcFieldDelim(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_8)
                        temp.AcFieldDelim(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_9)
                        temp.AcFieldDelim(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_10)
                        temp.AcFieldDelim(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_11)
                        temp.AcFieldDelim(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_12)
                        temp.AcFieldDelim(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_13)
                        temp.AcFieldDelim(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_14)
                        temp.AcFieldDelim(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_15)
                        temp.AcFieldDelim(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldDelim_16)
                        ' AcFieldLink is one of three numeric per-field groups, along with
                        ' AcFieldStart and AcFieldLen. These use HPUnsignedNumToVar with 0 here
                        ' and COMPToVar in Case Else. The remaining per-field groups are text in
                        ' both layouts.
                        temp.AcFieldLink(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_1, 0)
                        temp.AcFieldLink(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_2, 0)
                        temp.AcFieldLink(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_3, 0)
                        temp.AcFieldLink(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_4, 0)
                        temp.AcFieldLink(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_5, 0)
                        temp.AcFieldLink(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_6, 0)
                        temp.AcFieldLink(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_7, 0)
                        temp.AcFieldLink(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_8, 0)
                        temp.AcFieldLink(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_9, 0)
                        temp.AcFieldLink(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_10, 0)
                        temp.AcFieldLink(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_11, 0)
                        temp.AcFieldLink(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_12, 0)
                        temp.AcFieldLink(12) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_13, 0)
                        temp.AcFieldLink(13) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_14, 0)
                        temp.AcFieldLink(14) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_15, 0)
                        temp.AcFieldLink(15) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLink_16, 0)
                        ' AcFieldSig, AcFieldType, AcCountyControl and AcFyControl are text
                        ' groups. They are converted identically in both branches; only the source
                        ' member differs.
                        temp.AcFieldSig(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_1)
                        temp.AcFieldSig(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_2)
                        temp.AcFieldSig(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_3)
                        temp.AcFieldSig(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_4)
                        temp.AcFieldSig(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_5)
                        temp.AcFieldSig(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_6)
                        temp.AcFieldSig(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_7)
                        temp.AcFieldSig(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_8)
                        temp.AcFieldSig(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_9)
                        temp.AcFieldSig(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_10)
                        temp.AcFieldSig(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_11)
                        temp.AcFieldSig(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_12)
                        temp.AcFieldSig(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_13)
                        temp.AcFieldSig(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_14)
                        temp.AcFieldSig(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_15)
                        temp.AcFieldSig(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldSig_16)
                        temp.AcFieldType(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_1)
                        temp.AcFieldType(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_2)
                        temp.AcFieldType(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_3)
                        temp.AcFieldType(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_4)
                        temp.AcFieldType(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_5)
                        temp.AcFieldType(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_6)
                        temp.AcFieldType(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_7)
                        temp.AcFieldType(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_8)
                        temp.AcFieldType(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_9)
                        temp.AcFieldType(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_10)
                        temp.AcFieldType(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_11)
                        temp.AcFieldType(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_12)
                        temp.AcFieldType(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_13)
                        temp.AcFieldType(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_14)
                        temp.AcFieldType(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_15)
                        temp.AcFieldType(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldType_16)
                        ' AcCountyControl is followed by AcFyControl, and both keep the
                        ' sixteen-slot, suffix-minus-one mapping used by the other groups.
                        temp.AcCountyControl(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_1)
                        temp.AcCountyControl(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_2)
                        temp.AcCountyControl(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_3)
                        temp.AcCountyControl(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_4)
                        temp.AcCountyControl(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_5)
                        temp.AcCountyControl(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_6)
                        temp.AcCountyControl(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_7)
                        temp.AcCountyControl(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_8)
                        temp.AcCountyControl(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_9)
                        temp.AcCountyControl(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_10)
                        temp.AcCountyControl(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_11)
                        temp.AcCountyControl(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_12)
                        temp.AcCountyControl(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_13)
                        temp.AcCountyControl(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_14)
                        temp.AcCountyControl(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_15)
                        temp.AcCountyControl(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcCountyControl_16)
                        temp.AcFyControl(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_1)
                        temp.AcFyControl(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_2)
                        temp.AcFyControl(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_3)
                        temp.AcFyControl(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_4)
                        temp.AcFyControl(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_5)
                        temp.AcFyControl(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_6)
                        temp.AcFyControl(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_7)
                        temp.AcFyControl(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_8)
                        temp.AcFyControl(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_9)
                        temp.AcFyControl(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_10)
                        temp.AcFyControl(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_11)
                        temp.AcFyControl(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_12)
                        temp.AcFyControl(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_13)
                        temp.AcFyControl(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_14)
                        temp.AcFyControl(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_15)
                        temp.AcFyControl(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFyControl_16)
                        ' AcFieldStart and AcFieldLen are numeric, converted with
                        ' HPUnsignedNumToVar and 0. For slot 2, AcFieldStart(2) comes from
                        ' AcFieldStart_3 and AcFieldLen(2) from AcFieldLen_3, so the start and
                        ' length describing one field always share an index.
                        temp.AcFieldStart(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_1, 0)
                        temp.AcFieldStart(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_2, 0)
                        temp.AcFieldStart(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_3, 0)
                        temp.AcFieldStart(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_4, 0)
                        temp.AcFieldStart(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_5, 0)
                        temp.AcFieldStart(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_6, 0)
                        temp.AcFieldStart(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_7, 0)
                        temp.AcFieldStart(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_8, 0)
                        temp.AcFieldStart(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_9, 0)
                        temp.AcFieldStart(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_10, 0)
                        temp.AcFieldStart(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_11, 0)
                        temp.AcFieldStart(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_12, 0)
                        temp.AcFieldStart(12) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_13, 0)
                        temp.AcFieldStart(13) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_14, 0)
                        temp.AcFieldStart(14) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_15, 0)
                        temp.AcFieldStart(15) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldStart_16, 0)
                        ' The AcFieldLen block repeats the mapping of AcFieldStart exactly.
                        ' Reordering or skipping a line in one block without the other would break
                        ' the pairing by index.
                        temp.AcFieldLen(0) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_1, 0)
                        temp.AcFieldLen(1) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_2, 0)
                        temp.AcFieldLen(2) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_3, 0)
                        temp.AcFieldLen(3) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_4, 0)
                        temp.AcFieldLen(4) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_5, 0)
                        temp.AcFieldLen(5) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_6, 0)
                        temp.AcFieldLen(6) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_7, 0)
                        temp.AcFieldLen(7) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_8, 0)
                        temp.AcFieldLen(8) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_9, 0)
                        temp.AcFieldLen(9) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_10, 0)
                        temp.AcFieldLen(10) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_11, 0)
                        temp.AcFieldLen(11) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_12, 0)
                        temp.AcFieldLen(12) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_13, 0)
                        temp.AcFieldLen(13) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_14, 0)
                        temp.AcFieldLen(14) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_15, 0)
                        temp.AcFieldLen(15) = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AcFieldLen_16, 0)
                        ' AcFieldBalsheet is the last per-field group and is text in both layouts.
                        temp.AcFieldBalsheet(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_1)
                        temp.AcFieldBalsheet(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_2)
                        temp.AcFieldBalsheet(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_3)
                        temp.AcFieldBalsheet(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_4)
                        temp.AcFieldBalsheet(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_5)
                        temp.AcFieldBalsheet(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_6)
                        temp.AcFieldBalsheet(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_7)
                        temp.AcFieldBalsheet(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_8)
                        temp.AcFieldBalsheet(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_9)
                        temp.AcFieldBalsheet(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_10)
                        temp.AcFieldBalsheet(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_11)
                        temp.AcFieldBalsheet(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_12)
                        temp.AcFieldBalsheet(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_13)
                        temp.AcFieldBalsheet(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_14)
                        temp.AcFieldBalsheet(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_15)
                        temp.AcFieldBalsheet(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.AcFieldBalsheet_16)
                        ' AuditDate uses a date converter specific to this layout,
                        ' HPUnsignedNumToVBDate, which takes only the raw field; in Case Else the
                        ' matching call is COMPToVBDate. AuditTime stays a separate number through
                        ' HPUnsignedNumToVar and is not merged into the date.
                        temp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        temp.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        ' AuditId is the last member written. Once it is assigned, control leaves
                        ' the Select and reaches the Return.
                        temp.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                    ' Any DataFormatString other than QDBI after normalising lands here, including
                    ' values that name no layout at all, so this branch acts as the default. It
                    ' reads from sHPInt, using HPStrToVBStr for text and COMPToVar for numbers.
                    Case Else
                        ' Same pattern as the first branch. sHPInt parses str with its own
                        ' FromString and keeps the result as member state, which the following
                        ' lines read back field by field.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout No, YrNo and GlDiNo are plain HPStrToVBStr copies, with
                        ' no DeflateString or year conversion. Their form depends entirely on the
                        ' raw text.
                        temp.No = QSSHPNET.HPStrToVBStr(sHPInt.No)
                        temp.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        temp.Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        temp.Status1 = QSSHPNET.HPStrToVBStr(sHPInt.Status1)
                        temp.Status2 = QSSHPNET.HPStrToVBStr(sHPInt.Status2)
                        temp.Status3 = QSSHPNET.HPStrToVBStr(sHPInt.Status3)
                        temp.CollapseLevel = QSSHPNET.HPStrToVBStr(sHPInt.CollapseLevel)
                        temp.NoCollapseOption = QSSHPNET.HPStrToVBStr(sHPInt.NoCollapseOption)
                        temp.GlDiNo = QSSHPNET.HPStrToVBStr(sHPInt.GlDiNo)
                        temp.ActbalFlag = QSSHPNET.HPStrToVBStr(sHPInt.ActbalFlag)
                        temp.OveridePwd = QSSHPNET.HPStrToVBStr(sHPInt.OveridePwd)
                        ' Repeating groups map suffix _n to index n - 1 exactly as in the first
                        ' branch, for example MappingBeg_16 to MappingBeg(15).
                        temp.MappingBeg(0) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_1)
                        temp.MappingBeg(1) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_2)
                        temp.MappingBeg(2) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_3)
                        temp.MappingBeg(3) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_4)
                        temp.MappingBeg(4) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_5)
                        temp.MappingBeg(5) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_6)
                        temp.MappingBeg(6) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_7)
                        temp.MappingBeg(7) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_8)
                        temp.MappingBeg(8) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_9)
                        temp.MappingBeg(9) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_10)
                        temp.MappingBeg(10) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_11)
                        temp.MappingBeg(11) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_12)
                        temp.MappingBeg(12) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_13)
                        temp.MappingBeg(13) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_14)
                        temp.MappingBeg(14) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_15)
                        temp.MappingBeg(15) = QSSHPNET.HPStrToVBStr(sHPInt.MappingBeg_16)
                        ' MappingLen is again filled with the text converter, matching the first
                        ' branch.
                        temp.MappingLen(0) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_1)
                        temp.MappingLen(1) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_2)
                        temp.MappingLen(2) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_3)
                        temp.MappingLen(3) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_4)
                        temp.MappingLen(4) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_5)
                        temp.MappingLen(5) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_6)
                        temp.MappingLen(6) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_7)
                        temp.MappingLen(7) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_8)
                        temp.MappingLen(8) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_9)
                        temp.MappingLen(9) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_10)
                        temp.MappingLen(10) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_11)
                        temp.MappingLen(11) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_12)
                        temp.MappingLen(12) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_13)
                        temp.MappingLen(13) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_14)
                        temp.MappingLen(14) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_15)
                        temp.MappingLen(15) = QSSHPNET.HPStrToVBStr(sHPInt.MappingLen_16)
                        ' AcctTitle, AcctPreset and AcctPresetReq use HPStrToVBStr here too, so
                        ' they come out alike from either layout.
                        temp.AcctTitle = QSSHPNET.HPStrToVBStr(sHPInt.AcctTitle)
                        temp.AcctPreset = QSSHPNET.HPStrToVBStr(sHPInt.AcctPreset)
                        temp.AcctPresetReq = QSSHPNET.HPStrToVBStr(sHPInt.AcctPresetReq)
                        ' In this layout the numeric members use COMPToVar with 0 as the second
                        ' argument in place of HPUnsignedNumToVar.
                        temp.FundLoc = QSSHPNET.COMPToVar(sHPInt.FundLoc, 0)
                        temp.SubfundLoc = QSSHPNET.COMPToVar(sHPInt.SubfundLoc, 0)
                        temp.Resource = QSSHPNET.COMPToVar(sHPInt.Resource, 0)
                        temp.ProjectYear = QSSHPNET.COMPToVar(sHPInt.ProjectYear, 0)
                        temp.Program = QSSHPNET.COMPToVar(sHPInt.Program, 0)
                        temp.Subprogram = QSSHPNET.COMPToVar(sHPInt.Subprogram, 0)
                        temp.Function1 = QSSHPNET.COMPToVar(sHPInt.Function1, 0)
                        temp.ObjectLoc = QSSHPNET.COMPToVar(sHPInt.ObjectLoc, 0)
                        temp.SubobjectLoc = QSSHPNET.COMPToVar(sHPInt.SubobjectLoc, 0)
                        temp.School = QSSHPNET.COMPToVar(sHPInt.School, 0)
                        temp.LocalLoc = QSSHPNET.COMPToVar(sHPInt.LocalLoc, 0)
                        temp.UserLoc = QSSHPNET.COMPToVar(sHPInt.UserLoc, 0)
                        temp.FyNo = QSSHPNET.COMPToVar(sHPInt.FyNo, 0)
                        temp.AcctclassLen = QSSHPNET.COMPToVar(sHPInt.AcctclassLen, 0)
                        temp.PseudocodeLen = QSSHPNET.COMPToVar(sHPInt.PseudocodeLen, 0)
                        ' As in the first branch, AcNoFields is stored but does not limit how many
                        ' slots of the per-field arrays below are filled.
                        temp.AcNoFields = QSSHPNET.COMPToVar(sHPInt.AcNoFields, 0)
                        ' The per-field groups follow in the same order as in the first branch,
                        ' each written as sixteen slots from index 0 to 15.
                        temp.AcFieldId(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_1)
                        temp.AcFieldId(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_2)
                        temp.AcFieldId(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_3)
                        temp.AcFieldId(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_4)
                        temp.AcFieldId(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_5)
                        temp.AcFieldId(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_6)
                        temp.AcFieldId(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_7)
                        temp.AcFieldId(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_8)
                        temp.AcFieldId(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_9)
                        temp.AcFieldId(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_10)
                        temp.AcFieldId(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_11)
                        temp.AcFieldId(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_12)
                        temp.AcFieldId(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_13)
                        temp.AcFieldId(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_14)
                        temp.AcFieldId(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_15)
                        temp.AcFieldId(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldId_16)
                        temp.AcFieldDelim(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_1)
                        temp.AcFieldDelim(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_2)
                        temp.AcFieldDelim(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_3)
                        temp.AcFieldDelim(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_4)
                        temp.AcFieldDelim(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_5)
                        temp.AcFieldDelim(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_6)
                        temp.AcFieldDelim(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_7)
                        temp.AcFieldDelim(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_8)
                        temp.AcFieldDelim(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_9)
                        temp.AcFieldDelim(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_10)
                        temp.AcFieldDelim(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_11)
                        temp.AcFieldDelim(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_12)
                        temp.AcFieldDelim(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_13)
                        temp.AcFieldDelim(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_14)
                        temp.AcFieldDelim(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_15)
                        temp.AcFieldDelim(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldDelim_16)
                        ' AcFieldLink, AcFieldStart and AcFieldLen remain the numeric groups in
                        ' this layout and use COMPToVar with 0.
                        temp.AcFieldLink(0) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_1, 0)
                        temp.AcFieldLink(1) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_2, 0)
                        temp.AcFieldLink(2) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_3, 0)
                        temp.AcFieldLink(3) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_4, 0)
                        temp.AcFieldLink(4) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_5, 0)
                        temp.AcFieldLink(5) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_6, 0)
                        temp.AcFieldLink(6) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_7, 0)
                        temp.AcFieldLink(7) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_8, 0)
                        temp.AcFieldLink(8) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_9, 0)
                        temp.AcFieldLink(9) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_10, 0)
                        temp.AcFieldLink(10) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_11, 0)
                        temp.AcFieldLink(11) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_12, 0)
                        temp.AcFieldLink(12) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_13, 0)
                        temp.AcFieldLink(13) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_14, 0)
                        temp.AcFieldLink(14) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_15, 0)
                        temp.AcFieldLink(15) = QSSHPNET.COMPToVar(sHPInt.AcFieldLink_16, 0)
                        temp.AcFieldSig(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_1)
                        temp.AcFieldSig(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_2)
                        temp.AcFieldSig(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_3)
                        temp.AcFieldSig(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_4)
                        temp.AcFieldSig(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_5)
                        temp.AcFieldSig(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_6)
                        temp.AcFieldSig(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_7)
                        temp.AcFieldSig(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_8)
                        temp.AcFieldSig(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_9)
                        temp.AcFieldSig(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_10)
                        temp.AcFieldSig(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_11)
                        temp.AcFieldSig(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_12)
                        temp.AcFieldSig(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_13)
                        temp.AcFieldSig(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_14)
                        temp.AcFieldSig(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_15)
                        temp.AcFieldSig(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldSig_16)
                        temp.AcFieldType(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_1)
                        temp.AcFieldType(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_2)
                        temp.AcFieldType(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_3)
                        temp.AcFieldType(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_4)
                        temp.AcFieldType(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_5)
                        temp.AcFieldType(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_6)
                        temp.AcFieldType(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_7)
                        temp.AcFieldType(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_8)
                        temp.AcFieldType(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_9)
                        temp.AcFieldType(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_10)
                        temp.AcFieldType(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_11)
                        temp.AcFieldType(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_12)
                        temp.AcFieldType(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_13)
                        temp.AcFieldType(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_14)
                        temp.AcFieldType(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_15)
                        temp.AcFieldType(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldType_16)
                        temp.AcCountyControl(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_1)
                        temp.AcCountyControl(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_2)
                        temp.AcCountyControl(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_3)
                        temp.AcCountyControl(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_4)
                        temp.AcCountyControl(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_5)
                        temp.AcCountyControl(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_6)
                        temp.AcCountyControl(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_7)
                        temp.AcCountyControl(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_8)
                        temp.AcCountyControl(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_9)
                        temp.AcCountyControl(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_10)
                        temp.AcCountyControl(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_11)
                        temp.AcCountyControl(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_12)
                        temp.AcCountyControl(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_13)
                        temp.AcCountyControl(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_14)
                        temp.AcCountyControl(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_15)
                        temp.AcCountyControl(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcCountyControl_16)
                        temp.AcFyControl(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_1)
                        temp.AcFyControl(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_2)
                        temp.AcFyControl(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_3)
                        temp.AcFyControl(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_4)
                        temp.AcFyControl(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_5)
                        temp.AcFyControl(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_6)
                        temp.AcFyControl(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_7)
                        temp.AcFyControl(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_8)
                        temp.AcFyControl(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_9)
                        temp.AcFyControl(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_10)
                        temp.AcFyControl(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_11)
                        temp.AcFyControl(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_12)
                        temp.AcFyControl(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_13)
                        temp.AcFyControl(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_14)
                        temp.AcFyControl(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_15)
                        temp.AcFyControl(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcFyControl_16)
                        ' AcFieldStart(i) and AcFieldLen(i) both come from raw fields with suffix
                        ' i + 1, which keeps each start and length pair on the same index.
                        temp.AcFieldStart(0) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_1, 0)
                        temp.AcFieldStart(1) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_2, 0)
                        temp.AcFieldStart(2) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_3, 0)
                        temp.AcFieldStart(3) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_4, 0)
                        temp.AcFieldStart(4) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_5, 0)
                        temp.AcFieldStart(5) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_6, 0)
                        temp.AcFieldStart(6) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_7, 0)
                        temp.AcFieldStart(7) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_8, 0)
                        temp.AcFieldStart(8) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_9, 0)
                        temp.AcFieldStart(9) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_10, 0)
                        temp.AcFieldStart(10) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_11, 0)
                        temp.AcFieldStart(11) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_12, 0)
                        temp.AcFieldStart(12) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_13, 0)
                        temp.AcFieldStart(13) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_14, 0)
                        temp.AcFieldStart(14) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_15, 0)
                        temp.AcFieldStart(15) = QSSHPNET.COMPToVar(sHPInt.AcFieldStart_16, 0)
                        temp.AcFieldLen(0) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_1, 0)
                        temp.AcFieldLen(1) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_2, 0)
                        temp.AcFieldLen(2) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_3, 0)
                        temp.AcFieldLen(3) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_4, 0)
                        temp.AcFieldLen(4) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_5, 0)
                        temp.AcFieldLen(5) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_6, 0)
                        temp.AcFieldLen(6) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_7, 0)
                        temp.AcFieldLen(7) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_8, 0)
                        temp.AcFieldLen(8) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_9, 0)
                        temp.AcFieldLen(9) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_10, 0)
                        temp.AcFieldLen(10) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_11, 0)
                        temp.AcFieldLen(11) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_12, 0)
                        temp.AcFieldLen(12) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_13, 0)
                        temp.AcFieldLen(13) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_14, 0)
                        temp.AcFieldLen(14) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_15, 0)
                        temp.AcFieldLen(15) = QSSHPNET.COMPToVar(sHPInt.AcFieldLen_16, 0)
                        temp.AcFieldBalsheet(0) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_1)
                        temp.AcFieldBalsheet(1) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_2)
                        temp.AcFieldBalsheet(2) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_3)
                        temp.AcFieldBalsheet(3) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_4)
                        temp.AcFieldBalsheet(4) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_5)
                        temp.AcFieldBalsheet(5) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_6)
                        temp.AcFieldBalsheet(6) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_7)
                        temp.AcFieldBalsheet(7) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_8)
                        temp.AcFieldBalsheet(8) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_9)
                        temp.AcFieldBalsheet(9) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_10)
                        temp.AcFieldBalsheet(10) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_11)
                        temp.AcFieldBalsheet(11) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_12)
                        temp.AcFieldBalsheet(12) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_13)
                        temp.AcFieldBalsheet(13) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_14)
                        temp.AcFieldBalsheet(14) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_15)
                        temp.AcFieldBalsheet(15) = QSSHPNET.HPStrToVBStr(sHPInt.AcFieldBalsheet_16)
                        ' In this layout the date goes through COMPToVBDate with no second
                        ' argument. AuditTime below uses COMPToVar like the other numbers.
                        temp.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        temp.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                        ' Last assignment of this branch. Control then leaves the Select and
                        ' returns temp.
                        temp.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                End Select
                ' Reached only after every assignment of the chosen branch has succeeded. Because
                ' DISTRICT is a structure, the caller receives a copy of temp, whose array members
                ' still refer to the arrays allocated for temp.
                Return temp
            Catch except As Exception
                ' The message box shows the original message and stack trace before anything is
                ' thrown. In an interactive session, execution waits here until the user closes
                ' it. The text names the class and structure, so the source can be found from the
                ' message alone.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>DISTRICT.  message>" & except.Message.ToString & "<stacktrace>" & except.StackTrace.ToString)
                ' The rethrown ApplicationException carries the same text, including the original
                ' message and stack trace. The original exception is not attached as its inner
                ' exception, so callers can tell failures apart only by the message text, not by
                ' exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>DISTRICT.  message>" & except.Message.ToString & "<stacktrace>" & except.StackTrace.ToString)
            End Try

        End Function
    End Structure '/ Public Structure GLDSYS.DISTRICT
#End Region '/ Record GLDSYS.DISTRICT - GL District Names.

#End Region '/ Partial Class GLDSYS - Structures for the records

End Class
