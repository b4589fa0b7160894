' Builds a populated M_BEN_FTE_TBL value from one raw record string, choosing one of two stored
' layouts by the format name passed in. The string is first split by a layout-specific parser into
' character-array fields held on sQDBIInt or sHPInt. Each raw field is then turned into a String
' and passed through a QSSHPNET helper to become a text, date or numeric member of a fresh value.
' Four parallel arrays are filled from raw fields numbered 1 to 20. Any failure is shown in a
' message box and then rethrown as an ApplicationException, and Option Strict Off lets the helper
' results be converted implicitly on assignment, so a type mismatch surfaces only at run time.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class BENMGT

    Partial Public Structure M_BEN_FTE_TBL
        Implements IMasterfileRetriever
#Region "Public Functions/Methods"
        ''' <summary>
        ''' Takes the raw record text and a format name, and returns a new value rather than
        ''' changing the one it is called on. The only state it leaves behind is the parse buffer it
        ''' writes to, so callers must use the result, for example rec = rec.FromString(line,
        ''' "QDBI").
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BEN_FTE_TBL
            ' The whole conversion sits in one Try, and Return is reached only after every field
            ' converts. A failure in the parser or in any helper therefore ends in the Catch, and
            ' no half-filled value is ever returned.
            Try
                ' A fresh value is filled field by field. The array members are written at indexes
                ' 0 through 19, so after this constructor each of the four arrays must hold at
                ' least 20 elements, or the first out-of-range write drops into the Catch.
                Dim tmpClass As M_BEN_FTE_TBL = New M_BEN_FTE_TBL(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " selects
                ' the first branch. Every other value, including a misspelled name, falls silently
                ' to Case Else and is parsed with the other layout.
                Select Case Trim(UCase(DataFormatString))
                    'This is the default IBM (QDBI) String Case
                    Case "QDBI"
                        ' The parse result is stored in sQDBIInt rather than in a local, so the
                        ' raw fields of the last QDBI record stay on that member after the call.
                        ' This parse must run before any of the reads below, which all take their
                        ' data from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this branch BftDist is the only field that goes through
                        ' DeflateString, with the arguments 2, "0" and True. The other branch uses
                        ' HPStrToVBStr for the same field, so the two layouts normalize BftDist
                        ' through different helpers, and any code comparing BftDist values from
                        ' both layouts depends on both helpers.
                        tmpClass.BftDist = QSSHPNET.DeflateString(New String(sQDBIInt.BftDist), 2, "0", True)
                        ' Both layouts convert plain text fields with the same HPStrToVBStr
                        ' helper. The two branches differ only in how they handle BftDist and the
                        ' date, time and numeric fields.
                        tmpClass.BftBuNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftBuNo))
                        tmpClass.BftAllocOpt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftAllocOpt))
                        tmpClass.BftAllocExt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftAllocExt))
                        tmpClass.BftType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftType))
                        tmpClass.BftPlan = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftPlan))
                        tmpClass.BftLevel = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftLevel))
                        ' This layout holds the start date as an unsigned number, read with
                        ' HPUnsignedNumToVBDate. The other branch reads the same field with
                        ' COMPToVBDate.
                        tmpClass.BftDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BftDateStart))
                        ' The flag is read as text here, before the numeric arrays start.
                        tmpClass.BftEmpxAmtFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftEmpxAmtFlag))
                        ' Raw fields are numbered _1 to _20, while the array is zero-based, so
                        ' suffix n lands at index n-1. For example, BftBenFteLo_1 goes to
                        ' BftBenFteLo(0) and BftBenFteLo_20 goes to BftBenFteLo(19). Every slot in
                        ' this array and in BftBenFteHi gets 4 as the second argument.
                        tmpClass.BftBenFteLo(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_1), 4)
                        tmpClass.BftBenFteLo(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_2), 4)
                        tmpClass.BftBenFteLo(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_3), 4)
                        tmpClass.BftBenFteLo(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_4), 4)
                        tmpClass.BftBenFteLo(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_5), 4)
                        tmpClass.BftBenFteLo(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_6), 4)
                        tmpClass.BftBenFteLo(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_7), 4)
                        tmpClass.BftBenFteLo(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_8), 4)
                        tmpClass.BftBenFteLo(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_9), 4)
                        tmpClass.BftBenFteLo(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_10), 4)
                        tmpClass.BftBenFteLo(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_11), 4)
                        tmpClass.BftBenFteLo(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_12), 4)
                        tmpClass.BftBenFteLo(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_13), 4)
                        tmpClass.BftBenFteLo(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_14), 4)
                        tmpClass.BftBenFteLo(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_15), 4)
                        tmpClass.BftBenFteLo(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_16), 4)
                        tmpClass.BftBenFteLo(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_17), 4)
                        tmpClass.BftBenFteLo(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_18), 4)
                        tmpClass.BftBenFteLo(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_19), 4)
                        tmpClass.BftBenFteLo(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteLo_20), 4)
                        ' The upper array is filled in the same index order as BftBenFteLo.
                        ' BftBenFteLo(i) and BftBenFteHi(i) therefore both come from raw fields
                        ' with suffix i+1, and any edit must keep that alignment.
                        tmpClass.BftBenFteHi(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_1), 4)
                        tmpClass.BftBenFteHi(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_2), 4)
                        tmpClass.BftBenFteHi(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_3), 4)
                        tmpClass.BftBenFteHi(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_4), 4)
                        tmpClass.BftBenFteHi(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_5), 4)
                        tmpClass.BftBenFteHi(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_6), 4)
                        tmpClass.BftBenFteHi(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_7), 4)
                        tmpClass.BftBenFteHi(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_8), 4)
                        tmpClass.BftBenFteHi(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_9), 4)
                        tmpClass.BftBenFteHi(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_10), 4)
                        tmpClass.BftBenFteHi(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_11), 4)
                        tmpClass.BftBenFteHi(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_12), 4)
                        tmpClass.BftBenFteHi(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_13), 4)
                        tmpClass.BftBenFteHi(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_14), 4)
                        tmpClass.BftBenFteHi(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_15), 4)
                        tmpClass.BftBenFteHi(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_16), 4)
                        tmpClass.BftBenFteHi(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_17), 4)
                        tmpClass.BftBenFteHi(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_18), 4)
                        tmpClass.BftBenFteHi(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_19), 4)
                        tmpClass.BftBenFteHi(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenFteHi_20), 4)
                        ' The employee amount slots pass 2 instead of the 4 used for the two FTE
                        ' arrays. Changing the argument on one line but not the others would make
                        ' that single slot convert differently from its neighbours.
                        tmpClass.BftBenEmpeAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_1), 2)
                        tmpClass.BftBenEmpeAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_2), 2)
                        tmpClass.BftBenEmpeAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_3), 2)
                        tmpClass.BftBenEmpeAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_4), 2)
                        tmpClass.BftBenEmpeAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_5), 2)
                        tmpClass.BftBenEmpeAmt(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_6), 2)
                        tmpClass.BftBenEmpeAmt(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_7), 2)
                        tmpClass.BftBenEmpeAmt(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_8), 2)
                        tmpClass.BftBenEmpeAmt(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_9), 2)
                        tmpClass.BftBenEmpeAmt(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_10), 2)
                        tmpClass.BftBenEmpeAmt(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_11), 2)
                        tmpClass.BftBenEmpeAmt(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_12), 2)
                        tmpClass.BftBenEmpeAmt(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_13), 2)
                        tmpClass.BftBenEmpeAmt(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_14), 2)
                        tmpClass.BftBenEmpeAmt(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_15), 2)
                        tmpClass.BftBenEmpeAmt(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_16), 2)
                        tmpClass.BftBenEmpeAmt(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_17), 2)
                        tmpClass.BftBenEmpeAmt(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_18), 2)
                        tmpClass.BftBenEmpeAmt(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_19), 2)
                        tmpClass.BftBenEmpeAmt(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmpeAmt_20), 2)
                        ' Employer amounts follow the same argument and index pattern as
                        ' BftBenEmpeAmt. Across all four arrays, slot i comes from suffix i+1.
                        tmpClass.BftBenEmprAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_1), 2)
                        tmpClass.BftBenEmprAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_2), 2)
                        tmpClass.BftBenEmprAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_3), 2)
                        tmpClass.BftBenEmprAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_4), 2)
                        tmpClass.BftBenEmprAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_5), 2)
                        tmpClass.BftBenEmprAmt(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_6), 2)
                        tmpClass.BftBenEmprAmt(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_7), 2)
                        tmpClass.BftBenEmprAmt(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_8), 2)
                        tmpClass.BftBenEmprAmt(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_9), 2)
                        tmpClass.BftBenEmprAmt(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_10), 2)
                        tmpClass.BftBenEmprAmt(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_11), 2)
                        tmpClass.BftBenEmprAmt(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_12), 2)
                        tmpClass.BftBenEmprAmt(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_13), 2)
                        tmpClass.BftBenEmprAmt(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_14), 2)
                        tmpClass.BftBenEmprAmt(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_15), 2)
                        tmpClass.BftBenEmprAmt(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_16), 2)
                        tmpClass.BftBenEmprAmt(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_17), 2)
                        tmpClass.BftBenEmprAmt(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_18), 2)
                        tmpClass.BftBenEmprAmt(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_19), 2)
                        tmpClass.BftBenEmprAmt(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BftBenEmprAmt_20), 2)
                        ' The two remaining flag fields are plain text and use the same helper as
                        ' the other text members.
                        tmpClass.BftRfuFlag3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftRfuFlag3))
                        tmpClass.BftRfuFlag4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftRfuFlag4))
                        ' The audit date uses the same unsigned-number date helper as BftDateStart
                        ' in this branch.
                        tmpClass.BftAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BftAuditDate))
                        ' Audit time goes through the unsigned helper with 0 as its second
                        ' argument, unlike the signed helper used for the four arrays.
                        tmpClass.BftAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BftAuditTime), 0)
                        ' This is the last field read from sQDBIInt, and the QDBI branch assigns
                        ' the same set of members as the HP branch below.
                        tmpClass.BftAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BftAuditId))

                        'This is the default HP3000 COMP String Case
                    Case Else
                        ' This branch handles every format name that does not normalize to "QDBI".
                        ' It parses into sHPInt and leaves sQDBIInt as it was from any earlier
                        ' call.
                        sHPInt = sHPInt.FromString(str)
                        ' Here BftDist is read as plain text with no DeflateString step, unlike
                        ' the QDBI branch.
                        tmpClass.BftDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftDist))
                        tmpClass.BftBuNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftBuNo))
                        tmpClass.BftAllocOpt = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftAllocOpt))
                        tmpClass.BftAllocExt = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftAllocExt))
                        tmpClass.BftType = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftType))
                        tmpClass.BftPlan = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftPlan))
                        tmpClass.BftLevel = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftLevel))
                        ' This layout stores dates in a form read by COMPToVBDate, the same helper
                        ' used for BftAuditDate in this branch.
                        tmpClass.BftDateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.BftDateStart))
                        tmpClass.BftEmpxAmtFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftEmpxAmtFlag))
                        ' COMP3ToVar takes two numbers, 3 and 4 for the FTE slots. The second
                        ' number matches the 4 given to QDBISignedNumToVar for the same field in
                        ' the other branch. Suffix _n again maps to index n-1, so BftBenFteLo_20
                        ' lands in BftBenFteLo(19).
                        tmpClass.BftBenFteLo(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_1), 3, 4)
                        tmpClass.BftBenFteLo(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_2), 3, 4)
                        tmpClass.BftBenFteLo(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_3), 3, 4)
                        tmpClass.BftBenFteLo(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_4), 3, 4)
                        tmpClass.BftBenFteLo(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_5), 3, 4)
                        tmpClass.BftBenFteLo(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_6), 3, 4)
                        tmpClass.BftBenFteLo(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_7), 3, 4)
                        tmpClass.BftBenFteLo(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_8), 3, 4)
                        tmpClass.BftBenFteLo(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_9), 3, 4)
                        tmpClass.BftBenFteLo(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_10), 3, 4)
                        tmpClass.BftBenFteLo(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_11), 3, 4)
                        tmpClass.BftBenFteLo(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_12), 3, 4)
                        tmpClass.BftBenFteLo(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_13), 3, 4)
                        tmpClass.BftBenFteLo(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_14), 3, 4)
                        tmpClass.BftBenFteLo(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_15), 3, 4)
                        tmpClass.BftBenFteLo(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_16), 3, 4)
                        tmpClass.BftBenFteLo(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_17), 3, 4)
                        tmpClass.BftBenFteLo(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_18), 3, 4)
                        tmpClass.BftBenFteLo(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_19), 3, 4)
                        tmpClass.BftBenFteLo(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteLo_20), 3, 4)
                        ' The upper FTE slots use the same 3 and 4 pair as BftBenFteLo, in the
                        ' same index order, so Lo(i) and Hi(i) stay paired by suffix i+1.
                        tmpClass.BftBenFteHi(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_1), 3, 4)
                        tmpClass.BftBenFteHi(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_2), 3, 4)
                        tmpClass.BftBenFteHi(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_3), 3, 4)
                        tmpClass.BftBenFteHi(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_4), 3, 4)
                        tmpClass.BftBenFteHi(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_5), 3, 4)
                        tmpClass.BftBenFteHi(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_6), 3, 4)
                        tmpClass.BftBenFteHi(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_7), 3, 4)
                        tmpClass.BftBenFteHi(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_8), 3, 4)
                        tmpClass.BftBenFteHi(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_9), 3, 4)
                        tmpClass.BftBenFteHi(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_10), 3, 4)
                        tmpClass.BftBenFteHi(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_11), 3, 4)
                        tmpClass.BftBenFteHi(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_12), 3, 4)
                        tmpClass.BftBenFteHi(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_13), 3, 4)
                        tmpClass.BftBenFteHi(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_14), 3, 4)
                        tmpClass.BftBenFteHi(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_15), 3, 4)
                        tmpClass.BftBenFteHi(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_16), 3, 4)
                        tmpClass.BftBenFteHi(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_17), 3, 4)
                        tmpClass.BftBenFteHi(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_18), 3, 4)
                        tmpClass.BftBenFteHi(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_19), 3, 4)
                        tmpClass.BftBenFteHi(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenFteHi_20), 3, 4)
                        ' The amount slots pass 5 and 2 rather than 3 and 4. The 2 matches the
                        ' argument used for these fields in the QDBI branch.
                        tmpClass.BftBenEmpeAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_1), 5, 2)
                        tmpClass.BftBenEmpeAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_2), 5, 2)
                        tmpClass.BftBenEmpeAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_3), 5, 2)
                        tmpClass.BftBenEmpeAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_4), 5, 2)
                        tmpClass.BftBenEmpeAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_5), 5, 2)
                        tmpClass.BftBenEmpeAmt(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_6), 5, 2)
                        tmpClass.BftBenEmpeAmt(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_7), 5, 2)
                        tmpClass.BftBenEmpeAmt(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_8), 5, 2)
                        tmpClass.BftBenEmpeAmt(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_9), 5, 2)
                        tmpClass.BftBenEmpeAmt(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_10), 5, 2)
                        tmpClass.BftBenEmpeAmt(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_11), 5, 2)
                        tmpClass.BftBenEmpeAmt(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_12), 5, 2)
                        tmpClass.BftBenEmpeAmt(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_13), 5, 2)
                        tmpClass.BftBenEmpeAmt(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_14), 5, 2)
                        tmpClass.BftBenEmpeAmt(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_15), 5, 2)
                        tmpClass.BftBenEmpeAmt(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_16), 5, 2)
                        tmpClass.BftBenEmpeAmt(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_17), 5, 2)
                        tmpClass.BftBenEmpeAmt(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_18), 5, 2)
                        tmpClass.BftBenEmpeAmt(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_19), 5, 2)
                        tmpClass.BftBenEmpeAmt(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmpeAmt_20), 5, 2)
                        ' Employer amounts use the same 5 and 2 pair and the same suffix-to-index
                        ' mapping as the employee amounts just above.
                        tmpClass.BftBenEmprAmt(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_1), 5, 2)
                        tmpClass.BftBenEmprAmt(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_2), 5, 2)
                        tmpClass.BftBenEmprAmt(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_3), 5, 2)
                        tmpClass.BftBenEmprAmt(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_4), 5, 2)
                        tmpClass.BftBenEmprAmt(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_5), 5, 2)
                        tmpClass.BftBenEmprAmt(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_6), 5, 2)
                        tmpClass.BftBenEmprAmt(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_7), 5, 2)
                        tmpClass.BftBenEmprAmt(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_8), 5, 2)
                        tmpClass.BftBenEmprAmt(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_9), 5, 2)
                        tmpClass.BftBenEmprAmt(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_10), 5, 2)
                        tmpClass.BftBenEmprAmt(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_11), 5, 2)
                        tmpClass.BftBenEmprAmt(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_12), 5, 2)
                        tmpClass.BftBenEmprAmt(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_13), 5, 2)
                        tmpClass.BftBenEmprAmt(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_14), 5, 2)
                        tmpClass.BftBenEmprAmt(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_15), 5, 2)
                        tmpClass.BftBenEmprAmt(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_16), 5, 2)
                        tmpClass.BftBenEmprAmt(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_17), 5, 2)
                        tmpClass.BftBenEmprAmt(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_18), 5, 2)
                        tmpClass.BftBenEmprAmt(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_19), 5, 2)
                        tmpClass.BftBenEmprAmt(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.BftBenEmprAmt_20), 5, 2)
                        ' The flag fields are read as text, exactly as in the QDBI branch.
                        tmpClass.BftRfuFlag3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftRfuFlag3))
                        tmpClass.BftRfuFlag4 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftRfuFlag4))
                        ' The audit date uses COMPToVBDate, consistent with BftDateStart in this
                        ' layout.
                        tmpClass.BftAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BftAuditDate))
                        ' Audit time uses COMPToVar, not COMP3ToVar like the arrays, with 0 as its
                        ' second argument. This mirrors the 0 passed to the unsigned helper in the
                        ' QDBI branch.
                        tmpClass.BftAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.BftAuditTime), 0)
                        ' This is the last field read from sHPInt. Both branches write the same
                        ' members, so the returned value has the same set of members filled
                        ' whichever layout was chosen.
                        tmpClass.BftAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BftAuditId))

                End Select
                ' Because M_BEN_FTE_TBL is a structure, the caller receives a copy of tmpClass.
                ' This line runs only when every conversion above has succeeded.
                Return tmpClass
            Catch ex As Exception
                ' The modal message box blocks until the user dismisses it, so the exception
                ' reaches the caller only after that click. The text combines the original message
                ' and stack trace with the class and structure names.
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                ' The rethrown exception carries only the text of the original, with no
                ' InnerException attached. Callers therefore see an ApplicationException whatever
                ' the original exception type was, and must read the message to learn the cause.
                Throw New System.ApplicationException("Error in Public FromString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region
    End Structure


End Class
