' Decodes one job-code master record from fixed-layout text into the M_JOB_CODE structure, and
' exposes that decoding, plus AsString for the other direction, through the IMasterfileRetriever
' interface. FromString chooses one of two raw layouts by the format name. It parses the whole
' string into the matching raw holder (sQDBIInt or sHPInt), then converts each raw character field
' into a VB String, Integer or Date through QSSHPNET helpers. The two layouts share field names
' and order, but several numeric fields and the audit date use different converters, so text must
' be decoded with the format name of the layout it was written in. StringToObject and
' ObjectToString are thin wrappers, so code that holds only the interface can convert a record
' both ways.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_JOB_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' In QDBI input Dist goes through DeflateString, and in HP input through HPStrToVBStr, so
        ''' the same characters can yield different text depending on the format name.
        ''' </summary>
        Public Dist As String
        ''' <summary>
        ''' Decoded with HPUnsignedNumToVar in both layouts and narrowed by CInt, so a value outside
        ''' the Integer range throws and is rewrapped by FromString's Catch.
        ''' </summary>
        Public Code As Integer
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' Category is read with HPUnsignedNumToVar from QDBI input but with COMPToVar from HP
        ''' input.
        ''' </summary>
        Public Category As Integer
        ''' <summary>
        ''' Each ArraySize value equals the highest index FromString fills. 2 means slots 0 to 2
        ''' (three entries, from raw fields _1 to _3), and 5 means slots 0 to 5 (six entries, from
        ''' _1 to _6).
        ''' </summary>
        <ArraySize(2)> Public ReqCredential() As String
        <ArraySize(2)> Public ReqSkill() As String
        <ArraySize(2)> Public ReqExperience() As String
        ''' <summary>
        ''' Like Category, ReqTestScore and AuditTime, this field changes numeric converter with the
        ''' layout: HPUnsignedNumToVar for QDBI and COMPToVar for HP.
        ''' </summary>
        <ArraySize(2)> Public ReqExpYears() As Integer
        <ArraySize(2)> Public ReqDegree() As String
        ''' <summary>
        ''' ReqSubject and ReqProgGrad differ from the other numeric arrays: both layouts decode
        ''' them with HPUnsignedNumToVar.
        ''' </summary>
        <ArraySize(5)> Public ReqSubject() As Integer
        <ArraySize(2)> Public ReqProgGrad() As Integer
        <ArraySize(5)> Public ReqTest() As String
        <ArraySize(5)> Public ReqTestScore() As Integer
        ' Print flag.
        <ArraySize(2)> Public ReqCr() As String
        ''' <summary>
        ''' The flag arrays keep the slot counts of the requirement arrays above: three each, except
        ''' six for ReqSu and ReqTs, the same as ReqSubject and ReqTest. Every flag is a plain
        ''' string converted with HPStrToVBStr in both layouts.
        ''' </summary>
        <ArraySize(2)> Public ReqSk() As String
        <ArraySize(2)> Public ReqEx() As String
        <ArraySize(2)> Public ReqDt() As String
        <ArraySize(5)> Public ReqSu() As String
        <ArraySize(2)> Public ReqPg() As String
        <ArraySize(5)> Public ReqTs() As String
        ' More print flags.
        Public ReqRf As String
        ''' <summary>
        ''' ReqRf, ReqRfu, Eeo1, Eeo2 and AuditId are single strings and use HPStrToVBStr whichever
        ''' layout is chosen.
        ''' </summary>
        Public ReqRfu As String
        Public Eeo1 As String
        Public Eeo2 As String
        Public AuditId As String
        ''' <summary>
        ''' Built by HPUnsignedNumToVBDate from QDBI input and by COMPToVBDate from HP input.
        ''' AuditTime is kept beside it as a separate Integer and is not merged into this Date.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' Returns a new record and leaves Me's public fields unchanged. The format name is trimmed
        ''' and upper-cased, so " qdbi " selects QDBI, while every other value, including "HP" and
        ''' any misspelling, takes the HP branch. Any exception raised while parsing or converting
        ''' shows a message box and is then rethrown as ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_JOB_CODE
            Try
                ' The assignments below index from 0 up to each ArraySize bound, so ReturnRecord's
                ' arrays must already hold that many slots. In a structure variable that is only
                ' declared, every array field would still be Nothing.
                Dim ReturnRecord As New M_JOB_CODE(Nothing)
                ' For a format name such as "Qdbi ", this expression evaluates to "QDBI" and
                ' matches the first Case.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' Parsing into sQDBIInt must come first, because every field below reads
                        ' its characters from it. The assignment replaces whatever that holder
                        ' kept from an earlier call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Dist is the only QDBI string that goes through DeflateString instead of
                        ' HPStrToVBStr. Its extra arguments apply to this field alone.
                        ReturnRecord.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        ' New String(...) turns each raw Char array into text before conversion.
                        ' CInt then narrows the helper's result and throws OverflowException
                        ' beyond the Integer range.
                        ReturnRecord.Code = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Code), 0))
                        ReturnRecord.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        ReturnRecord.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        ReturnRecord.Category = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Category), 0))
                        ReturnRecord.ReqCredential(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqCredential_1))
                        ReturnRecord.ReqCredential(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqCredential_2))
                        ReturnRecord.ReqCredential(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqCredential_3))
                        ReturnRecord.ReqSkill(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSkill_1))
                        ReturnRecord.ReqSkill(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSkill_2))
                        ReturnRecord.ReqSkill(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSkill_3))
                        ReturnRecord.ReqExperience(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqExperience_1))
                        ReturnRecord.ReqExperience(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqExperience_2))
                        ReturnRecord.ReqExperience(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqExperience_3))
                        ' In this layout the experience years are unsigned numbers. The HP branch
                        ' reads the same raw fields with COMPToVar.
                        ReturnRecord.ReqExpYears(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqExpYears_1), 0))
                        ReturnRecord.ReqExpYears(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqExpYears_2), 0))
                        ReturnRecord.ReqExpYears(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqExpYears_3), 0))
                        ReturnRecord.ReqDegree(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqDegree_1))
                        ReturnRecord.ReqDegree(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqDegree_2))
                        ReturnRecord.ReqDegree(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqDegree_3))
                        ' Six subject slots, indices 0 to 5, are filled from raw fields _1 to _6.
                        ' This matches ArraySize(5).
                        ReturnRecord.ReqSubject(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_1), 0))
                        ReturnRecord.ReqSubject(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_2), 0))
                        ReturnRecord.ReqSubject(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_3), 0))
                        ReturnRecord.ReqSubject(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_4), 0))
                        ReturnRecord.ReqSubject(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_5), 0))
                        ReturnRecord.ReqSubject(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_6), 0))
                        ReturnRecord.ReqProgGrad(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqProgGrad_1), 0))
                        ReturnRecord.ReqProgGrad(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqProgGrad_2), 0))
                        ReturnRecord.ReqProgGrad(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqProgGrad_3), 0))
                        ReturnRecord.ReqTest(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTest_1))
                        ReturnRecord.ReqTest(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTest_2))
                        ReturnRecord.ReqTest(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTest_3))
                        ReturnRecord.ReqTest(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTest_4))
                        ReturnRecord.ReqTest(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTest_5))
                        ReturnRecord.ReqTest(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTest_6))
                        ' Test scores are unsigned numbers here and COMP values in the HP branch.
                        ' Their six slots line up index for index with ReqTest.
                        ReturnRecord.ReqTestScore(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_1), 0))
                        ReturnRecord.ReqTestScore(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_2), 0))
                        ReturnRecord.ReqTestScore(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_3), 0))
                        ReturnRecord.ReqTestScore(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_4), 0))
                        ReturnRecord.ReqTestScore(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_5), 0))
                        ReturnRecord.ReqTestScore(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_6), 0))

                        ' The flag strings follow in the same order and with the same slot counts
                        ' as the requirement arrays above.
                        ReturnRecord.ReqCr(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqCr_1))
                        ReturnRecord.ReqCr(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqCr_2))
                        ReturnRecord.ReqCr(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqCr_3))
                        ReturnRecord.ReqSk(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSk_1))
                        ReturnRecord.ReqSk(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSk_2))
                        ReturnRecord.ReqSk(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSk_3))
                        ReturnRecord.ReqEx(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqEx_1))
                        ReturnRecord.ReqEx(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqEx_2))
                        ReturnRecord.ReqEx(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqEx_3))
                        ReturnRecord.ReqDt(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqDt_1))
                        ReturnRecord.ReqDt(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqDt_2))
                        ReturnRecord.ReqDt(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqDt_3))
                        ReturnRecord.ReqSu(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSu_1))
                        ReturnRecord.ReqSu(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSu_2))
                        ReturnRecord.ReqSu(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSu_3))
                        ReturnRecord.ReqSu(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSu_4))
                        ReturnRecord.ReqSu(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSu_5))
                        ReturnRecord.ReqSu(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqSu_6))
                        ReturnRecord.ReqPg(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqPg_1))
                        ReturnRecord.ReqPg(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqPg_2))
                        ReturnRecord.ReqPg(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqPg_3))
                        ReturnRecord.ReqTs(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTs_1))
                        ReturnRecord.ReqTs(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTs_2))
                        ReturnRecord.ReqTs(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTs_3))
                        ReturnRecord.ReqTs(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTs_4))
                        ReturnRecord.ReqTs(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTs_5))
                        ReturnRecord.ReqTs(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqTs_6))
                        ReturnRecord.ReqRf = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqRf))
                        ReturnRecord.ReqRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReqRfu))
                        ReturnRecord.Eeo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Eeo1))
                        ReturnRecord.Eeo2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Eeo2))
                        ReturnRecord.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Here the date comes from the unsigned-number date converter. The HP
                        ' branch uses COMPToVBDate for the same field.
                        ReturnRecord.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' AuditTime is still an unsigned number in this layout and is narrowed by
                        ' CInt like the other integers.
                        ReturnRecord.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        'Success.  No error returned.

                    Case Else 'Case "HP"

                        ' The default branch parses into sHPInt. It is reached by "HP" and by any
                        ' format name that, after trimming and upper-casing, is not QDBI.
                        sHPInt = sHPInt.FromString(str)
                        ' Unlike the QDBI branch, Dist is converted here with HPStrToVBStr, like
                        ' the other strings.
                        ReturnRecord.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        ReturnRecord.Code = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Code), 0))
                        ReturnRecord.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        ReturnRecord.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        ' In this layout Category, ReqExpYears, ReqTestScore and AuditTime are
                        ' read with COMPToVar. Code, ReqSubject and ReqProgGrad still use
                        ' HPUnsignedNumToVar.
                        ReturnRecord.Category = CInt(QSSHPNET.COMPToVar(New String(sHPInt.Category), 0))
                        ReturnRecord.ReqCredential(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqCredential_1))
                        ReturnRecord.ReqCredential(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqCredential_2))
                        ReturnRecord.ReqCredential(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqCredential_3))
                        ReturnRecord.ReqSkill(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSkill_1))
                        ReturnRecord.ReqSkill(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSkill_2))
                        ReturnRecord.ReqSkill(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSkill_3))
                        ReturnRecord.ReqExperience(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqExperience_1))
                        ReturnRecord.ReqExperience(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqExperience_2))
                        ReturnRecord.ReqExperience(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqExperience_3))
                        ReturnRecord.ReqExpYears(0) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqExpYears_1), 0))
                        ReturnRecord.ReqExpYears(1) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqExpYears_2), 0))
                        ReturnRecord.ReqExpYears(2) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqExpYears_3), 0))
                        ReturnRecord.ReqDegree(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqDegree_1))
                        ReturnRecord.ReqDegree(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqDegree_2))
                        ReturnRecord.ReqDegree(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqDegree_3))
                        ' ReqSubject keeps the unsigned-number converter in both branches, so only
                        ' the raw holder differs from the QDBI lines.
                        ReturnRecord.ReqSubject(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqSubject_1), 0))
                        ReturnRecord.ReqSubject(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqSubject_2), 0))
                        ReturnRecord.ReqSubject(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqSubject_3), 0))
                        ReturnRecord.ReqSubject(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqSubject_4), 0))
                        ReturnRecord.ReqSubject(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqSubject_5), 0))
                        ReturnRecord.ReqSubject(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqSubject_6), 0))
                        ReturnRecord.ReqProgGrad(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqProgGrad_1), 0))
                        ReturnRecord.ReqProgGrad(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqProgGrad_2), 0))
                        ReturnRecord.ReqProgGrad(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ReqProgGrad_3), 0))
                        ReturnRecord.ReqTest(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTest_1))
                        ReturnRecord.ReqTest(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTest_2))
                        ReturnRecord.ReqTest(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTest_3))
                        ReturnRecord.ReqTest(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTest_4))
                        ReturnRecord.ReqTest(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTest_5))
                        ReturnRecord.ReqTest(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTest_6))
                        ' Test scores switch to COMPToVar here, the same as ReqExpYears above.
                        ReturnRecord.ReqTestScore(0) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqTestScore_1), 0))
                        ReturnRecord.ReqTestScore(1) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqTestScore_2), 0))
                        ReturnRecord.ReqTestScore(2) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqTestScore_3), 0))
                        ReturnRecord.ReqTestScore(3) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqTestScore_4), 0))
                        ReturnRecord.ReqTestScore(4) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqTestScore_5), 0))
                        ReturnRecord.ReqTestScore(5) = CInt(QSSHPNET.COMPToVar(New String(sHPInt.ReqTestScore_6), 0))

                        ReturnRecord.ReqCr(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqCr_1))
                        ReturnRecord.ReqCr(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqCr_2))
                        ReturnRecord.ReqCr(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqCr_3))
                        ReturnRecord.ReqSk(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSk_1))
                        ReturnRecord.ReqSk(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSk_2))
                        ReturnRecord.ReqSk(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSk_3))
                        ReturnRecord.ReqEx(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqEx_1))
                        ReturnRecord.ReqEx(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqEx_2))
                        ReturnRecord.ReqEx(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqEx_3))
                        ReturnRecord.ReqDt(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqDt_1))
                        ReturnRecord.ReqDt(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqDt_2))
                        ReturnRecord.ReqDt(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqDt_3))
                        ReturnRecord.ReqSu(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSu_1))
                        ReturnRecord.ReqSu(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSu_2))
                        ReturnRecord.ReqSu(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSu_3))
                        ReturnRecord.ReqSu(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSu_4))
                        ReturnRecord.ReqSu(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSu_5))
                        ReturnRecord.ReqSu(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqSu_6))
                        ReturnRecord.ReqPg(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqPg_1))
                        ReturnRecord.ReqPg(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqPg_2))
                        ReturnRecord.ReqPg(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqPg_3))
                        ReturnRecord.ReqTs(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTs_1))
                        ReturnRecord.ReqTs(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTs_2))
                        ReturnRecord.ReqTs(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTs_3))
                        ReturnRecord.ReqTs(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTs_4))
                        ReturnRecord.ReqTs(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTs_5))
                        ReturnRecord.ReqTs(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqTs_6))
                        ReturnRecord.ReqRf = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqRf))
                        ReturnRecord.ReqRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReqRfu))
                        ReturnRecord.Eeo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Eeo1))
                        ReturnRecord.Eeo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Eeo2))
                        ReturnRecord.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' COMPToVBDate is the HP counterpart of HPUnsignedNumToVBDate in the QDBI
                        ' branch.
                        ReturnRecord.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        ' AuditTime uses COMPToVar and is narrowed by CInt, so an out-of-range
                        ' value fails in the same way as the other integers.
                        ReturnRecord.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        'Success.  No error returned.
                End Select
                ' This line is reached only when no parse or conversion threw. Both branches have
                ' assigned every field of ReturnRecord by this point.
                Return ReturnRecord
            Catch ex As Exception
                ' MsgBox is modal, so in an interactive session the exception is not rethrown
                ' until the user dismisses the box.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace as text but not
                ' the original exception object. Callers therefore see ApplicationException
                ' whatever the underlying exception type was.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' Delegates to AsString with the caller's format name, so the format names accepted
            ' here are those AsString handles.
            Return Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Decodes str through FromString and returns the result as the interface. Converting a
            ' structure to an interface type boxes it, so the returned object is a separate copy
            ' from Me.
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure

End Class
