' Builds one fixed-layout text record from this D_PC_ASN_HEADER value by copying each of its
' fields into one of two internal layout members and returning that member's AsString. Each field
' is converted by a QSSHPNET helper on the way. The format argument picks the layout: "QDBI" fills
' sQDBIInt, and every other value fills sHPInt, which has a different set of fields, widths and
' numeric encodings. String fields are right-padded to a fixed width, and a null string is
' replaced by spaces of that width, so the same helper call runs either way. Whichever layout
' member was filled keeps this call's values afterwards, and any failure is shown in a message box
' and rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports LorroZo.TELTANORDataBase
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_PC_ASN_HEADER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Serves as the interface's AsString for this structure. The string comes from whichever
        ''' layout member the format selects, never from the structure's own fields directly. The
        ''' method also has a side effect: the chosen layout member is overwritten with the current
        ''' field values before it is read.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' This is set only at the end of a successful Try block. Because both Catch blocks
            ' rethrow, the return at the bottom is reached only when one of the two branches has
            ' assigned it.
            Dim sFunctionResult As String
            Dim sDataFormatString As String
            ' The format is normalised before the comparison. For example, " qdbi " becomes "QDBI"
            ' and selects the first branch. "QDBI2", a null or any other text does not match and
            ' falls through to the second layout.
            sDataFormatString = Trim(UCase(DataFormatString))

            ' Only an exact match after normalising selects the QDBI layout. There is no separate
            ' check for unknown formats, so a misspelt format silently produces the other record
            ' layout rather than an error.
            If sDataFormatString = "QDBI" Then

                ' The Try covers every slot assignment. If any helper call or array index throws,
                ' the remaining slots are skipped, but the slots already assigned earlier in
                ' sQDBIInt keep their new values. The layout member can therefore be left partly
                ' updated after a failure.
                Try
                    ' Inside this With, names that start with a dot are members of the layout
                    ' being filled. Names that start with Me are this structure's own fields. Most
                    ' pairs share a name, which makes it easy to swap a source and a target by
                    ' mistake when editing.
                    With Me.sQDBIInt
                        'NOTE: It is to be used for QDBI.

                        If Not (Me.EohDiSsn Is Nothing) Then .EohDiSsn = QSSHPNET.InflateString(Me.EohDiSsn.PadRight(3), 3, "0", False).ToCharArray Else .EohDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        ' Numeric fields get no null guard. The value is passed straight to the
                        ' helper with the pair 9, 0, which is the same pair the other branch uses
                        ' for this field. Changing the pair changes the text produced for this
                        ' slot.
                        .EohSsn = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn, 9, 0).ToCharArray
                        ' The year uses a dedicated year helper at width 4 with "XXXX" as its
                        ' second argument, while the other layout sends only 2 characters through
                        ' the plain string helper. The unqualified EohYear on the right still
                        ' refers to this instance's field, because unqualified member names inside
                        ' a structure method resolve to Me.
                        If Not (Me.EohYear Is Nothing) Then .EohYear = QSSHPNET.VBStrToQDBIYear(EohYear.PadRight(4), "XXXX").ToCharArray Else .EohYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        .EohPositNo = QSSHPNET.VarToHPUnsignedNum(Me.EohPositNo, 6, 0).ToCharArray
                        ' In this layout, dates are converted with VBDateToHPUnsignedNum. The
                        ' other branch uses VBDateToCOMP for the audit and advance dates. That
                        ' branch keeps this helper only for the long-base and anniversary-base
                        ' dates.
                        .EohAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohAuditDate).ToCharArray
                        ' The audit time is treated as a plain number with the pair 8, 0. The
                        ' other layout sends the same field through VarToCOMP with the same pair,
                        ' so the two records encode it differently.
                        .EohAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.EohAuditTime, 8, 0).ToCharArray
                        ' The audit id is 8 wide here but 4 wide in the other layout. PadRight
                        ' only lengthens a string: "ABC" becomes "ABC" followed by five spaces,
                        ' while a ten-character id stays ten characters and reaches the helper
                        ' together with the width 8.
                        If Not (Me.EohAuditId Is Nothing) Then .EohAuditId = QSSHPNET.VBStrToHPStr(Me.EohAuditId.PadRight(8), 8).ToCharArray Else .EohAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        ' The sequence number has the same width, 2, in both layouts, so a change
                        ' to its width has to be made in both branches to keep the records alike.
                        If Not (Me.EohSeqNo Is Nothing) Then .EohSeqNo = QSSHPNET.VBStrToHPStr(Me.EohSeqNo.PadRight(2), 2).ToCharArray Else .EohSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        .EohAdvanceDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohAdvanceDate).ToCharArray
                        If Not (Me.EohSalarySched Is Nothing) Then .EohSalarySched = QSSHPNET.VBStrToHPStr(Me.EohSalarySched.PadRight(2), 2).ToCharArray Else .EohSalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' The range or class field is 4 wide in both branches, and so is the
                        ' advance range on the lines below. Every other schedule, step and type
                        ' field in this run is 2 wide, and each flag is 1 wide.
                        If Not (Me.EohRangeOrClass Is Nothing) Then .EohRangeOrClass = QSSHPNET.VBStrToHPStr(Me.EohRangeOrClass.PadRight(4), 4).ToCharArray Else .EohRangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not (Me.EohStep Is Nothing) Then .EohStep = QSSHPNET.VBStrToHPStr(Me.EohStep.PadRight(2), 2).ToCharArray Else .EohStep = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohAdvanceSched Is Nothing) Then .EohAdvanceSched = QSSHPNET.VBStrToHPStr(Me.EohAdvanceSched.PadRight(2), 2).ToCharArray Else .EohAdvanceSched = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohAdvanceRange Is Nothing) Then .EohAdvanceRange = QSSHPNET.VBStrToHPStr(Me.EohAdvanceRange.PadRight(4), 4).ToCharArray Else .EohAdvanceRange = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not (Me.EohAdvanceStep Is Nothing) Then .EohAdvanceStep = QSSHPNET.VBStrToHPStr(Me.EohAdvanceStep.PadRight(2), 2).ToCharArray Else .EohAdvanceStep = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohContractType Is Nothing) Then .EohContractType = QSSHPNET.VBStrToHPStr(Me.EohContractType.PadRight(2), 2).ToCharArray Else .EohContractType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohPrimePosFlag Is Nothing) Then .EohPrimePosFlag = QSSHPNET.VBStrToHPStr(Me.EohPrimePosFlag.PadRight(1), 1).ToCharArray Else .EohPrimePosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not (Me.EohBenefitsFlag Is Nothing) Then .EohBenefitsFlag = QSSHPNET.VBStrToHPStr(Me.EohBenefitsFlag.PadRight(1), 1).ToCharArray Else .EohBenefitsFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not (Me.EohSeniorityFlag Is Nothing) Then .EohSeniorityFlag = QSSHPNET.VBStrToHPStr(Me.EohSeniorityFlag.PadRight(2), 2).ToCharArray Else .EohSeniorityFlag = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohSchedEditFlag Is Nothing) Then .EohSchedEditFlag = QSSHPNET.VBStrToHPStr(Me.EohSchedEditFlag.PadRight(1), 1).ToCharArray Else .EohSchedEditFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not (Me.EohFrozenPlacement Is Nothing) Then .EohFrozenPlacement = QSSHPNET.VBStrToHPStr(Me.EohFrozenPlacement.PadRight(1), 1).ToCharArray Else .EohFrozenPlacement = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' Total seniority hours use the QDBI signed helper with the pair 5, 2. The
                        ' other layout passes the same pair to VarToCOMP3. These are the only two
                        ' slots in the file that go through a signed or COMP3 helper.
                        .EohTotSeniorityHrs = QSSHPNET.VarToQDBISignedNum(Me.EohTotSeniorityHrs, 5, 2).ToCharArray
                        If Not (Me.EohRateType Is Nothing) Then .EohRateType = QSSHPNET.VBStrToHPStr(Me.EohRateType.PadRight(2), 2).ToCharArray Else .EohRateType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' The work calendar is a plain unsigned number with 4, 0 here. The other
                        ' branch uses VarToCOMP with the same pair for it.
                        .EohWorkCalendar = QSSHPNET.VarToHPUnsignedNum(Me.EohWorkCalendar, 4, 0).ToCharArray
                        ' Salary years use the signed helper with 4, 2. EohSalYears is
                        ' unqualified, which in this structure method is the same as
                        ' Me.EohSalYears.
                        .EohSalYears = QSSHPNET.VarToQDBISignedNum(EohSalYears, 4, 2).ToCharArray
                        ' The 64 mask lines map array index i to layout member number i plus one.
                        ' EohBenMaskX(0) goes to _1 and EohBenMaskX(63) goes to _64. The array
                        ' must be non-null and hold at least 64 elements; otherwise indexing
                        ' throws and the Catch below reports it. A null element becomes a single
                        ' space.
                        If Me.EohBenMaskX(0) IsNot Nothing Then .EohBenMaskX_1 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(0).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(1) IsNot Nothing Then .EohBenMaskX_2 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(1).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(2) IsNot Nothing Then .EohBenMaskX_3 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(2).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(3) IsNot Nothing Then .EohBenMaskX_4 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(3).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(4) IsNot Nothing Then .EohBenMaskX_5 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(4).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_5 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(5) IsNot Nothing Then .EohBenMaskX_6 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(5).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_6 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(6) IsNot Nothing Then .EohBenMaskX_7 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(6).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_7 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(7) IsNot Nothing Then .EohBenMaskX_8 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(7).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_8 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(8) IsNot Nothing Then .EohBenMaskX_9 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(8).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_9 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(9) IsNot Nothing Then .EohBenMaskX_10 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(9).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_10 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(10) IsNot Nothing Then .EohBenMaskX_11 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(10).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_11 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(11) IsNot Nothing Then .EohBenMaskX_12 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(11).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_12 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(12) IsNot Nothing Then .EohBenMaskX_13 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(12).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_13 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' Each mask element is padded to one character but not shortened. An
                        ' element such as "AB" therefore reaches the helper as two characters
                        ' together with the width 1.
                        If Me.EohBenMaskX(13) IsNot Nothing Then .EohBenMaskX_14 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(13).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_14 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(14) IsNot Nothing Then .EohBenMaskX_15 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(14).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_15 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(15) IsNot Nothing Then .EohBenMaskX_16 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(15).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_16 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(16) IsNot Nothing Then .EohBenMaskX_17 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(16).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_17 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(17) IsNot Nothing Then .EohBenMaskX_18 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(17).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_18 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(18) IsNot Nothing Then .EohBenMaskX_19 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(18).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_19 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(19) IsNot Nothing Then .EohBenMaskX_20 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(19).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_20 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(20) IsNot Nothing Then .EohBenMaskX_21 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(20).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_21 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(21) IsNot Nothing Then .EohBenMaskX_22 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(21).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_22 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(22) IsNot Nothing Then .EohBenMaskX_23 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(22).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_23 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(23) IsNot Nothing Then .EohBenMaskX_24 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(23).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_24 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(24) IsNot Nothing Then .EohBenMaskX_25 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(24).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_25 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(25) IsNot Nothing Then .EohBenMaskX_26 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(25).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_26 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(26) IsNot Nothing Then .EohBenMaskX_27 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(26).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_27 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(27) IsNot Nothing Then .EohBenMaskX_28 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(27).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_28 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(28) IsNot Nothing Then .EohBenMaskX_29 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(28).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_29 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(29) IsNot Nothing Then .EohBenMaskX_30 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(29).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_30 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(30) IsNot Nothing Then .EohBenMaskX_31 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(30).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_31 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(31) IsNot Nothing Then .EohBenMaskX_32 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(31).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_32 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(32) IsNot Nothing Then .EohBenMaskX_33 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(32).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_33 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(33) IsNot Nothing Then .EohBenMaskX_34 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(33).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_34 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(34) IsNot Nothing Then .EohBenMaskX_35 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(34).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_35 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(35) IsNot Nothing Then .EohBenMaskX_36 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(35).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_36 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(36) IsNot Nothing Then .EohBenMaskX_37 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(36).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_37 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(37) IsNot Nothing Then .EohBenMaskX_38 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(37).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_38 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(38) IsNot Nothing Then .EohBenMaskX_39 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(38).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_39 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(39) IsNot Nothing Then .EohBenMaskX_40 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(39).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_40 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(40) IsNot Nothing Then .EohBenMaskX_41 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(40).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_41 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(41) IsNot Nothing Then .EohBenMaskX_42 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(41).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_42 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(42) IsNot Nothing Then .EohBenMaskX_43 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(42).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_43 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(43) IsNot Nothing Then .EohBenMaskX_44 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(43).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_44 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(44) IsNot Nothing Then .EohBenMaskX_45 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(44).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_45 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(45) IsNot Nothing Then .EohBenMaskX_46 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(45).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_46 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(46) IsNot Nothing Then .EohBenMaskX_47 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(46).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_47 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(47) IsNot Nothing Then .EohBenMaskX_48 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(47).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_48 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(48) IsNot Nothing Then .EohBenMaskX_49 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(48).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_49 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(49) IsNot Nothing Then .EohBenMaskX_50 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(49).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_50 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(50) IsNot Nothing Then .EohBenMaskX_51 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(50).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_51 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(51) IsNot Nothing Then .EohBenMaskX_52 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(51).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_52 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(52) IsNot Nothing Then .EohBenMaskX_53 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(52).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_53 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(53) IsNot Nothing Then .EohBenMaskX_54 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(53).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_54 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(54) IsNot Nothing Then .EohBenMaskX_55 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(54).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_55 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(55) IsNot Nothing Then .EohBenMaskX_56 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(55).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_56 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(56) IsNot Nothing Then .EohBenMaskX_57 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(56).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_57 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(57) IsNot Nothing Then .EohBenMaskX_58 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(57).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_58 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(58) IsNot Nothing Then .EohBenMaskX_59 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(58).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_59 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(59) IsNot Nothing Then .EohBenMaskX_60 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(59).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_60 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(60) IsNot Nothing Then .EohBenMaskX_61 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(60).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_61 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(61) IsNot Nothing Then .EohBenMaskX_62 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(61).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_62 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(62) IsNot Nothing Then .EohBenMaskX_63 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(62).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_63 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' Index 63 is the last element read. Any array elements beyond it never
                        ' reach the record.
                        If Me.EohBenMaskX(63) IsNot Nothing Then .EohBenMaskX_64 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(63).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_64 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' Both base dates use the same unsigned date helper in both branches. They
                        ' are the only date fields whose encoding does not differ between the two
                        ' layouts.
                        .EohLongBaseDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohLongBaseDate).ToCharArray
                        .EohAnnvBaseDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohAnnvBaseDate).ToCharArray
                        ' From here to the end of this block, the seniority date, status, contract
                        ' number, location, calendar and the two calendar flags are set only in
                        ' the QDBI layout. The other branch has none of these and instead ends
                        ' with a 52-character EohRfu slot.
                        .EohSeniorityDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohSeniorityDate).ToCharArray
                        ' Status is the widest plain string slot in this layout, at 6 characters;
                        ' a null status becomes six spaces.
                        If Not (Me.EohStatus Is Nothing) Then .EohStatus = QSSHPNET.VBStrToHPStr(Me.EohStatus.PadRight(6), 6).ToCharArray Else .EohStatus = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not (Me.EohContractNo Is Nothing) Then .EohContractNo = QSSHPNET.VBStrToHPStr(Me.EohContractNo.PadRight(2), 2).ToCharArray Else .EohContractNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' The location and the calendar on the next line both use the unsigned
                        ' helper with 4, 0, the same pair used for EohWorkCalendar above.
                        .EohAbtLocation = QSSHPNET.VarToHPUnsignedNum(Me.EohAbtLocation, 4, 0).ToCharArray
                        .EohAbtWorkCalendar = QSSHPNET.VarToHPUnsignedNum(Me.EohAbtWorkCalendar, 4, 0).ToCharArray
                        ' The IsNot form used on these two flag lines behaves exactly like the Not
                        ' (... Is Nothing) form used on the earlier lines.
                        If Me.EohWorkCalendarFlag IsNot Nothing Then .EohWorkCalendarFlag = QSSHPNET.VBStrToHPStr(Me.EohWorkCalendarFlag.PadRight(1), 1).ToCharArray() Else .EohWorkCalendarFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohAbtWorkCalendarFlag IsNot Nothing Then .EohAbtWorkCalendarFlag = QSSHPNET.VBStrToHPStr(Me.EohAbtWorkCalendarFlag.PadRight(1), 1).ToCharArray() Else .EohAbtWorkCalendarFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray

                        ' The result is read only after every slot has been assigned. Each
                        ' statement above writes a different member, so reordering them does not
                        ' change what AsString returns, as long as this read stays last.
                        sFunctionResult = Me.sQDBIInt.AsString

                    End With
                Catch ex As Exception
                    ' The message box is modal, so the rethrow on the next line happens only after
                    ' the user dismisses it. The text names the class and structure and includes
                    ' the caught exception's message and stack trace.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER." & "  " & "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only text. The caught exception is not attached as
                    ' an inner exception, so callers always see an ApplicationException whatever
                    ' the original type was.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER." & "  " & "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                Try
                    ' This layout is used for every format other than "QDBI". It fills sHPInt and
                    ' includes several key slots that the QDBI layout does not have.
                    With Me.sHPInt
                        'NOTE: It is to be used for MPE/iX systems.

                        If Not (Me.Eohdissn Is Nothing) Then .EohDiSsn = QSSHPNET.VBStrToHPStr(Me.EohDiSsn.PadRight(2), 2).ToCharArray Else .EohDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' EohSsn0, EohSsn10 and EohSsn20 each take one digit slot with the pair 1,
                        ' 0, and the matching SSN slots take 9, 0. Every one of these slots is
                        ' filled from its own member; none is copied from another. Each must
                        ' therefore be set on the structure separately, or it goes out with
                        ' whatever value it holds.
                        .EohSsn0 = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn0, 1, 0).ToCharArray
                        .EohSsn = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn, 9, 0).ToCharArray
                        ' EohDist and EohDist2 are separate 2-wide slots with their own null
                        ' handling. A null in either becomes two spaces, independently of the
                        ' other.
                        If Not (Me.Eohdist Is Nothing) Then .EohDist = QSSHPNET.VBStrToHPStr(Me.EohDist.PadRight(2), 2).ToCharArray Else .EohDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        .EohSsn10 = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn10, 1, 0).ToCharArray
                        .EohSsn1 = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn1, 9, 0).ToCharArray
                        ' In this layout the year is only 2 wide and goes through the plain string
                        ' helper. A four-character year keeps all four characters after PadRight
                        ' and reaches the helper with the width 2.
                        If Not (Me.EohYear Is Nothing) Then .EohYear = QSSHPNET.VBStrToHPStr(Me.EohYear.PadRight(2), 2).ToCharArray Else .EohYear = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        .EohPositNo = QSSHPNET.VarToHPUnsignedNum(Me.EohPositNo, 6, 0).ToCharArray
                        ' EohDiNo and EohYrNo are 2-wide string slots, and EohPositionNo below is
                        ' a separate numeric slot with 6, 0, alongside EohPositNo above. Both
                        ' position fields are written, each from its own member.
                        If Not (Me.Eohdino Is Nothing) Then .EohDiNo = QSSHPNET.VBStrToHPStr(Me.EohDiNo.PadRight(2), 2).ToCharArray Else .EohDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.Eohyrno Is Nothing) Then .EohYrNo = QSSHPNET.VBStrToHPStr(Me.EohYrNo.PadRight(2), 2).ToCharArray Else .EohYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        .EohPositionNo = QSSHPNET.VarToHPUnsignedNum(Me.EohPositionNo, 6, 0).ToCharArray
                        If Not (Me.Eohdist2 Is Nothing) Then .EohDist2 = QSSHPNET.VBStrToHPStr(Me.EohDist2.PadRight(2), 2).ToCharArray Else .EohDist2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        .EohSsn20 = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn20, 1, 0).ToCharArray
                        .EohSsn2 = QSSHPNET.VarToHPUnsignedNum(Me.EohSsn2, 9, 0).ToCharArray
                        If Not (Me.EohYear2 Is Nothing) Then .EohYear2 = QSSHPNET.VBStrToHPStr(Me.EohYear2.PadRight(2), 2).ToCharArray Else .EohYear2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' The audit date uses VBDateToCOMP and the audit time uses VarToCOMP with
                        ' 8, 0, whereas the QDBI branch uses the unsigned helpers for both.
                        .EohAuditDate = QSSHPNET.VBDateToCOMP(Me.EohAuditDate).ToCharArray
                        .EohAuditTime = QSSHPNET.VarToCOMP(Me.EohAuditTime, 8, 0).ToCharArray
                        ' The audit id is 4 wide in this layout, half the QDBI width. An
                        ' 8-character id keeps its full length after PadRight and reaches the
                        ' helper with the width 4.
                        If Not (Me.EohAuditId Is Nothing) Then .EohAuditId = QSSHPNET.VBStrToHPStr(Me.EohAuditId.PadRight(4), 4).ToCharArray Else .EohAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not (Me.EohSeqNo Is Nothing) Then .EohSeqNo = QSSHPNET.VBStrToHPStr(Me.EohSeqNo.PadRight(2), 2).ToCharArray Else .EohSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' The advance date is the second field in this branch converted with
                        ' VBDateToCOMP. The later base dates are not.
                        .EohAdvanceDate = QSSHPNET.VBDateToCOMP(Me.EohAdvanceDate).ToCharArray
                        If Not (Me.EohSalarySched Is Nothing) Then .EohSalarySched = QSSHPNET.VBStrToHPStr(Me.EohSalarySched.PadRight(2), 2).ToCharArray Else .EohSalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohRangeOrClass Is Nothing) Then .EohRangeOrClass = QSSHPNET.VBStrToHPStr(Me.EohRangeOrClass.PadRight(4), 4).ToCharArray Else .EohRangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not (Me.EohStep Is Nothing) Then .EohStep = QSSHPNET.VBStrToHPStr(Me.EohStep.PadRight(2), 2).ToCharArray Else .EohStep = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohAdvanceSched Is Nothing) Then .EohAdvanceSched = QSSHPNET.VBStrToHPStr(Me.EohAdvanceSched.PadRight(2), 2).ToCharArray Else .EohAdvanceSched = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohAdvanceRange Is Nothing) Then .EohAdvanceRange = QSSHPNET.VBStrToHPStr(Me.EohAdvanceRange.PadRight(4), 4).ToCharArray Else .EohAdvanceRange = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not (Me.EohAdvanceStep Is Nothing) Then .EohAdvanceStep = QSSHPNET.VBStrToHPStr(Me.EohAdvanceStep.PadRight(2), 2).ToCharArray Else .EohAdvanceStep = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohContractType Is Nothing) Then .EohContractType = QSSHPNET.VBStrToHPStr(Me.EohContractType.PadRight(2), 2).ToCharArray Else .EohContractType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohPrimePosFlag Is Nothing) Then .EohPrimePosFlag = QSSHPNET.VBStrToHPStr(Me.EohPrimePosFlag.PadRight(1), 1).ToCharArray Else .EohPrimePosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not (Me.EohBenefitsFlag Is Nothing) Then .EohBenefitsFlag = QSSHPNET.VBStrToHPStr(Me.EohBenefitsFlag.PadRight(1), 1).ToCharArray Else .EohBenefitsFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not (Me.EohSeniorityFlag Is Nothing) Then .EohSeniorityFlag = QSSHPNET.VBStrToHPStr(Me.EohSeniorityFlag.PadRight(2), 2).ToCharArray Else .EohSeniorityFlag = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not (Me.EohSchedEditFlag Is Nothing) Then .EohSchedEditFlag = QSSHPNET.VBStrToHPStr(Me.EohSchedEditFlag.PadRight(1), 1).ToCharArray Else .EohSchedEditFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not (Me.EohFrozenPlacement Is Nothing) Then .EohFrozenPlacement = QSSHPNET.VBStrToHPStr(Me.EohFrozenPlacement.PadRight(1), 1).ToCharArray Else .EohFrozenPlacement = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' This is the only COMP3 conversion in the file. It uses the same 5, 2
                        ' pair that the QDBI branch passes to its signed helper.
                        .EohTotSeniorityHrs = QSSHPNET.VarToCOMP3(Me.EohTotSeniorityHrs, 5, 2).ToCharArray
                        If Not (Me.EohRateType Is Nothing) Then .EohRateType = QSSHPNET.VBStrToHPStr(Me.EohRateType.PadRight(2), 2).ToCharArray Else .EohRateType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        .EohWorkCalendar = QSSHPNET.VarToCOMP(Me.EohWorkCalendar, 4, 0).ToCharArray
                        ' Salary years go through VarToCOMP with 4, 2, the only COMP call here
                        ' with a second argument other than 0.
                        .EohSalYears = QSSHPNET.VarToCOMP(EohSalYears, 4, 2).ToCharArray
                        ' The mask mapping is the same as in the QDBI branch: index i fills member
                        ' _ i plus one, with the same requirement of a non-null array of at least
                        ' 64 elements and a space for each null element.
                        If Me.EohBenMaskX(0) IsNot Nothing Then .EohBenMaskX_1 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(0).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(1) IsNot Nothing Then .EohBenMaskX_2 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(1).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(2) IsNot Nothing Then .EohBenMaskX_3 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(2).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(3) IsNot Nothing Then .EohBenMaskX_4 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(3).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_4 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(4) IsNot Nothing Then .EohBenMaskX_5 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(4).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_5 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(5) IsNot Nothing Then .EohBenMaskX_6 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(5).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_6 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(6) IsNot Nothing Then .EohBenMaskX_7 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(6).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_7 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(7) IsNot Nothing Then .EohBenMaskX_8 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(7).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_8 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(8) IsNot Nothing Then .EohBenMaskX_9 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(8).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_9 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(9) IsNot Nothing Then .EohBenMaskX_10 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(9).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_10 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(10) IsNot Nothing Then .EohBenMaskX_11 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(10).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_11 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(11) IsNot Nothing Then .EohBenMaskX_12 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(11).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_12 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(12) IsNot Nothing Then .EohBenMaskX_13 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(12).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_13 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(13) IsNot Nothing Then .EohBenMaskX_14 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(13).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_14 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(14) IsNot Nothing Then .EohBenMaskX_15 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(14).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_15 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(15) IsNot Nothing Then .EohBenMaskX_16 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(15).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_16 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(16) IsNot Nothing Then .EohBenMaskX_17 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(16).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_17 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(17) IsNot Nothing Then .EohBenMaskX_18 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(17).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_18 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(18) IsNot Nothing Then .EohBenMaskX_19 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(18).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_19 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(19) IsNot Nothing Then .EohBenMaskX_20 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(19).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_20 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(20) IsNot Nothing Then .EohBenMaskX_21 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(20).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_21 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(21) IsNot Nothing Then .EohBenMaskX_22 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(21).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_22 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(22) IsNot Nothing Then .EohBenMaskX_23 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(22).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_23 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(23) IsNot Nothing Then .EohBenMaskX_24 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(23).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_24 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(24) IsNot Nothing Then .EohBenMaskX_25 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(24).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_25 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(25) IsNot Nothing Then .EohBenMaskX_26 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(25).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_26 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(26) IsNot Nothing Then .EohBenMaskX_27 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(26).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_27 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(27) IsNot Nothing Then .EohBenMaskX_28 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(27).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_28 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(28) IsNot Nothing Then .EohBenMaskX_29 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(28).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_29 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(29) IsNot Nothing Then .EohBenMaskX_30 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(29).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_30 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(30) IsNot Nothing Then .EohBenMaskX_31 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(30).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_31 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(31) IsNot Nothing Then .EohBenMaskX_32 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(31).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_32 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(32) IsNot Nothing Then .EohBenMaskX_33 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(32).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_33 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(33) IsNot Nothing Then .EohBenMaskX_34 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(33).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_34 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(34) IsNot Nothing Then .EohBenMaskX_35 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(34).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_35 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(35) IsNot Nothing Then .EohBenMaskX_36 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(35).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_36 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(36) IsNot Nothing Then .EohBenMaskX_37 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(36).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_37 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(37) IsNot Nothing Then .EohBenMaskX_38 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(37).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_38 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(38) IsNot Nothing Then .EohBenMaskX_39 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(38).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_39 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(39) IsNot Nothing Then .EohBenMaskX_40 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(39).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_40 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(40) IsNot Nothing Then .EohBenMaskX_41 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(40).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_41 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(41) IsNot Nothing Then .EohBenMaskX_42 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(41).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_42 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(42) IsNot Nothing Then .EohBenMaskX_43 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(42).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_43 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(43) IsNot Nothing Then .EohBenMaskX_44 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(43).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_44 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(44) IsNot Nothing Then .EohBenMaskX_45 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(44).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_45 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(45) IsNot Nothing Then .EohBenMaskX_46 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(45).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_46 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(46) IsNot Nothing Then .EohBenMaskX_47 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(46).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_47 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(47) IsNot Nothing Then .EohBenMaskX_48 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(47).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_48 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(48) IsNot Nothing Then .EohBenMaskX_49 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(48).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_49 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(49) IsNot Nothing Then .EohBenMaskX_50 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(49).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_50 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(50) IsNot Nothing Then .EohBenMaskX_51 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(50).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_51 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(51) IsNot Nothing Then .EohBenMaskX_52 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(51).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_52 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(52) IsNot Nothing Then .EohBenMaskX_53 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(52).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_53 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(53) IsNot Nothing Then .EohBenMaskX_54 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(53).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_54 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(54) IsNot Nothing Then .EohBenMaskX_55 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(54).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_55 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(55) IsNot Nothing Then .EohBenMaskX_56 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(55).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_56 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(56) IsNot Nothing Then .EohBenMaskX_57 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(56).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_57 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(57) IsNot Nothing Then .EohBenMaskX_58 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(57).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_58 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(58) IsNot Nothing Then .EohBenMaskX_59 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(58).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_59 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(59) IsNot Nothing Then .EohBenMaskX_60 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(59).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_60 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(60) IsNot Nothing Then .EohBenMaskX_61 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(60).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_61 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(61) IsNot Nothing Then .EohBenMaskX_62 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(61).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_62 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Me.EohBenMaskX(62) IsNot Nothing Then .EohBenMaskX_63 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(62).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_63 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' This is the last mask slot. As in the other branch, elements after index
                        ' 63 are ignored.
                        If Me.EohBenMaskX(63) IsNot Nothing Then .EohBenMaskX_64 = QSSHPNET.VBStrToHPStr(Me.EohBenMaskX(63).PadRight(1), 1).ToCharArray() Else .EohBenMaskX_64 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' Unlike the audit and advance dates in this branch, both base dates still
                        ' use VBDateToHPUnsignedNum, the same helper the QDBI layout uses.
                        .EohLongBaseDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohLongBaseDate).ToCharArray
                        .EohAnnvBaseDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EohAnnvBaseDate).ToCharArray
                        ' EohRfu exists only in this layout and is the widest slot at 52
                        ' characters. When the member is null, 52 spaces go through the helper, so
                        ' the slot is still filled.
                        If Not (Me.EohRfu Is Nothing) Then .EohRfu = QSSHPNET.VBStrToHPStr(Me.EohRfu.PadRight(52), 52).ToCharArray Else .EohRfu = QSSHPNET.VBStrToHPStr(Space(52), 52).ToCharArray
                        ' The result comes from sHPInt after all its slots are assigned. sQDBIInt
                        ' is not touched on this path and keeps whatever an earlier QDBI call left
                        ' in it.
                        sFunctionResult = Me.sHPInt.AsString

                    End With
                Catch ex As Exception
                    ' The reporting text is identical to the QDBI branch, so the message alone
                    ' does not show which layout was being built; the stack trace is the only
                    ' clue.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER." & "  " & "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    ' As in the other branch, the rethrown ApplicationException replaces the
                    ' original exception and keeps only its message and stack trace as text.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER." & "  " & "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' Assigning to the function name sets the return value. This line runs only after one
            ' branch has completed without an exception.
            AsString = sFunctionResult

        End Function

    End Structure

End Class
