Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	'	QDBI  SYSTEM BUD FILE BUDGET FIELDS                                        
	Partial Public Structure D_BFTE_CTL_MONTH
        Implements IMasterfileRetriever

#Region " Interface implementation"

        ''' <summary>
        ''' This method decodes one fixed-layout record string into a new D_BFTE_CTL_MONTH and
        ''' returns it. DataFormatString chooses between the QDBI layout and the HP layout. Both
        ''' branches must fill the same fields: district, year, id, month and days; six arrays of 31
        ''' figures each; and the audit id, date and time. A field loaded in only one branch keeps
        ''' whatever the constructor set when records come from the other layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BFTE_CTL_MONTH
            ' The Try spans construction, layout choice and every load, so an exception from any
            ' of them lands in the Catch. If sQDBIInt.FromString or sHPInt.FromString throws, its
            ' assignment never completes, and that shared field keeps whatever it held before the
            ' call. Code that reads the field after a failed call therefore sees the previous
            ' parse, not this str. No value is copied into aStruct from the instance this method
            ' is called on; every field comes either from str or from the constructor.
            Try
                ' The loads below write indexes 0 to 30 of six arrays, so this constructor call
                ' must leave each array with at least 31 elements. A shorter array raises
                ' IndexOutOfRangeException partway through the record, and the Catch reports it as
                ' an ApplicationException.
                Dim aStruct As New D_BFTE_CTL_MONTH(Nothing)

                ' Only the name QDBI selects the QDBI layout; case is ignored and surrounding
                ' spaces are trimmed. Every other DataFormatString value decodes str with the HP
                ' layout in Case Else. A misspelt format name therefore does not fail here; it
                ' reads the record with the HP layout instead.
                Select Case Trim(UCase(DataFormatString))

                    ' Case Is = "QDBI" matches exactly the string QDBI. The Trim and UCase on the
                    ' Select line are what let other spellings of the same name reach this case.
                    Case Is = "QDBI"
                        ' Every QDBI field below is read from sQDBIInt, so the record must be
                        ' parsed here before any field is converted. sQDBIInt is not part of
                        ' aStruct. It still holds this parse after the call returns, and the next
                        ' QDBI call replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' District and year are converted by different helpers in the two layouts:
                        ' DeflateString and QDBIYearToVBStr here, HPStrToVBStr in the HP branch. A
                        ' change to one branch does not carry over to the other. Code that
                        ' compares these strings across layouts must allow for the two helpers
                        ' producing different forms.
                        aStruct.BfcmDiNo = QSSHPNET.DeflateString(sQDBIInt.BfcmDiNo, 2, "0", True)
                        ' The year helper gets the literal "XX" as a second argument, while the HP
                        ' year line takes none. Together with the literals 2, "0" and True on the
                        ' district line above, these arguments shape only QDBI records. A change
                        ' meant to alter district or year for both layouts has to be made twice:
                        ' once here, and once on the HP lines, which call a different helper with
                        ' different arguments.
                        aStruct.BfcmYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.BfcmYrNo, "XX")
                        ' The record id, month and days use HPUnsignedNumToVar with 0 as the
                        ' second argument in both layouts. These are the only fields read the same
                        ' way in each branch apart from the audit id, so they are the safe ones to
                        ' change together.
                        aStruct.BfcmIdNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.BfcmIdNo, 0)
                        ' BfcmMonth is stored exactly as HPUnsignedNumToVar returns it. This
                        ' method applies no range check of its own, so a record holding 0 or 13
                        ' reaches the caller unchanged unless the helper itself throws, in which
                        ' case the Catch takes over.
                        aStruct.BfcmMonth = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.BfcmMonth, 0)
                        ' BfcmDays is loaded but never read again here, so it does not limit how
                        ' many slots the blocks below fill. For a record whose days value is 28,
                        ' indexes 28, 29 and 30 are still loaded from the fields ending _29, _30
                        ' and _31. A caller that wants only the first BfcmDays slots has to apply
                        ' that limit itself.
                        aStruct.BfcmDays = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.BfcmDays, 0)
                        aStruct.BfcmBfteBudget(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_1, 4))
                        aStruct.BfcmBfteBudget(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_2, 4))
                        aStruct.BfcmBfteBudget(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_3, 4))
                        aStruct.BfcmBfteBudget(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_4, 4))
                        ' Index 4 comes from _5. When editing any line of these blocks, check
                        ' index and suffix together. A line whose suffix is not one more than its
                        ' index still compiles and runs, but it puts that figure into a
                        ' neighbouring slot.
                        aStruct.BfcmBfteBudget(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_5, 4))
                        aStruct.BfcmBfteBudget(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_6, 4))
                        aStruct.BfcmBfteBudget(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_7, 4))
                        aStruct.BfcmBfteBudget(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_8, 4))
                        ' Each line reads its own parsed field and writes its own slot, so no line
                        ' here depends on one before it. Reordering lines inside a block gives the
                        ' same finished structure, and a failure at any line is rethrown whatever
                        ' its position.
                        aStruct.BfcmBfteBudget(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_9, 4))
                        aStruct.BfcmBfteBudget(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_10, 4))
                        aStruct.BfcmBfteBudget(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_11, 4))
                        aStruct.BfcmBfteBudget(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_12, 4))
                        aStruct.BfcmBfteBudget(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_13, 4))
                        aStruct.BfcmBfteBudget(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_14, 4))
                        aStruct.BfcmBfteBudget(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_15, 4))
                        aStruct.BfcmBfteBudget(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_16, 4))
                        aStruct.BfcmBfteBudget(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_17, 4))
                        aStruct.BfcmBfteBudget(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_18, 4))
                        aStruct.BfcmBfteBudget(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_19, 4))
                        aStruct.BfcmBfteBudget(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_20, 4))
                        aStruct.BfcmBfteBudget(20) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_21, 4))
                        aStruct.BfcmBfteBudget(21) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_22, 4))
                        ' Index 22 is filled from _23. The second argument 4 is the same on all 31
                        ' budget lines and on every line of the five figure blocks after them, in
                        ' both branches. Changing it for one block alone would make that block
                        ' decode its fields differently from the other five.
                        aStruct.BfcmBfteBudget(22) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_23, 4))
                        aStruct.BfcmBfteBudget(23) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_24, 4))
                        aStruct.BfcmBfteBudget(24) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_25, 4))
                        aStruct.BfcmBfteBudget(25) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_26, 4))
                        aStruct.BfcmBfteBudget(26) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_27, 4))
                        aStruct.BfcmBfteBudget(27) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_28, 4))
                        aStruct.BfcmBfteBudget(28) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_29, 4))
                        aStruct.BfcmBfteBudget(29) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_30, 4))
                        ' Index 30, taken from _31, is the highest slot written in any of the six
                        ' arrays. After this line BfcmBfteBudget is complete for the record. None
                        ' of the later blocks writes to it again, so the values loaded here are
                        ' the ones returned.
                        aStruct.BfcmBfteBudget(30) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteBudget_31, 4))
                        ' This is the positions block. It applies the same shift, with _1 going to
                        ' index 0 and _31 to index 30, and the same second argument 4 as the
                        ' budget block. The HP branch fills the same 31 slots.
                        aStruct.BfcmBftePos(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_1, 4))
                        ' Index 1 comes from _2. The position figures are read from the same
                        ' sQDBIInt parse as the budget figures, so both sets, and everything after
                        ' them, describe the one record that str held when this branch started.
                        aStruct.BfcmBftePos(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_2, 4))
                        aStruct.BfcmBftePos(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_3, 4))
                        aStruct.BfcmBftePos(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_4, 4))
                        aStruct.BfcmBftePos(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_5, 4))
                        aStruct.BfcmBftePos(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_6, 4))
                        aStruct.BfcmBftePos(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_7, 4))
                        aStruct.BfcmBftePos(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_8, 4))
                        ' Index 8 comes from _9. This block writes only BfcmBftePos. A mistake in
                        ' one of its lines changes that array alone and leaves the budget array
                        ' and the four later arrays exactly as their own lines loaded them.
                        aStruct.BfcmBftePos(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_9, 4))
                        aStruct.BfcmBftePos(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_10, 4))
                        aStruct.BfcmBftePos(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_11, 4))
                        aStruct.BfcmBftePos(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_12, 4))
                        aStruct.BfcmBftePos(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_13, 4))
                        aStruct.BfcmBftePos(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_14, 4))
                        aStruct.BfcmBftePos(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_15, 4))
                        ' Index 15 comes from _16, the middle of the 31 slots. Index n of each of
                        ' the six arrays comes from fields sharing the suffix n + 1, which keeps
                        ' the arrays aligned slot for slot. Code that combines, say, a position
                        ' and its adjustment at one index relies on that alignment.
                        aStruct.BfcmBftePos(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_16, 4))
                        aStruct.BfcmBftePos(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_17, 4))
                        aStruct.BfcmBftePos(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_18, 4))
                        aStruct.BfcmBftePos(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_19, 4))
                        aStruct.BfcmBftePos(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_20, 4))
                        aStruct.BfcmBftePos(20) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_21, 4))
                        aStruct.BfcmBftePos(21) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_22, 4))
                        aStruct.BfcmBftePos(22) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_23, 4))
                        aStruct.BfcmBftePos(23) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_24, 4))
                        aStruct.BfcmBftePos(24) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_25, 4))
                        aStruct.BfcmBftePos(25) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_26, 4))
                        aStruct.BfcmBftePos(26) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_27, 4))
                        aStruct.BfcmBftePos(27) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_28, 4))
                        aStruct.BfcmBftePos(28) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_29, 4))
                        aStruct.BfcmBftePos(29) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_30, 4))
                        ' Index 30 comes from _31 and completes BfcmBftePos. Two of the six arrays
                        ' are now filled, 62 of the 186 figure slots this branch writes.
                        aStruct.BfcmBftePos(30) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePos_31, 4))
                        ' This is the position adjustments block. _1 goes to index 0 and _31 to
                        ' index 30. Keep the second argument 4 matching the HP line that loads the
                        ' same slot.
                        aStruct.BfcmBftePosAdj(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_1, 4))
                        ' Index 0 of the position adjustments comes from _1. This array is filled
                        ' independently of BfcmBftePos. The method does not combine a position
                        ' with its adjustment, so any net figure has to be computed by the code
                        ' that uses the returned structure.
                        aStruct.BfcmBftePosAdj(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_2, 4))
                        aStruct.BfcmBftePosAdj(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_3, 4))
                        aStruct.BfcmBftePosAdj(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_4, 4))
                        aStruct.BfcmBftePosAdj(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_5, 4))
                        aStruct.BfcmBftePosAdj(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_6, 4))
                        aStruct.BfcmBftePosAdj(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_7, 4))
                        aStruct.BfcmBftePosAdj(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_8, 4))
                        ' Index 8 comes from _9. Like the other figure lines, this one calls
                        ' QDBISignedNumToVar, the signed helper, while the record id, month, days
                        ' and audit time use the unsigned helper. The figures are the only QDBI
                        ' fields read as signed numbers.
                        aStruct.BfcmBftePosAdj(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_9, 4))
                        aStruct.BfcmBftePosAdj(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_10, 4))
                        aStruct.BfcmBftePosAdj(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_11, 4))
                        aStruct.BfcmBftePosAdj(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_12, 4))
                        aStruct.BfcmBftePosAdj(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_13, 4))
                        aStruct.BfcmBftePosAdj(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_14, 4))
                        aStruct.BfcmBftePosAdj(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_15, 4))
                        ' Index 15 comes from _16. Whatever sign the signed helper returns is
                        ' kept. Nothing in this method clamps an adjustment at zero or checks it
                        ' against the matching BfcmBftePos slot.
                        aStruct.BfcmBftePosAdj(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_16, 4))
                        aStruct.BfcmBftePosAdj(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_17, 4))
                        aStruct.BfcmBftePosAdj(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_18, 4))
                        aStruct.BfcmBftePosAdj(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_19, 4))
                        aStruct.BfcmBftePosAdj(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_20, 4))
                        aStruct.BfcmBftePosAdj(20) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_21, 4))
                        aStruct.BfcmBftePosAdj(21) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_22, 4))
                        aStruct.BfcmBftePosAdj(22) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_23, 4))
                        aStruct.BfcmBftePosAdj(23) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_24, 4))
                        aStruct.BfcmBftePosAdj(24) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_25, 4))
                        aStruct.BfcmBftePosAdj(25) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_26, 4))
                        aStruct.BfcmBftePosAdj(26) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_27, 4))
                        aStruct.BfcmBftePosAdj(27) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_28, 4))
                        aStruct.BfcmBftePosAdj(28) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_29, 4))
                        aStruct.BfcmBftePosAdj(29) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_30, 4))
                        ' Index 30 comes from _31 and completes BfcmBftePosAdj. That brings the
                        ' QDBI branch to 93 of its 186 figure slots, exactly half.
                        aStruct.BfcmBftePosAdj(30) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosAdj_31, 4))
                        ' This is the position released block, loaded in the same order and shape
                        ' as the three blocks above it. All 31 slots must be written, or the slots
                        ' not written keep whatever the constructor left in them.
                        aStruct.BfcmBftePosRel(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_1, 4))
                        ' Index 0 of the released positions comes from _1. The three position
                        ' arrays, BfcmBftePos, BfcmBftePosAdj and BfcmBftePosRel, are loaded one
                        ' after another but stay separate. The method stores each as read and
                        ' relates none of them to another.
                        aStruct.BfcmBftePosRel(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_2, 4))
                        aStruct.BfcmBftePosRel(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_3, 4))
                        aStruct.BfcmBftePosRel(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_4, 4))
                        aStruct.BfcmBftePosRel(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_5, 4))
                        aStruct.BfcmBftePosRel(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_6, 4))
                        aStruct.BfcmBftePosRel(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_7, 4))
                        aStruct.BfcmBftePosRel(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_8, 4))
                        aStruct.BfcmBftePosRel(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_9, 4))
                        aStruct.BfcmBftePosRel(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_10, 4))
                        aStruct.BfcmBftePosRel(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_11, 4))
                        aStruct.BfcmBftePosRel(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_12, 4))
                        aStruct.BfcmBftePosRel(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_13, 4))
                        aStruct.BfcmBftePosRel(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_14, 4))
                        aStruct.BfcmBftePosRel(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_15, 4))
                        ' Index 15 comes from _16. As in the blocks above, the parsed fields are
                        ' numbered from 1 and the array from 0. A loop over these fields would
                        ' therefore run its index from 0 to 30 and read the field numbered index +
                        ' 1.
                        aStruct.BfcmBftePosRel(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_16, 4))
                        aStruct.BfcmBftePosRel(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_17, 4))
                        aStruct.BfcmBftePosRel(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_18, 4))
                        aStruct.BfcmBftePosRel(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_19, 4))
                        aStruct.BfcmBftePosRel(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_20, 4))
                        aStruct.BfcmBftePosRel(20) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_21, 4))
                        aStruct.BfcmBftePosRel(21) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_22, 4))
                        aStruct.BfcmBftePosRel(22) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_23, 4))
                        aStruct.BfcmBftePosRel(23) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_24, 4))
                        aStruct.BfcmBftePosRel(24) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_25, 4))
                        aStruct.BfcmBftePosRel(25) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_26, 4))
                        aStruct.BfcmBftePosRel(26) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_27, 4))
                        aStruct.BfcmBftePosRel(27) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_28, 4))
                        aStruct.BfcmBftePosRel(28) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_29, 4))
                        aStruct.BfcmBftePosRel(29) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_30, 4))
                        ' Index 30 comes from _31 and completes BfcmBftePosRel. Four of the six
                        ' arrays, 124 slots, are now filled.
                        aStruct.BfcmBftePosRel(30) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBftePosRel_31, 4))
                        ' This is the assignments block. _1 goes to index 0 and _31 to index 30.
                        ' If a slot is added or removed here, make the same change in the HP
                        ' branch so both layouts fill the same array positions.
                        aStruct.BfcmBfteAssign(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_1, 4))
                        ' Index 0 of the assignments comes from _1. The order of loads in this
                        ' method does not have to match the order of fields in str, because each
                        ' value is taken from a member that sQDBIInt.FromString has already
                        ' parsed.
                        aStruct.BfcmBfteAssign(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_2, 4))
                        aStruct.BfcmBfteAssign(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_3, 4))
                        aStruct.BfcmBfteAssign(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_4, 4))
                        aStruct.BfcmBfteAssign(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_5, 4))
                        aStruct.BfcmBfteAssign(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_6, 4))
                        aStruct.BfcmBfteAssign(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_7, 4))
                        aStruct.BfcmBfteAssign(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_8, 4))
                        ' Index 8 comes from _9. This slot and BfcmBftePos(8) come from fields
                        ' with the same suffix, _9, so they hold the assignment and the position
                        ' for the same entry of the record.
                        aStruct.BfcmBfteAssign(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_9, 4))
                        aStruct.BfcmBfteAssign(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_10, 4))
                        aStruct.BfcmBfteAssign(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_11, 4))
                        aStruct.BfcmBfteAssign(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_12, 4))
                        aStruct.BfcmBfteAssign(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_13, 4))
                        aStruct.BfcmBfteAssign(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_14, 4))
                        aStruct.BfcmBfteAssign(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_15, 4))
                        ' Index 15 comes from _16. An exception here leaves sQDBIInt holding this
                        ' record's parse, because that assignment finished at the start of the
                        ' branch; only aStruct is dropped.
                        aStruct.BfcmBfteAssign(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_16, 4))
                        aStruct.BfcmBfteAssign(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_17, 4))
                        aStruct.BfcmBfteAssign(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_18, 4))
                        aStruct.BfcmBfteAssign(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_19, 4))
                        aStruct.BfcmBfteAssign(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_20, 4))
                        aStruct.BfcmBfteAssign(20) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_21, 4))
                        aStruct.BfcmBfteAssign(21) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_22, 4))
                        ' Index 22 comes from _23. The assignments are stored as read. This method
                        ' does not compare an assignment figure with its position, so a record in
                        ' which the two disagree loads without any error.
                        aStruct.BfcmBfteAssign(22) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_23, 4))
                        aStruct.BfcmBfteAssign(23) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_24, 4))
                        aStruct.BfcmBfteAssign(24) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_25, 4))
                        aStruct.BfcmBfteAssign(25) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_26, 4))
                        aStruct.BfcmBfteAssign(26) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_27, 4))
                        aStruct.BfcmBfteAssign(27) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_28, 4))
                        aStruct.BfcmBfteAssign(28) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_29, 4))
                        aStruct.BfcmBfteAssign(29) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_30, 4))
                        ' Index 30 comes from _31 and completes BfcmBfteAssign. 155 of the 186
                        ' figure slots are now filled, and one block of 31 remains.
                        aStruct.BfcmBfteAssign(30) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssign_31, 4))
                        ' This is the last figure block, assignment adjustments. After it, the
                        ' QDBI branch has written 6 × 31 = 186 figures, the same count the HP
                        ' branch writes.
                        aStruct.BfcmBfteAssignAdj(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_1, 4))
                        ' Index 0 of the assignment adjustments comes from _1. Like the position
                        ' adjustments, these are not applied to BfcmBfteAssign. Each of the two
                        ' arrays keeps its own decoded figures, and any sum is left to the caller.
                        aStruct.BfcmBfteAssignAdj(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_2, 4))
                        aStruct.BfcmBfteAssignAdj(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_3, 4))
                        aStruct.BfcmBfteAssignAdj(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_4, 4))
                        aStruct.BfcmBfteAssignAdj(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_5, 4))
                        aStruct.BfcmBfteAssignAdj(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_6, 4))
                        aStruct.BfcmBfteAssignAdj(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_7, 4))
                        aStruct.BfcmBfteAssignAdj(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_8, 4))
                        ' Index 8 comes from _9. The figure lines never read each other's values,
                        ' so a slot holding an unusual value, such as a large negative, does not
                        ' change how any neighbouring slot is decoded.
                        aStruct.BfcmBfteAssignAdj(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_9, 4))
                        aStruct.BfcmBfteAssignAdj(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_10, 4))
                        aStruct.BfcmBfteAssignAdj(10) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_11, 4))
                        aStruct.BfcmBfteAssignAdj(11) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_12, 4))
                        aStruct.BfcmBfteAssignAdj(12) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_13, 4))
                        aStruct.BfcmBfteAssignAdj(13) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_14, 4))
                        aStruct.BfcmBfteAssignAdj(14) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_15, 4))
                        ' Index 15 comes from _16. The matching HP line reads
                        ' sHPInt.BfcmBfteAssignAdj_16 into the same index, so a caller reading
                        ' BfcmBfteAssignAdj(15) gets the sixteenth field whichever layout decoded
                        ' the record.
                        aStruct.BfcmBfteAssignAdj(15) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_16, 4))
                        aStruct.BfcmBfteAssignAdj(16) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_17, 4))
                        aStruct.BfcmBfteAssignAdj(17) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_18, 4))
                        aStruct.BfcmBfteAssignAdj(18) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_19, 4))
                        aStruct.BfcmBfteAssignAdj(19) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_20, 4))
                        aStruct.BfcmBfteAssignAdj(20) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_21, 4))
                        aStruct.BfcmBfteAssignAdj(21) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_22, 4))
                        ' Index 22 comes from _23. The assignment adjustments are the last figures
                        ' loaded, so a record whose only bad field is here has had all five
                        ' earlier blocks decoded before the Catch runs. The error text alone does
                        ' not show how far the load got.
                        aStruct.BfcmBfteAssignAdj(22) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_23, 4))
                        aStruct.BfcmBfteAssignAdj(23) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_24, 4))
                        aStruct.BfcmBfteAssignAdj(24) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_25, 4))
                        aStruct.BfcmBfteAssignAdj(25) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_26, 4))
                        aStruct.BfcmBfteAssignAdj(26) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_27, 4))
                        aStruct.BfcmBfteAssignAdj(27) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_28, 4))
                        aStruct.BfcmBfteAssignAdj(28) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_29, 4))
                        aStruct.BfcmBfteAssignAdj(29) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_30, 4))
                        ' Index 30 comes from _31. After this line all 186 figure slots are
                        ' filled, and only the three audit fields remain.
                        aStruct.BfcmBfteAssignAdj(30) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.BfcmBfteAssignAdj_31, 4))
                        ' The audit id is the one text field read through HPStrToVBStr in both
                        ' layouts.
                        aStruct.BfcmAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.BfcmAuditId)
                        ' The audit date is decoded from an unsigned number in this layout and
                        ' from a COMP value in the HP branch. The same date can therefore be
                        ' stored differently in the two layouts, and only these helpers should
                        ' convert it.
                        aStruct.BfcmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.BfcmAuditDate)
                        ' The audit time is an unsigned number with second argument 0 here. The HP
                        ' branch reads it as COMP with the same argument.
                        aStruct.BfcmAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.BfcmAuditTime, 0)

                    ' Case Else takes every DataFormatString that does not become exactly QDBI
                    ' after Trim and UCase, including an empty string. Trim strips only the ends.
                    ' So " qdbi " reaches the QDBI case, while "QDB I" with an inner space comes
                    ' here and is decoded with the HP layout.
                    Case Else

                        ' Every HP field below is read from sHPInt, so the record must be parsed
                        ' here first. sHPInt is not part of aStruct. It still holds this parse
                        ' after the call returns, and the next HP call replaces it.
                        sHPInt = sHPInt.FromString(str)
                        ' District and year are copied as plain strings through HPStrToVBStr. This
                        ' differs from the QDBI branch, which uses DeflateString for the district
                        ' and QDBIYearToVBStr for the year.
                        aStruct.BfcmDiNo = QSSHPNET.HPStrToVBStr(sHPInt.BfcmDiNo)
                        ' The HP year line passes no second argument, so there is no HP
                        ' counterpart to the "XX" the QDBI year helper receives. Whatever handling
                        ' that argument gives exists only for QDBI records.
                        aStruct.BfcmYrNo = QSSHPNET.HPStrToVBStr(sHPInt.BfcmYrNo)
                        ' The id, month and days lines here must read sHPInt, not sQDBIInt. Both
                        ' parse objects can be reached from this branch, and a line pointing at
                        ' the wrong one would compile but return a field from whatever record the
                        ' other layout last parsed.
                        aStruct.BfcmIdNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.BfcmIdNo, 0)
                        aStruct.BfcmMonth = QSSHPNET.HPUnsignedNumToVar(sHPInt.BfcmMonth, 0)
                        ' As in the QDBI branch, BfcmDays is only stored. The HP figure blocks
                        ' below also fill all 31 slots of each array whatever its value.
                        aStruct.BfcmDays = QSSHPNET.HPUnsignedNumToVar(sHPInt.BfcmDays, 0)
                        aStruct.BfcmBfteBudget(0) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_1, 4)
                        aStruct.BfcmBfteBudget(1) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_2, 4)
                        aStruct.BfcmBfteBudget(2) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_3, 4)
                        aStruct.BfcmBfteBudget(3) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_4, 4)
                        aStruct.BfcmBfteBudget(4) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_5, 4)
                        ' Index 5 comes from _6, by the same suffix-to-index rule as in the QDBI
                        ' branch. COMPToVar serves both the figures here and the audit time at the
                        ' end of the branch; the figures pass 4 and the time passes 0.
                        aStruct.BfcmBfteBudget(5) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_6, 4)
                        aStruct.BfcmBfteBudget(6) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_7, 4)
                        aStruct.BfcmBfteBudget(7) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_8, 4)
                        aStruct.BfcmBfteBudget(8) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_9, 4)
                        aStruct.BfcmBfteBudget(9) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_10, 4)
                        aStruct.BfcmBfteBudget(10) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_11, 4)
                        aStruct.BfcmBfteBudget(11) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_12, 4)
                        ' Index 12 comes from _13. The HP branch calls no signed helper: the
                        ' figures are read with COMPToVar. The signed/unsigned split that sets
                        ' figures apart from other numbers in the QDBI branch has no counterpart
                        ' here.
                        aStruct.BfcmBfteBudget(12) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_13, 4)
                        aStruct.BfcmBfteBudget(13) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_14, 4)
                        aStruct.BfcmBfteBudget(14) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_15, 4)
                        aStruct.BfcmBfteBudget(15) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_16, 4)
                        aStruct.BfcmBfteBudget(16) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_17, 4)
                        aStruct.BfcmBfteBudget(17) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_18, 4)
                        aStruct.BfcmBfteBudget(18) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_19, 4)
                        aStruct.BfcmBfteBudget(19) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_20, 4)
                        ' Index 20 comes from _21. Every HP figure line has the form COMPToVar of
                        ' an sHPInt field with argument 4, and no other line in the method matches
                        ' it. Searching for that form finds all 186 HP figure loads.
                        aStruct.BfcmBfteBudget(20) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_21, 4)
                        aStruct.BfcmBfteBudget(21) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_22, 4)
                        aStruct.BfcmBfteBudget(22) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_23, 4)
                        aStruct.BfcmBfteBudget(23) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_24, 4)
                        aStruct.BfcmBfteBudget(24) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_25, 4)
                        aStruct.BfcmBfteBudget(25) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_26, 4)
                        aStruct.BfcmBfteBudget(26) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_27, 4)
                        aStruct.BfcmBfteBudget(27) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_28, 4)
                        aStruct.BfcmBfteBudget(28) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_29, 4)
                        aStruct.BfcmBfteBudget(29) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_30, 4)
                        ' Index 30 comes from _31 and completes BfcmBfteBudget for an HP record.
                        ' The budget arrays of both layouts end at the same index, so a caller
                        ' never needs to know which layout filled them to find the last slot.
                        aStruct.BfcmBfteBudget(30) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteBudget_31, 4)
                        ' This is the positions block in the HP layout. It has the same 1-to-0
                        ' shift and second argument 4 as the QDBI positions block.
                        aStruct.BfcmBftePos(0) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_1, 4)
                        ' Index 1 of the positions comes from _2 of sHPInt. Because sHPInt was
                        ' just replaced by this record's parse, these values belong to str even if
                        ' the previous call decoded a different record.
                        aStruct.BfcmBftePos(1) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_2, 4)
                        aStruct.BfcmBftePos(2) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_3, 4)
                        aStruct.BfcmBftePos(3) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_4, 4)
                        aStruct.BfcmBftePos(4) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_5, 4)
                        aStruct.BfcmBftePos(5) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_6, 4)
                        aStruct.BfcmBftePos(6) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_7, 4)
                        aStruct.BfcmBftePos(7) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_8, 4)
                        ' Index 8 comes from _9. An exception raised by COMPToVar here, or by the
                        ' implicit store into the slot, goes to the same Catch as a QDBI failure.
                        ' The text built there does not say which layout was being decoded.
                        aStruct.BfcmBftePos(8) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_9, 4)
                        aStruct.BfcmBftePos(9) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_10, 4)
                        aStruct.BfcmBftePos(10) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_11, 4)
                        aStruct.BfcmBftePos(11) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_12, 4)
                        aStruct.BfcmBftePos(12) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_13, 4)
                        aStruct.BfcmBftePos(13) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_14, 4)
                        aStruct.BfcmBftePos(14) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_15, 4)
                        aStruct.BfcmBftePos(15) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_16, 4)
                        aStruct.BfcmBftePos(16) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_17, 4)
                        aStruct.BfcmBftePos(17) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_18, 4)
                        aStruct.BfcmBftePos(18) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_19, 4)
                        aStruct.BfcmBftePos(19) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_20, 4)
                        aStruct.BfcmBftePos(20) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_21, 4)
                        aStruct.BfcmBftePos(21) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_22, 4)
                        ' Index 22 comes from _23. This HP line and the QDBI line writing
                        ' BfcmBftePos(22) must change together. An edit to only one makes the two
                        ' layouts disagree about which field fills this slot.
                        aStruct.BfcmBftePos(22) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_23, 4)
                        aStruct.BfcmBftePos(23) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_24, 4)
                        aStruct.BfcmBftePos(24) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_25, 4)
                        aStruct.BfcmBftePos(25) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_26, 4)
                        aStruct.BfcmBftePos(26) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_27, 4)
                        aStruct.BfcmBftePos(27) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_28, 4)
                        aStruct.BfcmBftePos(28) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_29, 4)
                        aStruct.BfcmBftePos(29) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_30, 4)
                        ' Index 30 comes from _31 and completes the HP positions, so 62 of the 186
                        ' HP figure slots are filled.
                        aStruct.BfcmBftePos(30) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePos_31, 4)
                        ' This is the position adjustments block in the HP layout. _1 goes to
                        ' index 0 and _31 to index 30, matching the QDBI block slot for slot.
                        aStruct.BfcmBftePosAdj(0) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_1, 4)
                        ' Index 1 comes from _2. Each slot is written by exactly one line in this
                        ' branch. If a line were duplicated with another source field, the later
                        ' assignment would be the value returned.
                        aStruct.BfcmBftePosAdj(1) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_2, 4)
                        aStruct.BfcmBftePosAdj(2) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_3, 4)
                        aStruct.BfcmBftePosAdj(3) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_4, 4)
                        aStruct.BfcmBftePosAdj(4) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_5, 4)
                        aStruct.BfcmBftePosAdj(5) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_6, 4)
                        aStruct.BfcmBftePosAdj(6) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_7, 4)
                        aStruct.BfcmBftePosAdj(7) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_8, 4)
                        aStruct.BfcmBftePosAdj(8) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_9, 4)
                        aStruct.BfcmBftePosAdj(9) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_10, 4)
                        aStruct.BfcmBftePosAdj(10) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_11, 4)
                        aStruct.BfcmBftePosAdj(11) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_12, 4)
                        aStruct.BfcmBftePosAdj(12) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_13, 4)
                        aStruct.BfcmBftePosAdj(13) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_14, 4)
                        aStruct.BfcmBftePosAdj(14) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_15, 4)
                        ' Index 15 comes from _16. Together the HP position blocks read 93 fields
                        ' from sHPInt, matching the 93 that the QDBI position blocks read from
                        ' sQDBIInt.
                        aStruct.BfcmBftePosAdj(15) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_16, 4)
                        aStruct.BfcmBftePosAdj(16) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_17, 4)
                        aStruct.BfcmBftePosAdj(17) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_18, 4)
                        aStruct.BfcmBftePosAdj(18) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_19, 4)
                        aStruct.BfcmBftePosAdj(19) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_20, 4)
                        aStruct.BfcmBftePosAdj(20) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_21, 4)
                        aStruct.BfcmBftePosAdj(21) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_22, 4)
                        aStruct.BfcmBftePosAdj(22) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_23, 4)
                        aStruct.BfcmBftePosAdj(23) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_24, 4)
                        aStruct.BfcmBftePosAdj(24) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_25, 4)
                        aStruct.BfcmBftePosAdj(25) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_26, 4)
                        aStruct.BfcmBftePosAdj(26) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_27, 4)
                        aStruct.BfcmBftePosAdj(27) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_28, 4)
                        aStruct.BfcmBftePosAdj(28) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_29, 4)
                        aStruct.BfcmBftePosAdj(29) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_30, 4)
                        ' Index 30 comes from _31 and completes BfcmBftePosAdj for HP records. 93
                        ' of the 186 figure slots, half of them, are now filled.
                        aStruct.BfcmBftePosAdj(30) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosAdj_31, 4)
                        ' This is the position released block in the HP layout. All 31 slots are
                        ' written, just as in the QDBI branch.
                        aStruct.BfcmBftePosRel(0) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_1, 4)
                        ' Index 1 of the HP released positions comes from _2. This block sits
                        ' between the adjustments and the assignments in both branches, so the two
                        ' branches load the six arrays in the same order.
                        aStruct.BfcmBftePosRel(1) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_2, 4)
                        aStruct.BfcmBftePosRel(2) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_3, 4)
                        aStruct.BfcmBftePosRel(3) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_4, 4)
                        aStruct.BfcmBftePosRel(4) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_5, 4)
                        aStruct.BfcmBftePosRel(5) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_6, 4)
                        aStruct.BfcmBftePosRel(6) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_7, 4)
                        aStruct.BfcmBftePosRel(7) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_8, 4)
                        aStruct.BfcmBftePosRel(8) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_9, 4)
                        aStruct.BfcmBftePosRel(9) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_10, 4)
                        aStruct.BfcmBftePosRel(10) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_11, 4)
                        aStruct.BfcmBftePosRel(11) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_12, 4)
                        aStruct.BfcmBftePosRel(12) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_13, 4)
                        aStruct.BfcmBftePosRel(13) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_14, 4)
                        aStruct.BfcmBftePosRel(14) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_15, 4)
                        ' Index 15 comes from _16. Index n here is paired with the QDBI line
                        ' writing BfcmBftePosRel(n), which reads the QDBI field with the same
                        ' suffix n + 1.
                        aStruct.BfcmBftePosRel(15) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_16, 4)
                        aStruct.BfcmBftePosRel(16) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_17, 4)
                        aStruct.BfcmBftePosRel(17) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_18, 4)
                        aStruct.BfcmBftePosRel(18) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_19, 4)
                        aStruct.BfcmBftePosRel(19) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_20, 4)
                        aStruct.BfcmBftePosRel(20) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_21, 4)
                        aStruct.BfcmBftePosRel(21) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_22, 4)
                        aStruct.BfcmBftePosRel(22) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_23, 4)
                        aStruct.BfcmBftePosRel(23) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_24, 4)
                        aStruct.BfcmBftePosRel(24) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_25, 4)
                        aStruct.BfcmBftePosRel(25) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_26, 4)
                        aStruct.BfcmBftePosRel(26) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_27, 4)
                        aStruct.BfcmBftePosRel(27) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_28, 4)
                        aStruct.BfcmBftePosRel(28) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_29, 4)
                        aStruct.BfcmBftePosRel(29) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_30, 4)
                        ' Index 30 comes from _31 and completes BfcmBftePosRel. 124 HP figure
                        ' slots are now filled.
                        aStruct.BfcmBftePosRel(30) = QSSHPNET.COMPToVar(sHPInt.BfcmBftePosRel_31, 4)
                        ' This is the assignments block in the HP layout. Keep it in step with the
                        ' QDBI assignments block so both layouts fill the same indexes.
                        aStruct.BfcmBfteAssign(0) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_1, 4)
                        ' Index 1 comes from _2. The assignments need nothing from the position
                        ' arrays loaded above. The only thing all HP blocks share is the sHPInt
                        ' parse made at the top of this branch.
                        aStruct.BfcmBfteAssign(1) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_2, 4)
                        aStruct.BfcmBfteAssign(2) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_3, 4)
                        aStruct.BfcmBfteAssign(3) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_4, 4)
                        aStruct.BfcmBfteAssign(4) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_5, 4)
                        aStruct.BfcmBfteAssign(5) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_6, 4)
                        aStruct.BfcmBfteAssign(6) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_7, 4)
                        aStruct.BfcmBfteAssign(7) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_8, 4)
                        aStruct.BfcmBfteAssign(8) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_9, 4)
                        aStruct.BfcmBfteAssign(9) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_10, 4)
                        aStruct.BfcmBfteAssign(10) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_11, 4)
                        aStruct.BfcmBfteAssign(11) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_12, 4)
                        aStruct.BfcmBfteAssign(12) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_13, 4)
                        aStruct.BfcmBfteAssign(13) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_14, 4)
                        aStruct.BfcmBfteAssign(14) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_15, 4)
                        aStruct.BfcmBfteAssign(15) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_16, 4)
                        ' Index 16 comes from _17. An exception here leaves sHPInt holding this
                        ' record's parse, because that assignment completed before any field was
                        ' read; only the half-built aStruct is dropped.
                        aStruct.BfcmBfteAssign(16) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_17, 4)
                        aStruct.BfcmBfteAssign(17) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_18, 4)
                        aStruct.BfcmBfteAssign(18) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_19, 4)
                        aStruct.BfcmBfteAssign(19) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_20, 4)
                        aStruct.BfcmBfteAssign(20) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_21, 4)
                        aStruct.BfcmBfteAssign(21) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_22, 4)
                        aStruct.BfcmBfteAssign(22) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_23, 4)
                        aStruct.BfcmBfteAssign(23) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_24, 4)
                        aStruct.BfcmBfteAssign(24) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_25, 4)
                        aStruct.BfcmBfteAssign(25) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_26, 4)
                        aStruct.BfcmBfteAssign(26) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_27, 4)
                        aStruct.BfcmBfteAssign(27) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_28, 4)
                        aStruct.BfcmBfteAssign(28) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_29, 4)
                        aStruct.BfcmBfteAssign(29) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_30, 4)
                        ' Index 30 comes from _31 and completes BfcmBfteAssign. 155 of 186 figure
                        ' slots are filled, and the adjustments block is the last.
                        aStruct.BfcmBfteAssign(30) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssign_31, 4)
                        ' This is the assignment adjustments block in the HP layout. With it, this
                        ' branch also writes 6 × 31 = 186 figures.
                        aStruct.BfcmBfteAssignAdj(0) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_1, 4)
                        ' Index 1 of the HP assignment adjustments comes from _2. Their count, 31,
                        ' matches every other figure block, so each of the six arrays in an HP
                        ' record has its slots 0 to 30 written from this record.
                        aStruct.BfcmBfteAssignAdj(1) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_2, 4)
                        aStruct.BfcmBfteAssignAdj(2) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_3, 4)
                        aStruct.BfcmBfteAssignAdj(3) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_4, 4)
                        aStruct.BfcmBfteAssignAdj(4) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_5, 4)
                        aStruct.BfcmBfteAssignAdj(5) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_6, 4)
                        aStruct.BfcmBfteAssignAdj(6) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_7, 4)
                        aStruct.BfcmBfteAssignAdj(7) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_8, 4)
                        aStruct.BfcmBfteAssignAdj(8) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_9, 4)
                        aStruct.BfcmBfteAssignAdj(9) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_10, 4)
                        aStruct.BfcmBfteAssignAdj(10) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_11, 4)
                        aStruct.BfcmBfteAssignAdj(11) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_12, 4)
                        aStruct.BfcmBfteAssignAdj(12) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_13, 4)
                        aStruct.BfcmBfteAssignAdj(13) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_14, 4)
                        aStruct.BfcmBfteAssignAdj(14) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_15, 4)
                        ' Index 15 comes from _16. The adjustment is kept apart from
                        ' BfcmBfteAssign(15); no line in the method adds the two.
                        aStruct.BfcmBfteAssignAdj(15) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_16, 4)
                        aStruct.BfcmBfteAssignAdj(16) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_17, 4)
                        aStruct.BfcmBfteAssignAdj(17) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_18, 4)
                        aStruct.BfcmBfteAssignAdj(18) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_19, 4)
                        aStruct.BfcmBfteAssignAdj(19) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_20, 4)
                        aStruct.BfcmBfteAssignAdj(20) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_21, 4)
                        aStruct.BfcmBfteAssignAdj(21) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_22, 4)
                        aStruct.BfcmBfteAssignAdj(22) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_23, 4)
                        aStruct.BfcmBfteAssignAdj(23) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_24, 4)
                        aStruct.BfcmBfteAssignAdj(24) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_25, 4)
                        aStruct.BfcmBfteAssignAdj(25) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_26, 4)
                        aStruct.BfcmBfteAssignAdj(26) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_27, 4)
                        aStruct.BfcmBfteAssignAdj(27) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_28, 4)
                        aStruct.BfcmBfteAssignAdj(28) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_29, 4)
                        aStruct.BfcmBfteAssignAdj(29) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_30, 4)
                        ' Index 30 comes from _31. This is the last figure load in the method, and
                        ' the count of HP figure slots written reaches 186.
                        aStruct.BfcmBfteAssignAdj(30) = QSSHPNET.COMPToVar(sHPInt.BfcmBfteAssignAdj_31, 4)
                        ' HPStrToVBStr is also the helper the HP branch used for district and year
                        ' at its start. In HP records the district, year and audit id therefore
                        ' all go through the same text conversion, while QDBI records share only
                        ' the audit id with it.
                        aStruct.BfcmAuditId = QSSHPNET.HPStrToVBStr(sHPInt.BfcmAuditId)
                        ' The audit date here goes through COMPToVBDate, while the QDBI branch
                        ' uses HPUnsignedNumToVBDate. Keep each helper with its own layout.
                        aStruct.BfcmAuditDate = QSSHPNET.COMPToVBDate(sHPInt.BfcmAuditDate)
                        ' The audit time is read as COMP with second argument 0. The QDBI branch
                        ' reads it as an unsigned number with the same argument.
                        aStruct.BfcmAuditTime = QSSHPNET.COMPToVar(sHPInt.BfcmAuditTime, 0)

                End Select

                ' aStruct is returned only after every field has been loaded without error. Any
                ' exception skips this line and goes to the Catch, so callers never receive a
                ' half-decoded record from this method.
                Return aStruct

            Catch ex As Exception
                ' MsgBox is modal, so the Throw below runs only after someone closes the dialog. A
                ' caller reading many records waits at each failing record until the dialog is
                ' dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  " & _
                               "message>" & ex.Message.ToString() & _
                               "<stacktrace>" & ex.StackTrace.ToString())
                ' The new ApplicationException is built without an InnerException, so the original
                ' exception type is lost. Callers can only catch ApplicationException, and the
                ' original message and stack trace survive only as text inside this message. Any
                ' failure in either branch ends here, whether it comes from parsing the record or
                ' from converting a single field, and no partly filled structure is ever returned.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  " & _
                               "message>" & ex.Message.ToString() & _
                               "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

#End Region 'Interface implementation

    End Structure

End Class
