' Converts one XPI_D_BELRERA_RET_PCA record into a single string. Each field (text, numeric, date
' or time) is copied through a conversion helper into the matching field of sHPInt, and the result
' of sHPInt.AsString is returned, which is how this structure fulfils the AsString member of
' IMasterfileRetriever. Text fields are first forced to a fixed width, with Nothing replaced by
' spaces. Numeric, date and time values go to their converter as they are. Values held in arrays
' are spread over numbered sHPInt fields, with index 0 feeding _1 and so on, so each array must
' hold at least as many elements as the fields read from it. A QDBI format is refused before any
' conversion starts, and any failure during conversion is shown in a message box and then rethrown
' as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETShared.Utils
Partial Public Class PERPAY

    Partial Structure XPI_D_BELRERA_RET_PCA

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '''<summary>
        ''' Contains the string content a PERPAY.XPI_D_BELRERA_RET_PCA
        ''' </summary>
        ''' <param name="DataFormatString">Data format string HPSTR (Host Friendly String) or QDBI (Normal Println)</param>
        ''' <returns>An HPFriendly string which can be written to Nova</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed before the test, so callers may pass any
            ' casing or surrounding spaces; for example " qdbi " becomes "QDBI" and is refused
            ' just like "QDBI".
            Dim sFormat As String = Trim(UCase(DataFormatString))
            ' Only QDBI is rejected. HPSTR, an empty string or any other unrecognised name falls
            ' through and gets the same HP string conversion, so the argument does not choose
            ' between several output layouts.
            If sFormat = "QDBI" Then
                ' This throw sits before the Try block, so it reaches the caller directly: no
                ' message box is shown and the exception is not rewrapped by the Catch below.
                Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If
            ' Everything from the first field conversion to the final AsString runs inside this
            ' Try, so an exception raised by any converter, or by indexing a missing array
            ' element, ends in the Catch handler rather than returning a partial string.
            Try

                ' The assignments below write straight into the sHPInt member of this structure,
                ' not into a local copy, so the converted values are still held there after the
                ' call returns; the function's result is whatever sHPInt.AsString produces once
                ' all of them are set.
                With sHPInt
                    ' Each text field follows the same rule. Nothing is replaced by spaces of the
                    ' field's width, and any other value is right-padded to that width before
                    ' conversion. An empty string therefore gives the same result as Nothing:
                    ' "".PadRight(2) and Space(2) are both two spaces.
                    If PicaDiNo IsNot Nothing Then
                        ' PadRight only lengthens a string and never cuts it, so "5" becomes "5 "
                        ' here. A value longer than 2 characters reaches VBStrToHPStr at its full
                        ' length together with the width 2, and how it is fitted is left entirely
                        ' to that function.
                        .PicaDiNo = VBStrToHPStr(PicaDiNo.PadRight(2), 2)
                    Else
                        .PicaDiNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaYrNo IsNot Nothing Then
                        .PicaYrNo = VBStrToHPStr(PicaYrNo.PadRight(2), 2)
                    Else
                        .PicaYrNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaIdNo IsNot Nothing Then
                        ' Width 4 here; for example "12" is sent as "12" followed by two spaces,
                        ' and a Nothing value as four spaces.
                        .PicaIdNo = VBStrToHPStr(PicaIdNo.PadRight(4), 4)
                    Else
                        .PicaIdNo = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicaSsn0 IsNot Nothing Then
                        .PicaSsn0 = VBStrToHPStr(PicaSsn0.PadRight(1), 1)
                    Else
                        .PicaSsn0 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSsn IsNot Nothing Then
                        ' Width 9; a full nine-character value passes through unchanged, and a
                        ' shorter one such as "1234" gains five trailing spaces.
                        .PicaSsn = VBStrToHPStr(PicaSsn.PadRight(9), 9)
                    Else
                        .PicaSsn = VBStrToHPStr(Space(9), 9)
                    End If
                    If PicaWrNo IsNot Nothing Then
                        .PicaWrNo = VBStrToHPStr(PicaWrNo.PadRight(8), 8)
                    Else
                        .PicaWrNo = VBStrToHPStr(Space(8), 8)
                    End If
                    If PicaDist IsNot Nothing Then
                        .PicaDist = VBStrToHPStr(PicaDist.PadRight(2), 2)
                    Else
                        .PicaDist = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaSsn20 IsNot Nothing Then
                        .PicaSsn20 = VBStrToHPStr(PicaSsn20.PadRight(1), 1)
                    Else
                        .PicaSsn20 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSsn2 IsNot Nothing Then
                        .PicaSsn2 = VBStrToHPStr(PicaSsn2.PadRight(9), 9)
                    Else
                        .PicaSsn2 = VBStrToHPStr(Space(9), 9)
                    End If
                    If PicaWarrant IsNot Nothing Then
                        .PicaWarrant = VBStrToHPStr(PicaWarrant.PadRight(8), 8)
                    Else
                        .PicaWarrant = VBStrToHPStr(Space(8), 8)
                    End If
                    ' Dates get no Nothing check and no padding. They go straight to VBDateToCOMP,
                    ' so any handling of an unset or default date is decided by that function
                    ' alone; the same holds for the end date on the next line.
                    .PicaDatePerStart = VBDateToCOMP(PicaDatePerStart)
                    .PicaDatePerEnd = VBDateToCOMP(PicaDatePerEnd)
                    If PicaLastName IsNot Nothing Then
                        ' Width 20; for example "SMITH" is sent as those five letters followed by
                        ' fifteen spaces.
                        .PicaLastName = VBStrToHPStr(PicaLastName.PadRight(20), 20)
                    Else
                        .PicaLastName = VBStrToHPStr(Space(20), 20)
                    End If
                    If PicaFirstName IsNot Nothing Then
                        .PicaFirstName = VBStrToHPStr(PicaFirstName.PadRight(12), 12)
                    Else
                        .PicaFirstName = VBStrToHPStr(Space(12), 12)
                    End If
                    If PicaMidInit IsNot Nothing Then
                        .PicaMidInit = VBStrToHPStr(PicaMidInit.PadRight(2), 2)
                    Else
                        .PicaMidInit = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaSex IsNot Nothing Then
                        .PicaSex = VBStrToHPStr(PicaSex.PadRight(2), 2)
                    Else
                        .PicaSex = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaEthnic IsNot Nothing Then
                        .PicaEthnic = VBStrToHPStr(PicaEthnic.PadRight(2), 2)
                    Else
                        .PicaEthnic = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaEmpType IsNot Nothing Then
                        .PicaEmpType = VBStrToHPStr(PicaEmpType.PadRight(2), 2)
                    Else
                        .PicaEmpType = VBStrToHPStr(Space(2), 2)
                    End If
                    ' Array-backed text fields map element 0 to _1 through element 5 to _6. If the
                    ' array itself is Nothing, or has fewer than six elements, the indexing raises
                    ' an exception that is caught below and rethrown, so the whole conversion
                    ' fails rather than filling blanks. A Nothing element, however, is padded to a
                    ' single space like any scalar field.
                    If PicaMStat(0) IsNot Nothing Then
                        .PicaMStat_1 = VBStrToHPStr(PicaMStat(0).PadRight(1), 1)
                    Else
                        .PicaMStat_1 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaMStat(1) IsNot Nothing Then
                        .PicaMStat_2 = VBStrToHPStr(PicaMStat(1).PadRight(1), 1)
                    Else
                        .PicaMStat_2 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaMStat(2) IsNot Nothing Then
                        .PicaMStat_3 = VBStrToHPStr(PicaMStat(2).PadRight(1), 1)
                    Else
                        .PicaMStat_3 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaMStat(3) IsNot Nothing Then
                        .PicaMStat_4 = VBStrToHPStr(PicaMStat(3).PadRight(1), 1)
                    Else
                        .PicaMStat_4 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaMStat(4) IsNot Nothing Then
                        .PicaMStat_5 = VBStrToHPStr(PicaMStat(4).PadRight(1), 1)
                    Else
                        .PicaMStat_5 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaMStat(5) IsNot Nothing Then
                        .PicaMStat_6 = VBStrToHPStr(PicaMStat(5).PadRight(1), 1)
                    Else
                        .PicaMStat_6 = VBStrToHPStr(Space(1), 1)
                    End If
                    ' Numeric array values are passed as they are, with no Nothing check, to
                    ' VarToHPUnsignedNum with the argument 2; only five elements, 0 through 4, are
                    ' read, so PicaExem needs at least five.
                    .PicaExem_1 = VarToHPUnsignedNum(PicaExem(0), 2)
                    .PicaExem_2 = VarToHPUnsignedNum(PicaExem(1), 2)
                    .PicaExem_3 = VarToHPUnsignedNum(PicaExem(2), 2)
                    .PicaExem_4 = VarToHPUnsignedNum(PicaExem(3), 2)
                    .PicaExem_5 = VarToHPUnsignedNum(PicaExem(4), 2)
                    ' PicaExemA is read the same way and likewise needs at least five elements for
                    ' the _1 to _5 fields.
                    .PicaExemA_1 = VarToHPUnsignedNum(PicaExemA(0), 2)
                    .PicaExemA_2 = VarToHPUnsignedNum(PicaExemA(1), 2)
                    .PicaExemA_3 = VarToHPUnsignedNum(PicaExemA(2), 2)
                    .PicaExemA_4 = VarToHPUnsignedNum(PicaExemA(3), 2)
                    .PicaExemA_5 = VarToHPUnsignedNum(PicaExemA(4), 2)
                    ' PicaTaxCc supplies five two-character fields, one fewer than the six read
                    ' from PicaMStat, so each array's length requirement has to be checked against
                    ' its own numbered fields.
                    If PicaTaxCc(0) IsNot Nothing Then
                        .PicaTaxCc_1 = VBStrToHPStr(PicaTaxCc(0).PadRight(2), 2)
                    Else
                        .PicaTaxCc_1 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaTaxCc(1) IsNot Nothing Then
                        .PicaTaxCc_2 = VBStrToHPStr(PicaTaxCc(1).PadRight(2), 2)
                    Else
                        .PicaTaxCc_2 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaTaxCc(2) IsNot Nothing Then
                        .PicaTaxCc_3 = VBStrToHPStr(PicaTaxCc(2).PadRight(2), 2)
                    Else
                        .PicaTaxCc_3 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaTaxCc(3) IsNot Nothing Then
                        .PicaTaxCc_4 = VBStrToHPStr(PicaTaxCc(3).PadRight(2), 2)
                    Else
                        .PicaTaxCc_4 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaTaxCc(4) IsNot Nothing Then
                        .PicaTaxCc_5 = VBStrToHPStr(PicaTaxCc(4).PadRight(2), 2)
                    Else
                        .PicaTaxCc_5 = VBStrToHPStr(Space(2), 2)
                    End If
                    ' PicaExempt is read at six indexes, 0 through 5, into one-character fields,
                    ' so this array needs at least six elements.
                    If PicaExempt(0) IsNot Nothing Then
                        .PicaExempt_1 = VBStrToHPStr(PicaExempt(0).PadRight(1), 1)
                    Else
                        .PicaExempt_1 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaExempt(1) IsNot Nothing Then
                        .PicaExempt_2 = VBStrToHPStr(PicaExempt(1).PadRight(1), 1)
                    Else
                        .PicaExempt_2 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaExempt(2) IsNot Nothing Then
                        .PicaExempt_3 = VBStrToHPStr(PicaExempt(2).PadRight(1), 1)
                    Else
                        .PicaExempt_3 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaExempt(3) IsNot Nothing Then
                        .PicaExempt_4 = VBStrToHPStr(PicaExempt(3).PadRight(1), 1)
                    Else
                        .PicaExempt_4 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaExempt(4) IsNot Nothing Then
                        .PicaExempt_5 = VBStrToHPStr(PicaExempt(4).PadRight(1), 1)
                    Else
                        .PicaExempt_5 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaExempt(5) IsNot Nothing Then
                        .PicaExempt_6 = VBStrToHPStr(PicaExempt(5).PadRight(1), 1)
                    Else
                        .PicaExempt_6 = VBStrToHPStr(Space(1), 1)
                    End If
                    ' PicaSpecRule is also read at six indexes, each padded to one character.
                    If PicaSpecRule(0) IsNot Nothing Then
                        .PicaSpecRule_1 = VBStrToHPStr(PicaSpecRule(0).PadRight(1), 1)
                    Else
                        .PicaSpecRule_1 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSpecRule(1) IsNot Nothing Then
                        .PicaSpecRule_2 = VBStrToHPStr(PicaSpecRule(1).PadRight(1), 1)
                    Else
                        .PicaSpecRule_2 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSpecRule(2) IsNot Nothing Then
                        .PicaSpecRule_3 = VBStrToHPStr(PicaSpecRule(2).PadRight(1), 1)
                    Else
                        .PicaSpecRule_3 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSpecRule(3) IsNot Nothing Then
                        .PicaSpecRule_4 = VBStrToHPStr(PicaSpecRule(3).PadRight(1), 1)
                    Else
                        .PicaSpecRule_4 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSpecRule(4) IsNot Nothing Then
                        .PicaSpecRule_5 = VBStrToHPStr(PicaSpecRule(4).PadRight(1), 1)
                    Else
                        .PicaSpecRule_5 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaSpecRule(5) IsNot Nothing Then
                        .PicaSpecRule_6 = VBStrToHPStr(PicaSpecRule(5).PadRight(1), 1)
                    Else
                        .PicaSpecRule_6 = VBStrToHPStr(Space(1), 1)
                    End If
                    ' Money amounts all use VarToCOMP3 with the arguments 5 and 2. Elements are
                    ' passed without a Nothing check, so a missing value is handled by the
                    ' converter, not here; PicaSpecAmt needs five elements.
                    .PicaSpecAmt_1 = VarToCOMP3(PicaSpecAmt(0), 5, 2)
                    .PicaSpecAmt_2 = VarToCOMP3(PicaSpecAmt(1), 5, 2)
                    .PicaSpecAmt_3 = VarToCOMP3(PicaSpecAmt(2), 5, 2)
                    .PicaSpecAmt_4 = VarToCOMP3(PicaSpecAmt(3), 5, 2)
                    .PicaSpecAmt_5 = VarToCOMP3(PicaSpecAmt(4), 5, 2)
                    ' PicaAtaxAmt is read at indexes 0 to 4 with the same converter arguments as
                    ' the other amounts.
                    .PicaAtaxAmt_1 = VarToCOMP3(PicaAtaxAmt(0), 5, 2)
                    .PicaAtaxAmt_2 = VarToCOMP3(PicaAtaxAmt(1), 5, 2)
                    .PicaAtaxAmt_3 = VarToCOMP3(PicaAtaxAmt(2), 5, 2)
                    .PicaAtaxAmt_4 = VarToCOMP3(PicaAtaxAmt(3), 5, 2)
                    .PicaAtaxAmt_5 = VarToCOMP3(PicaAtaxAmt(4), 5, 2)
                    ' PicaAtaxDs gives five two-character text fields, padded and blank-filled by
                    ' the same rule as the scalar text fields.
                    If PicaAtaxDs(0) IsNot Nothing Then
                        .PicaAtaxDs_1 = VBStrToHPStr(PicaAtaxDs(0).PadRight(2), 2)
                    Else
                        .PicaAtaxDs_1 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaAtaxDs(1) IsNot Nothing Then
                        .PicaAtaxDs_2 = VBStrToHPStr(PicaAtaxDs(1).PadRight(2), 2)
                    Else
                        .PicaAtaxDs_2 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaAtaxDs(2) IsNot Nothing Then
                        .PicaAtaxDs_3 = VBStrToHPStr(PicaAtaxDs(2).PadRight(2), 2)
                    Else
                        .PicaAtaxDs_3 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaAtaxDs(3) IsNot Nothing Then
                        .PicaAtaxDs_4 = VBStrToHPStr(PicaAtaxDs(3).PadRight(2), 2)
                    Else
                        .PicaAtaxDs_4 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaAtaxDs(4) IsNot Nothing Then
                        .PicaAtaxDs_5 = VBStrToHPStr(PicaAtaxDs(4).PadRight(2), 2)
                    Else
                        .PicaAtaxDs_5 = VBStrToHPStr(Space(2), 2)
                    End If
                    ' Both sort fields are four characters wide; a value such as "A" is sent as
                    ' "A" plus three spaces.
                    If PicaCheckSort1 IsNot Nothing Then
                        .PicaCheckSort1 = VBStrToHPStr(PicaCheckSort1.PadRight(4), 4)
                    Else
                        .PicaCheckSort1 = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicaCheckSort2 IsNot Nothing Then
                        .PicaCheckSort2 = VBStrToHPStr(PicaCheckSort2.PadRight(4), 4)
                    Else
                        .PicaCheckSort2 = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicaPcNo IsNot Nothing Then
                        .PicaPcNo = VBStrToHPStr(PicaPcNo.PadRight(2), 2)
                    Else
                        .PicaPcNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaEicMethod IsNot Nothing Then
                        .PicaEicMethod = VBStrToHPStr(PicaEicMethod.PadRight(2), 2)
                    Else
                        .PicaEicMethod = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaControlGroup IsNot Nothing Then
                        ' Width 4, padded or blank-filled in the usual way.
                        .PicaControlGroup = VBStrToHPStr(PicaControlGroup.PadRight(4), 4)
                    Else
                        .PicaControlGroup = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicaRetSystem IsNot Nothing Then
                        .PicaRetSystem = VBStrToHPStr(PicaRetSystem.PadRight(2), 2)
                    Else
                        .PicaRetSystem = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaRsAc IsNot Nothing Then
                        .PicaRsAc = VBStrToHPStr(PicaRsAc.PadRight(2), 2)
                    Else
                        .PicaRsAc = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaRsGroup IsNot Nothing Then
                        ' PicaRsGroup is six characters wide, the widest code field in this group;
                        ' for example "G1" gains four trailing spaces.
                        .PicaRsGroup = VBStrToHPStr(PicaRsGroup.PadRight(6), 6)
                    Else
                        .PicaRsGroup = VBStrToHPStr(Space(6), 6)
                    End If
                    ' PicaRetRate is the one value passed to VarToCOMP3 with 5 and 6 rather than
                    ' the 5 and 2 used by every amount field here, so changing either argument
                    ' changes how this field alone is written.
                    .PicaRetRate = VarToCOMP3(PicaRetRate, 5, 6)
                    If PicaRetMemberId IsNot Nothing Then
                        ' Width 20, the same width as the last-name field above.
                        .PicaRetMemberId = VBStrToHPStr(PicaRetMemberId.PadRight(20), 20)
                    Else
                        .PicaRetMemberId = VBStrToHPStr(Space(20), 20)
                    End If
                    ' PicaUserDefined is read at five indexes into six-character fields; for
                    ' example "X" becomes "X" plus five spaces, and a Nothing element becomes six
                    ' spaces.
                    If PicaUserDefined(0) IsNot Nothing Then
                        .PicaUserDefined_1 = VBStrToHPStr(PicaUserDefined(0).PadRight(6), 6)
                    Else
                        .PicaUserDefined_1 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicaUserDefined(1) IsNot Nothing Then
                        .PicaUserDefined_2 = VBStrToHPStr(PicaUserDefined(1).PadRight(6), 6)
                    Else
                        .PicaUserDefined_2 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicaUserDefined(2) IsNot Nothing Then
                        .PicaUserDefined_3 = VBStrToHPStr(PicaUserDefined(2).PadRight(6), 6)
                    Else
                        .PicaUserDefined_3 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicaUserDefined(3) IsNot Nothing Then
                        .PicaUserDefined_4 = VBStrToHPStr(PicaUserDefined(3).PadRight(6), 6)
                    Else
                        .PicaUserDefined_4 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicaUserDefined(4) IsNot Nothing Then
                        .PicaUserDefined_5 = VBStrToHPStr(PicaUserDefined(4).PadRight(6), 6)
                    Else
                        .PicaUserDefined_5 = VBStrToHPStr(Space(6), 6)
                    End If
                    ' Scalar amounts use the same VarToCOMP3 arguments as the arrayed ones and
                    ' likewise get no Nothing check before conversion.
                    .PicaGross = VarToCOMP3(PicaGross, 5, 2)
                    .PicaCarGross = VarToCOMP3(PicaCarGross, 5, 2)
                    ' Each of the arrays from here to PicaAtax is read at indexes 0 to 4, so every
                    ' one of them must hold at least five elements or the whole call fails.
                    .PicaImputedGross_1 = VarToCOMP3(PicaImputedGross(0), 5, 2)
                    .PicaImputedGross_2 = VarToCOMP3(PicaImputedGross(1), 5, 2)
                    .PicaImputedGross_3 = VarToCOMP3(PicaImputedGross(2), 5, 2)
                    .PicaImputedGross_4 = VarToCOMP3(PicaImputedGross(3), 5, 2)
                    .PicaImputedGross_5 = VarToCOMP3(PicaImputedGross(4), 5, 2)
                    .PicaTaiGross_1 = VarToCOMP3(PicaTaiGross(0), 5, 2)
                    .PicaTaiGross_2 = VarToCOMP3(PicaTaiGross(1), 5, 2)
                    .PicaTaiGross_3 = VarToCOMP3(PicaTaiGross(2), 5, 2)
                    .PicaTaiGross_4 = VarToCOMP3(PicaTaiGross(3), 5, 2)
                    .PicaTaiGross_5 = VarToCOMP3(PicaTaiGross(4), 5, 2)
                    .PicaTsa_1 = VarToCOMP3(PicaTsa(0), 5, 2)
                    .PicaTsa_2 = VarToCOMP3(PicaTsa(1), 5, 2)
                    .PicaTsa_3 = VarToCOMP3(PicaTsa(2), 5, 2)
                    .PicaTsa_4 = VarToCOMP3(PicaTsa(3), 5, 2)
                    .PicaTsa_5 = VarToCOMP3(PicaTsa(4), 5, 2)
                    .PicaDefComp = VarToCOMP3(PicaDefComp, 5, 2)
                    .PicaNtxGross_1 = VarToCOMP3(PicaNtxGross(0), 5, 2)
                    .PicaNtxGross_2 = VarToCOMP3(PicaNtxGross(1), 5, 2)
                    .PicaNtxGross_3 = VarToCOMP3(PicaNtxGross(2), 5, 2)
                    .PicaNtxGross_4 = VarToCOMP3(PicaNtxGross(3), 5, 2)
                    .PicaNtxGross_5 = VarToCOMP3(PicaNtxGross(4), 5, 2)
                    .PicaTaiTax_1 = VarToCOMP3(PicaTaiTax(0), 5, 2)
                    .PicaTaiTax_2 = VarToCOMP3(PicaTaiTax(1), 5, 2)
                    .PicaTaiTax_3 = VarToCOMP3(PicaTaiTax(2), 5, 2)
                    .PicaTaiTax_4 = VarToCOMP3(PicaTaiTax(3), 5, 2)
                    .PicaTaiTax_5 = VarToCOMP3(PicaTaiTax(4), 5, 2)
                    .PicaAtax_1 = VarToCOMP3(PicaAtax(0), 5, 2)
                    .PicaAtax_2 = VarToCOMP3(PicaAtax(1), 5, 2)
                    .PicaAtax_3 = VarToCOMP3(PicaAtax(2), 5, 2)
                    .PicaAtax_4 = VarToCOMP3(PicaAtax(3), 5, 2)
                    .PicaAtax_5 = VarToCOMP3(PicaAtax(4), 5, 2)
                    ' The remaining single amounts are converted one field at a time with the same
                    ' 5 and 2 arguments.
                    .PicaFicaGross = VarToCOMP3(PicaFicaGross, 5, 2)
                    .PicaFica = VarToCOMP3(PicaFica, 5, 2)
                    .PicaMedicareGross = VarToCOMP3(PicaMedicareGross, 5, 2)
                    .PicaMedicare = VarToCOMP3(PicaMedicare, 5, 2)
                    .PicaSurvBen = VarToCOMP3(PicaSurvBen, 5, 2)
                    .PicaSdiGross = VarToCOMP3(PicaSdiGross, 5, 2)
                    .PicaSdi = VarToCOMP3(PicaSdi, 5, 2)
                    .PicaSuiGross = VarToCOMP3(PicaSuiGross, 5, 2)
                    .PicaSui = VarToCOMP3(PicaSui, 5, 2)
                    ' Unlike the five-element arrays above, PicaRetSPaid is read only at indexes 0
                    ' to 2, so three elements are enough and any further elements are ignored.
                    .PicaRetSPaid_1 = VarToCOMP3(PicaRetSPaid(0), 5, 2)
                    .PicaRetSPaid_2 = VarToCOMP3(PicaRetSPaid(1), 5, 2)
                    .PicaRetSPaid_3 = VarToCOMP3(PicaRetSPaid(2), 5, 2)
                    .PicaDed = VarToCOMP3(PicaDed, 5, 2)
                    .PicaEic = VarToCOMP3(PicaEic, 5, 2)
                    .PicaNetPay = VarToCOMP3(PicaNetPay, 5, 2)
                    ' PicaRetSTs, PicaRetSEmpr and PicaRetSSubj are each read at three indexes,
                    ' feeding their _1 to _3 fields.
                    .PicaRetSTs_1 = VarToCOMP3(PicaRetSTs(0), 5, 2)
                    .PicaRetSTs_2 = VarToCOMP3(PicaRetSTs(1), 5, 2)
                    .PicaRetSTs_3 = VarToCOMP3(PicaRetSTs(2), 5, 2)
                    .PicaRetSEmpr_1 = VarToCOMP3(PicaRetSEmpr(0), 5, 2)
                    .PicaRetSEmpr_2 = VarToCOMP3(PicaRetSEmpr(1), 5, 2)
                    .PicaRetSEmpr_3 = VarToCOMP3(PicaRetSEmpr(2), 5, 2)
                    .PicaRetSSubj_1 = VarToCOMP3(PicaRetSSubj(0), 5, 2)
                    .PicaRetSSubj_2 = VarToCOMP3(PicaRetSSubj(1), 5, 2)
                    .PicaRetSSubj_3 = VarToCOMP3(PicaRetSSubj(2), 5, 2)
                    .PicaFicaEmpr = VarToCOMP3(PicaFicaEmpr, 5, 2)
                    .PicaMediEmpr = VarToCOMP3(PicaMediEmpr, 5, 2)
                    If PicaPayLoc IsNot Nothing Then
                        ' Width 4; a Nothing value becomes four spaces.
                        .PicaPayLoc = VBStrToHPStr(PicaPayLoc.PadRight(4), 4)
                    Else
                        .PicaPayLoc = VBStrToHPStr(Space(4), 4)
                    End If
                    ' These option and flag fields are one character wide. An empty string and
                    ' Nothing both give a single space, and a longer value is passed at its full
                    ' length because PadRight does not shorten it.
                    If PicaStrsOption IsNot Nothing Then
                        .PicaStrsOption = VBStrToHPStr(PicaStrsOption.PadRight(1), 1)
                    Else
                        .PicaStrsOption = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaPersOption IsNot Nothing Then
                        .PicaPersOption = VBStrToHPStr(PicaPersOption.PadRight(1), 1)
                    Else
                        .PicaPersOption = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaFicaOption IsNot Nothing Then
                        .PicaFicaOption = VBStrToHPStr(PicaFicaOption.PadRight(1), 1)
                    Else
                        .PicaFicaOption = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaRegSup IsNot Nothing Then
                        .PicaRegSup = VBStrToHPStr(PicaRegSup.PadRight(1), 1)
                    Else
                        .PicaRegSup = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaDefMediFlag IsNot Nothing Then
                        .PicaDefMediFlag = VBStrToHPStr(PicaDefMediFlag.PadRight(1), 1)
                    Else
                        .PicaDefMediFlag = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaVersion IsNot Nothing Then
                        .PicaVersion = VBStrToHPStr(PicaVersion.PadRight(1), 1)
                    Else
                        .PicaVersion = VBStrToHPStr(Space(1), 1)
                    End If
                    ' The PicaAddRetSPaid and PicaAddRetSTs arrays are read at only two indexes
                    ' each, so two elements are enough.
                    .PicaAddRetSPaid_1 = VarToCOMP3(PicaAddRetSPaid(0), 5, 2)
                    .PicaAddRetSPaid_2 = VarToCOMP3(PicaAddRetSPaid(1), 5, 2)
                    .PicaAddRetSTs_1 = VarToCOMP3(PicaAddRetSTs(0), 5, 2)
                    .PicaAddRetSTs_2 = VarToCOMP3(PicaAddRetSTs(1), 5, 2)
                    ' The additional amounts are scalars converted with the same arguments as the
                    ' main amounts.
                    .PicaAddFica = VarToCOMP3(PicaAddFica, 5, 2)
                    .PicaAddFicaGross = VarToCOMP3(PicaAddFicaGross, 5, 2)
                    .PicaAddMedicare = VarToCOMP3(PicaAddMedicare, 5, 2)
                    .PicaAddMedicareGross = VarToCOMP3(PicaAddMedicareGross, 5, 2)
                    .PicaAddSdi = VarToCOMP3(PicaAddSdi, 5, 2)
                    .PicaAddSdiGross = VarToCOMP3(PicaAddSdiGross, 5, 2)
                    .PicaAddSui = VarToCOMP3(PicaAddSui, 5, 2)
                    .PicaAddSuiGross = VarToCOMP3(PicaAddSuiGross, 5, 2)
                    ' The birth date, like the other dates, goes to VBDateToCOMP unchecked.
                    .PicaBirthDate = VBDateToCOMP(PicaBirthDate)
                    If PicaTrs373b IsNot Nothing Then
                        .PicaTrs373b = VBStrToHPStr(PicaTrs373b.PadRight(1), 1)
                    Else
                        .PicaTrs373b = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaRetOverride IsNot Nothing Then
                        .PicaRetOverride = VBStrToHPStr(PicaRetOverride.PadRight(1), 1)
                    Else
                        .PicaRetOverride = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaBalOfContract IsNot Nothing Then
                        .PicaBalOfContract = VBStrToHPStr(PicaBalOfContract.PadRight(1), 1)
                    Else
                        .PicaBalOfContract = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaTaxCalcType IsNot Nothing Then
                        .PicaTaxCalcType = VBStrToHPStr(PicaTaxCalcType.PadRight(1), 1)
                    Else
                        .PicaTaxCalcType = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicaDpoFlag IsNot Nothing Then
                        ' Width 2, unlike the one-character flags just above it.
                        .PicaDpoFlag = VBStrToHPStr(PicaDpoFlag.PadRight(2), 2)
                    Else
                        .PicaDpoFlag = VBStrToHPStr(Space(2), 2)
                    End If
                    ' The term and hire dates are converted the same way as the period dates;
                    ' neither is checked against the other.
                    .PicaTermDate = VBDateToCOMP(PicaTermDate)
                    .PicaHireDate = VBDateToCOMP(PicaHireDate)
                    If PicaAnnTaxFactor IsNot Nothing Then
                        ' Width 2, padded or blank-filled by the usual rule.
                        .PicaAnnTaxFactor = VBStrToHPStr(PicaAnnTaxFactor.PadRight(2), 2)
                    Else
                        .PicaAnnTaxFactor = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicaAuditId IsNot Nothing Then
                        .PicaAuditId = VBStrToHPStr(PicaAuditId.PadRight(4), 4)
                    Else
                        .PicaAuditId = VBStrToHPStr(Space(4), 4)
                    End If
                    ' The audit date uses the same date converter as the other dates.
                    .PicaAuditDate = VBDateToCOMP(PicaAuditDate)
                    ' The audit time uses VarToCOMP with 8 rather than the date converter, and it
                    ' too is passed without a Nothing check.
                    .PicaAuditTime = VarToCOMP(PicaAuditTime, 8)
                    ' The result is read only after every field above has been assigned, so it
                    ' reflects all the conversions made in this call.
                    AsString = .AsString
                End With
            Catch oSX As System.Exception
                ' The message box shows the original message and stack trace, and it must be
                ' dismissed before the exception below is thrown.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>" & "XPI_D_BELRERA_RET_PCA" & ".  message>" & oSX.Message.ToString & "<stacktrace>" & oSX.StackTrace.ToString)
                ' The caller receives a new ApplicationException whose text repeats the original
                ' message and stack trace. The original exception is not attached as its inner
                ' exception, so handlers that test for a specific exception type will only ever
                ' see ApplicationException.
                Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>" & "XPI_D_BELRERA_RET_PCA" & ".  message>" & oSX.Message.ToString & "<stacktrace>" & oSX.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
'end of root class PERPAY
