' Builds an M_EVAL_SCHEDULE value from one fixed-layout text record, picking one of two source
' layouts from a format code. The text is first parsed into a raw record (sQDBIInt when the code
' is "QDBI", sHPInt for anything else). Each of that record's character fields is then turned into
' a String and decoded by a QSSHPNET helper into the matching typed field of a fresh instance.
' Both branches fill the same set of fields. They differ only in the helpers used for Dist, the
' block-out arrays and the two audit timestamp fields. Any failure shows a message box and is then
' rethrown as an ApplicationException carrying the original text.
Imports System
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_EVAL_SCHEDULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Returns a new, fully populated value rather than changing the instance it is called on.
        ''' It does overwrite that instance's sQDBIInt or sHPInt field with the parsed raw record,
        ''' so after a call the caller's copy still holds the undecoded layout of the last string
        ''' converted. DataFormatString only chooses the layout, and str must match that layout.
        ''' Both are passed straight to the raw record's own FromString, so a string of the wrong
        ''' shape fails there or decodes into wrong values.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_EVAL_SCHEDULE
            ' Every step below runs inside this block, so a failure in parsing, in any helper or
            ' in any Integer conversion ends in the same report-and-rethrow path at the bottom,
            ' and no partly filled value is returned.
            Try
                ' retVal is a separate instance built through the constructor that takes one
                ' argument. The indexed assignments further down need its BlockOutBeg, BlockOutEnd
                ' and BlockOutSkipWeeks arrays to exist with at least 20 slots (indexes 0 to 19).
                ' If they don't, the first indexed write throws and the Catch reports it.
                Dim retVal As New M_EVAL_SCHEDULE(Nothing)

                ' The code is upper-cased and trimmed before matching, so "qdbi", " QDBI " and
                ' "Qdbi" all select the first branch. Any other text, an empty string or Nothing
                ' falls through to the Case Else layout, so there is no error for an unknown
                ' format code.
                Select Case Trim(UCase(DataFormatString))
                    ' In this layout, every numeric field, including the block-out arrays and the
                    ' audit time, goes through HPUnsignedNumToVar. The audit date uses
                    ' HPUnsignedNumToVBDate.
                    Case "QDBI"
                        ' Parses the whole record once into the structure's own sQDBIInt field.
                        ' Every line below reads its character-array members, so this assignment
                        ' must come first.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Dist is the only text field in this branch that is not decoded with
                        ' HPStrToVBStr. Instead it goes through DeflateString with the fixed
                        ' arguments 2, "0" and True. The Case Else branch decodes the same field
                        ' with HPStrToVBStr, so the two layouts can give differently shaped Dist
                        ' values for the same code.
                        retVal.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        ' Code, Name, NameAbbr and later AuditId are each copied out of a
                        ' character array into a String and decoded by HPStrToVBStr. The result is
                        ' stored as-is with no length check.
                        retVal.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        retVal.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        retVal.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        ' The four ProbRev and four RegRev values use HPUnsignedNumToVar in both
                        ' layouts, with a second argument of 0. CType then converts the helper's
                        ' result to Integer. If that result lies outside the Integer range or
                        ' cannot be converted, an exception is raised and handled by the Catch.
                        retVal.ProbRev1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ProbRev1), 0), Integer)
                        retVal.ProbRev2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ProbRev2), 0), Integer)
                        retVal.ProbRev3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ProbRev3), 0), Integer)
                        retVal.ProbRev4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ProbRev4), 0), Integer)
                        retVal.RegRev1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RegRev1), 0), Integer)
                        retVal.RegRev2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RegRev2), 0), Integer)
                        retVal.RegRev3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RegRev3), 0), Integer)
                        retVal.RegRev4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RegRev4), 0), Integer)
                        ' The raw record holds twenty separately named members, numbered from 1,
                        ' and they are packed into a zero-based array here. For example,
                        ' BlockOutBeg_1 goes to index 0 and BlockOutBeg_20 to index 19. Adding or
                        ' removing a slot means changing the raw record, this block and the
                        ' matching block in Case Else together.
                        retVal.BlockOutBeg(0) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_1), 0), Integer)
                        retVal.BlockOutBeg(1) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_2), 0), Integer)
                        retVal.BlockOutBeg(2) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_3), 0), Integer)
                        retVal.BlockOutBeg(3) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_4), 0), Integer)
                        retVal.BlockOutBeg(4) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_5), 0), Integer)
                        retVal.BlockOutBeg(5) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_6), 0), Integer)
                        retVal.BlockOutBeg(6) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_7), 0), Integer)
                        retVal.BlockOutBeg(7) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_8), 0), Integer)
                        retVal.BlockOutBeg(8) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_9), 0), Integer)
                        retVal.BlockOutBeg(9) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_10), 0), Integer)
                        retVal.BlockOutBeg(10) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_11), 0), Integer)
                        retVal.BlockOutBeg(11) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_12), 0), Integer)
                        retVal.BlockOutBeg(12) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_13), 0), Integer)
                        retVal.BlockOutBeg(13) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_14), 0), Integer)
                        retVal.BlockOutBeg(14) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_15), 0), Integer)
                        retVal.BlockOutBeg(15) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_16), 0), Integer)
                        retVal.BlockOutBeg(16) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_17), 0), Integer)
                        retVal.BlockOutBeg(17) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_18), 0), Integer)
                        retVal.BlockOutBeg(18) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_19), 0), Integer)
                        retVal.BlockOutBeg(19) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutBeg_20), 0), Integer)
                        ' BlockOutEnd follows the same rule of member number minus one for the
                        ' index. Slot n of BlockOutEnd is decoded from the same position in the
                        ' record as slot n of BlockOutBeg, so the two arrays stay paired by index.
                        retVal.BlockOutEnd(0) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_1), 0), Integer)
                        retVal.BlockOutEnd(1) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_2), 0), Integer)
                        retVal.BlockOutEnd(2) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_3), 0), Integer)
                        retVal.BlockOutEnd(3) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_4), 0), Integer)
                        retVal.BlockOutEnd(4) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_5), 0), Integer)
                        retVal.BlockOutEnd(5) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_6), 0), Integer)
                        retVal.BlockOutEnd(6) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_7), 0), Integer)
                        retVal.BlockOutEnd(7) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_8), 0), Integer)
                        retVal.BlockOutEnd(8) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_9), 0), Integer)
                        retVal.BlockOutEnd(9) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_10), 0), Integer)
                        retVal.BlockOutEnd(10) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_11), 0), Integer)
                        retVal.BlockOutEnd(11) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_12), 0), Integer)
                        retVal.BlockOutEnd(12) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_13), 0), Integer)
                        retVal.BlockOutEnd(13) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_14), 0), Integer)
                        retVal.BlockOutEnd(14) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_15), 0), Integer)
                        retVal.BlockOutEnd(15) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_16), 0), Integer)
                        retVal.BlockOutEnd(16) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_17), 0), Integer)
                        retVal.BlockOutEnd(17) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_18), 0), Integer)
                        retVal.BlockOutEnd(18) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_19), 0), Integer)
                        retVal.BlockOutEnd(19) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutEnd_20), 0), Integer)
                        ' The third parallel array, BlockOutSkipWeeks, is filled the same way.
                        ' Index i in all three arrays comes from members numbered i + 1 of the raw
                        ' record.
                        retVal.BlockOutSkipWeeks(0) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_1), 0), Integer)
                        retVal.BlockOutSkipWeeks(1) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_2), 0), Integer)
                        retVal.BlockOutSkipWeeks(2) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_3), 0), Integer)
                        retVal.BlockOutSkipWeeks(3) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_4), 0), Integer)
                        retVal.BlockOutSkipWeeks(4) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_5), 0), Integer)
                        retVal.BlockOutSkipWeeks(5) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_6), 0), Integer)
                        retVal.BlockOutSkipWeeks(6) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_7), 0), Integer)
                        retVal.BlockOutSkipWeeks(7) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_8), 0), Integer)
                        retVal.BlockOutSkipWeeks(8) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_9), 0), Integer)
                        retVal.BlockOutSkipWeeks(9) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_10), 0), Integer)
                        retVal.BlockOutSkipWeeks(10) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_11), 0), Integer)
                        retVal.BlockOutSkipWeeks(11) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_12), 0), Integer)
                        retVal.BlockOutSkipWeeks(12) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_13), 0), Integer)
                        retVal.BlockOutSkipWeeks(13) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_14), 0), Integer)
                        retVal.BlockOutSkipWeeks(14) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_15), 0), Integer)
                        retVal.BlockOutSkipWeeks(15) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_16), 0), Integer)
                        retVal.BlockOutSkipWeeks(16) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_17), 0), Integer)
                        retVal.BlockOutSkipWeeks(17) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_18), 0), Integer)
                        retVal.BlockOutSkipWeeks(18) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_19), 0), Integer)
                        retVal.BlockOutSkipWeeks(19) = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BlockOutSkipWeeks_20), 0), Integer)
                        ' AuditId is decoded as text just like Code and Name. AuditDate uses the
                        ' date helper for this layout, while AuditTime stays an Integer produced
                        ' by the numeric helper.
                        retVal.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The date comes straight from HPUnsignedNumToVBDate, with no CType around
                        ' it, so whatever type that helper returns is assigned directly to
                        ' AuditDate.
                        retVal.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' The time is stored as a plain Integer, not as part of AuditDate. Callers
                        ' that need a single moment must combine the two fields themselves.
                        retVal.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)
                    ' This branch is reached for every format code other than "QDBI". Its text
                    ' fields are decoded the same way as above. Its block-out arrays and audit
                    ' fields use the COMP helpers instead of the HPUnsigned ones.
                    Case Else
                        ' Parses into the structure's sHPInt field instead, which has its own
                        ' layout. The members read below must exist on that type with the same
                        ' names used in the QDBI branch.
                        sHPInt = sHPInt.FromString(str)
                        ' Unlike the QDBI branch, Dist here is decoded with HPStrToVBStr like the
                        ' other text fields, with no extra arguments.
                        retVal.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        retVal.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        retVal.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        retVal.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        ' The ProbRev and RegRev fields still use HPUnsignedNumToVar in this
                        ' layout. Only the block-out and audit fields below switch to COMPToVar.
                        retVal.ProbRev1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ProbRev1), 0), Integer)
                        retVal.ProbRev2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ProbRev2), 0), Integer)
                        retVal.ProbRev3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ProbRev3), 0), Integer)
                        retVal.ProbRev4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ProbRev4), 0), Integer)
                        retVal.RegRev1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.RegRev1), 0), Integer)
                        retVal.RegRev2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.RegRev2), 0), Integer)
                        retVal.RegRev3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.RegRev3), 0), Integer)
                        retVal.RegRev4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.RegRev4), 0), Integer)
                        ' The block-out begin values are read with COMPToVar instead of
                        ' HPUnsignedNumToVar, with the same second argument of 0 and the same
                        ' conversion to Integer. Index mapping is unchanged: BlockOutBeg_k lands
                        ' at index k - 1.
                        retVal.BlockOutBeg(0) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_1), 0), Integer)
                        retVal.BlockOutBeg(1) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_2), 0), Integer)
                        retVal.BlockOutBeg(2) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_3), 0), Integer)
                        retVal.BlockOutBeg(3) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_4), 0), Integer)
                        retVal.BlockOutBeg(4) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_5), 0), Integer)
                        retVal.BlockOutBeg(5) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_6), 0), Integer)
                        retVal.BlockOutBeg(6) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_7), 0), Integer)
                        retVal.BlockOutBeg(7) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_8), 0), Integer)
                        retVal.BlockOutBeg(8) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_9), 0), Integer)
                        retVal.BlockOutBeg(9) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_10), 0), Integer)
                        retVal.BlockOutBeg(10) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_11), 0), Integer)
                        retVal.BlockOutBeg(11) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_12), 0), Integer)
                        retVal.BlockOutBeg(12) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_13), 0), Integer)
                        retVal.BlockOutBeg(13) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_14), 0), Integer)
                        retVal.BlockOutBeg(14) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_15), 0), Integer)
                        retVal.BlockOutBeg(15) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_16), 0), Integer)
                        retVal.BlockOutBeg(16) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_17), 0), Integer)
                        retVal.BlockOutBeg(17) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_18), 0), Integer)
                        retVal.BlockOutBeg(18) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_19), 0), Integer)
                        retVal.BlockOutBeg(19) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutBeg_20), 0), Integer)
                        ' End values use COMPToVar as well, keeping index n aligned with
                        ' BlockOutBeg(n).
                        retVal.BlockOutEnd(0) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_1), 0), Integer)
                        retVal.BlockOutEnd(1) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_2), 0), Integer)
                        retVal.BlockOutEnd(2) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_3), 0), Integer)
                        retVal.BlockOutEnd(3) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_4), 0), Integer)
                        retVal.BlockOutEnd(4) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_5), 0), Integer)
                        retVal.BlockOutEnd(5) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_6), 0), Integer)
                        retVal.BlockOutEnd(6) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_7), 0), Integer)
                        retVal.BlockOutEnd(7) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_8), 0), Integer)
                        retVal.BlockOutEnd(8) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_9), 0), Integer)
                        retVal.BlockOutEnd(9) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_10), 0), Integer)
                        retVal.BlockOutEnd(10) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_11), 0), Integer)
                        retVal.BlockOutEnd(11) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_12), 0), Integer)
                        retVal.BlockOutEnd(12) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_13), 0), Integer)
                        retVal.BlockOutEnd(13) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_14), 0), Integer)
                        retVal.BlockOutEnd(14) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_15), 0), Integer)
                        retVal.BlockOutEnd(15) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_16), 0), Integer)
                        retVal.BlockOutEnd(16) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_17), 0), Integer)
                        retVal.BlockOutEnd(17) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_18), 0), Integer)
                        retVal.BlockOutEnd(18) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_19), 0), Integer)
                        retVal.BlockOutEnd(19) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutEnd_20), 0), Integer)
                        ' Skip-week values use COMPToVar as well. Together with the two blocks
                        ' above, this fills 60 array slots, the same count the QDBI branch fills.
                        retVal.BlockOutSkipWeeks(0) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_1), 0), Integer)
                        retVal.BlockOutSkipWeeks(1) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_2), 0), Integer)
                        retVal.BlockOutSkipWeeks(2) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_3), 0), Integer)
                        retVal.BlockOutSkipWeeks(3) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_4), 0), Integer)
                        retVal.BlockOutSkipWeeks(4) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_5), 0), Integer)
                        retVal.BlockOutSkipWeeks(5) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_6), 0), Integer)
                        retVal.BlockOutSkipWeeks(6) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_7), 0), Integer)
                        retVal.BlockOutSkipWeeks(7) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_8), 0), Integer)
                        retVal.BlockOutSkipWeeks(8) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_9), 0), Integer)
                        retVal.BlockOutSkipWeeks(9) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_10), 0), Integer)
                        retVal.BlockOutSkipWeeks(10) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_11), 0), Integer)
                        retVal.BlockOutSkipWeeks(11) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_12), 0), Integer)
                        retVal.BlockOutSkipWeeks(12) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_13), 0), Integer)
                        retVal.BlockOutSkipWeeks(13) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_14), 0), Integer)
                        retVal.BlockOutSkipWeeks(14) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_15), 0), Integer)
                        retVal.BlockOutSkipWeeks(15) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_16), 0), Integer)
                        retVal.BlockOutSkipWeeks(16) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_17), 0), Integer)
                        retVal.BlockOutSkipWeeks(17) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_18), 0), Integer)
                        retVal.BlockOutSkipWeeks(18) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_19), 0), Integer)
                        retVal.BlockOutSkipWeeks(19) = CType(QSSHPNET.COMPToVar(New String(sHPInt.BlockOutSkipWeeks_20), 0), Integer)
                        ' AuditId is decoded as text in both layouts, so only the date and time
                        ' handling below differs between them.
                        retVal.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' This layout's date is decoded with COMPToVBDate, the counterpart of
                        ' HPUnsignedNumToVBDate in the QDBI branch.
                        retVal.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        ' The audit time goes through COMPToVar and CType to Integer, the same
                        ' conversion used for the block-out values in this branch.
                        retVal.AuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0), Integer)
                End Select
                ' Reached only if every field in the chosen branch decoded without an exception,
                ' so the caller always gets a value with all fields assigned.
                Return retVal
            Catch ex As Exception
                ' MsgBox shows a modal dialog and waits for it to be dismissed before the rethrow
                ' below runs. Any call path through here therefore pauses until someone responds
                ' to the dialog.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_EVAL_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' The original exception is not attached as the inner exception. Callers get an
                ' ApplicationException whose message holds the original message and stack trace as
                ' plain text, and they cannot catch by the original exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_EVAL_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

End Class
