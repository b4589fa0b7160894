' Turns one fixed-layout bonus code record, given as a string, into a M_PC_BONUS_CODE value and
' hands it back through the IMasterfileRetriever interface. FromString picks one of two layouts
' from the format argument. The QDBI layout is parsed into the shared sQDBIInt structure, and any
' other format into the shared sHPInt structure. Each field is then converted into the public
' members. StringToObject wraps FromString for interface callers, while ObjectToString goes the
' other way through AsString. The three 20-slot arrays run in parallel, holding at each index an
' amount, a level and a bonus code taken from the same numbered source field.
Option Strict Off
Option Explicit On

Imports LorroZo.Databases
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Namespace Global.LorroZo
Namespace Databases
Partial Public Class PERPAY
    Partial Public Structure M_PC_BONUS_CODE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' One of the three key fields named in the layout comments, with MpbYrNo and MpbCode. In
        ''' the QDBI branch it is run through DeflateString with width 2 and a "0" fill; in the
        ''' other branch it is taken as stored.
        ''' </summary>
        Public MpbDiNo As String '         A 2, Key
        Public MpbYrNo As String '         A 2, Key
        Public MpbCode As String '         A 8, Key
        ''' <summary>
        ''' Each branch fills this from a different encoding: an unsigned number for QDBI and a COMP
        ''' value otherwise. Both conversions must keep producing a Date.
        ''' </summary>
        Public MpbAuditDate As Date '      P 6.0
        ''' <summary>
        ''' Converted with zero decimal places in both branches, so it always arrives as a whole
        ''' number.
        ''' </summary>
        Public MpbAuditTime As Integer '   P 6.0
        Public MpbAuditId As String '      A 4
        Public MpbName As String '         A 50
        Public MpbAbbr As String '         A 20
        Public MpbType As String '         A 1
        Public MpbRule As String '         A 3
        ''' <summary>
        ''' ArraySize(19) gives a VB upper bound of 19, which is 20 slots indexed 0 to 19.
        ''' FromString writes every one of them from source fields numbered 1 to 20, so slot i holds
        ''' field i+1; for example, MpbAmount_20 lands in MpbAmount(19).
        ''' </summary>
        <ArraySize(19)>
        Public MpbAmount() As Double '    P 5.2 Amt Assoc with Lvls.
        ''' <summary>
        ''' Parallel to MpbAmount and MpbLevelBonusCode: index 4 of each comes from the fifth
        ''' numbered source field. The three arrays must keep the same bounds and be read together
        ''' by index.
        ''' </summary>
        <ArraySize(19)>
        Public MpbLevel() As String '       A <N/A>
        ''' <summary>
        ''' Third parallel array. Its layout comment gives a 10-character width, unlike the 8 given
        ''' for MpbCode and MpbDefPayBonusCode.
        ''' </summary>
        <ArraySize(19)>
        Public MpbLevelBonusCode() As String '        A 10, bonus code asso with levels
        Public MpbProrateFlag As String '     A 1
        Public MpbUseFteFlag As String '      A 1
        Public MpbPayrollLoadFlag As String ' A 1
        Public MpbDPFlag As String '   A 1 DIR PAY
        Public MpbClassFlag As String '       A 1, WeekLong 
        Public MpbInclInHistFlag As String '  A 1
        ''' <summary>
        ''' Read as plain text in both branches, like the named flags before it.
        ''' </summary>
        Public MpbFlagsRfu As String '        A 76, Rfu for other flags
        Public MpbDefPayBonusCode As String ' A 8  default pay bonus code
        Public MpbLoadPayType As String '     A 2  Load Payroll Type
        ''' <summary>
        ''' Only the HP branch of FromString sets this. A value parsed from the QDBI layout keeps
        ''' whatever the New M_PC_BONUS_CODE(Nothing) call left in it.
        ''' </summary>
        Public MpbRfu As String '             A 392, RFU(127B-1-76-8-2)

        ''' <summary>
        ''' Shared by every M_PC_BONUS_CODE value. Each non-QDBI FromString call overwrites it with
        ''' the latest parsed record, and the conversions that follow read from it, so its contents
        ''' between calls reflect only the last HP record read.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Plays the same role as sHPInt for the QDBI layout. It is replaced at the start of each
        ''' QDBI parse and is also shared across all values of this structure.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Builds a new value rather than changing this one, so the instance it is called on keeps
        ''' its fields. The format test trims and uppercases the argument: " qdbi " picks the QDBI
        ''' layout, while an empty string or any other text falls to the HP layout. Any failure in
        ''' parsing or converting ends in the Catch below.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_PC_BONUS_CODE
            Try
                ' Every array element from 0 to 19 is assigned below. The arrays on rtn must
                ' therefore already exist after this call with an upper bound of at least 19;
                ' otherwise the first indexed assignment throws and is reported by the Catch.
                Dim rtn As New M_PC_BONUS_CODE(Nothing)
                '*****************************
                '*sQDBIInt is like logical view that was saved into the file via ToString function
                '*sHPInt is like a physical view of the data
                '--- position of the fields must match exactly what was defined in the physical file
                '--- THE ORDER OF THE FIELDS IN THE STRUCTMIZE FUNCTION IS THE SOURCE OF TRUTH FOR NOW
                '******************** QDBI **************
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' Fills the shared logical view first, because every assignment in this branch
                    ' reads from it. Each fixed-width field is then turned into a string with New
                    ' String before conversion.
                    sQDBIInt = sQDBIInt.FromString(str)
                    rtn.MpbDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MpbDiNo), 2, "0", True)
                    ' The year key needs its own QDBI conversion, with "XX" as the second
                    ' argument, whereas the HP branch reads it as plain text.
                    rtn.MpbYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.MpbYrNo), "XX")
                    rtn.MpbCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbCode))
                    ' In this layout the audit date and time come in as unsigned numbers. The time
                    ' uses zero decimal places.
                    rtn.MpbAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MpbAuditDate))
                    rtn.MpbAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MpbAuditTime), 0)
                    rtn.MpbAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbAuditId))
                    rtn.MpbName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbName))
                    rtn.MpbAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbAbbr))
                    rtn.MpbType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbType))
                    rtn.MpbRule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbRule))
                    ' Amounts are signed here and read with 2 decimal places, matching the .2 in
                    ' the P 5.2 field comment. Source field _1 goes to index 0, and so on up to
                    ' _20 at index 19.
                    rtn.MpbAmount(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_1), 2)
                    rtn.MpbAmount(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_2), 2)
                    rtn.MpbAmount(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_3), 2)
                    rtn.MpbAmount(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_4), 2)
                    rtn.MpbAmount(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_5), 2)
                    rtn.MpbAmount(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_6), 2)
                    rtn.MpbAmount(6) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_7), 2)
                    rtn.MpbAmount(7) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_8), 2)
                    rtn.MpbAmount(8) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_9), 2)
                    rtn.MpbAmount(9) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_10), 2)
                    rtn.MpbAmount(10) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_11), 2)
                    rtn.MpbAmount(11) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_12), 2)
                    rtn.MpbAmount(12) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_13), 2)
                    rtn.MpbAmount(13) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_14), 2)
                    rtn.MpbAmount(14) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_15), 2)
                    rtn.MpbAmount(15) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_16), 2)
                    rtn.MpbAmount(16) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_17), 2)
                    rtn.MpbAmount(17) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_18), 2)
                    rtn.MpbAmount(18) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_19), 2)
                    rtn.MpbAmount(19) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MpbAmount_20), 2)
                    ' Level and level bonus-code fields are plain text in both layouts. They use
                    ' the same index offset as the amounts, so all three arrays stay aligned.
                    rtn.MpbLevel(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_1))
                    rtn.MpbLevel(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_2))
                    rtn.MpbLevel(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_3))
                    rtn.MpbLevel(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_4))
                    rtn.MpbLevel(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_5))
                    rtn.MpbLevel(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_6))
                    rtn.MpbLevel(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_7))
                    rtn.MpbLevel(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_8))
                    rtn.MpbLevel(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_9))
                    rtn.MpbLevel(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_10))
                    rtn.MpbLevel(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_11))
                    rtn.MpbLevel(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_12))
                    rtn.MpbLevel(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_13))
                    rtn.MpbLevel(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_14))
                    rtn.MpbLevel(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_15))
                    rtn.MpbLevel(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_16))
                    rtn.MpbLevel(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_17))
                    rtn.MpbLevel(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_18))
                    rtn.MpbLevel(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_19))
                    rtn.MpbLevel(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevel_20))
                    rtn.MpbLevelBonusCode(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_1))
                    rtn.MpbLevelBonusCode(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_2))
                    rtn.MpbLevelBonusCode(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_3))
                    rtn.MpbLevelBonusCode(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_4))
                    rtn.MpbLevelBonusCode(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_5))
                    rtn.MpbLevelBonusCode(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_6))
                    rtn.MpbLevelBonusCode(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_7))
                    rtn.MpbLevelBonusCode(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_8))
                    rtn.MpbLevelBonusCode(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_9))
                    rtn.MpbLevelBonusCode(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_10))
                    rtn.MpbLevelBonusCode(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_11))
                    rtn.MpbLevelBonusCode(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_12))
                    rtn.MpbLevelBonusCode(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_13))
                    rtn.MpbLevelBonusCode(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_14))
                    rtn.MpbLevelBonusCode(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_15))
                    rtn.MpbLevelBonusCode(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_16))
                    rtn.MpbLevelBonusCode(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_17))
                    rtn.MpbLevelBonusCode(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_18))
                    rtn.MpbLevelBonusCode(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_19))
                    rtn.MpbLevelBonusCode(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLevelBonusCode_20))
                    ' The flag fields are copied as read; no value is checked or defaulted here.
                    rtn.MpbProrateFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbProrateFlag))
                    rtn.MpbUseFteFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbUseFteFlag))
                    rtn.MpbPayrollLoadFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbPayrollLoadFlag))
                    rtn.MpbDPFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbDPFlag))
                    rtn.MpbClassFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbClassFlag))
                    rtn.MpbInclInHistFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbInclInHistFlag))
                    rtn.MpbFlagsRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbFlagsRfu))
                    rtn.MpbDefPayBonusCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbDefPayBonusCode))
                    ' The QDBI branch ends here without assigning MpbRfu.
                    rtn.MpbLoadPayType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpbLoadPayType))
                Else
                    '********Normal hp file named fields *********
                    sHPInt = sHPInt.FromString(str)
                    ' The HP layout stores the key fields as plain text, so no zero padding or
                    ' year conversion is applied, unlike the QDBI branch.
                    rtn.MpbDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbDiNo))
                    rtn.MpbYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbYrNo))
                    rtn.MpbCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbCode))
                    ' Date and time are COMP-encoded in this layout, not unsigned numbers as in
                    ' the QDBI one. The time again uses zero decimal places.
                    rtn.MpbAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MpbAuditDate))
                    rtn.MpbAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.MpbAuditTime), 0)
                    rtn.MpbAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbAuditId))
                    rtn.MpbName = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbName))
                    rtn.MpbAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbAbbr))
                    rtn.MpbType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbType))
                    rtn.MpbRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbRule))
                    ' Amounts are COMP-3 here and are passed 5 and 2, which follow the P 5.2 field
                    ' comment. Any change to the amount layout has to be made to these arguments
                    ' as well, for all 20 lines.
                    rtn.MpbAmount(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_1), 5, 2)
                    rtn.MpbAmount(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_2), 5, 2)
                    rtn.MpbAmount(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_3), 5, 2)
                    rtn.MpbAmount(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_4), 5, 2)
                    rtn.MpbAmount(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_5), 5, 2)
                    rtn.MpbAmount(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_6), 5, 2)
                    rtn.MpbAmount(6) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_7), 5, 2)
                    rtn.MpbAmount(7) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_8), 5, 2)
                    rtn.MpbAmount(8) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_9), 5, 2)
                    rtn.MpbAmount(9) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_10), 5, 2)
                    rtn.MpbAmount(10) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_11), 5, 2)
                    rtn.MpbAmount(11) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_12), 5, 2)
                    rtn.MpbAmount(12) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_13), 5, 2)
                    rtn.MpbAmount(13) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_14), 5, 2)
                    rtn.MpbAmount(14) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_15), 5, 2)
                    rtn.MpbAmount(15) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_16), 5, 2)
                    rtn.MpbAmount(16) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_17), 5, 2)
                    rtn.MpbAmount(17) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_18), 5, 2)
                    rtn.MpbAmount(18) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_19), 5, 2)
                    rtn.MpbAmount(19) = QSSHPNET.COMP3ToVar(New String(sHPInt.MpbAmount_20), 5, 2)
                    ' Same text conversion and same 1-to-0 index offset as the QDBI branch, so
                    ' both layouts fill the arrays identically.
                    rtn.MpbLevel(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_1))
                    rtn.MpbLevel(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_2))
                    rtn.MpbLevel(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_3))
                    rtn.MpbLevel(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_4))
                    rtn.MpbLevel(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_5))
                    rtn.MpbLevel(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_6))
                    rtn.MpbLevel(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_7))
                    rtn.MpbLevel(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_8))
                    rtn.MpbLevel(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_9))
                    rtn.MpbLevel(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_10))
                    rtn.MpbLevel(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_11))
                    rtn.MpbLevel(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_12))
                    rtn.MpbLevel(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_13))
                    rtn.MpbLevel(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_14))
                    rtn.MpbLevel(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_15))
                    rtn.MpbLevel(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_16))
                    rtn.MpbLevel(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_17))
                    rtn.MpbLevel(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_18))
                    rtn.MpbLevel(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_19))
                    rtn.MpbLevel(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevel_20))
                    rtn.MpbLevelBonusCode(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_1))
                    rtn.MpbLevelBonusCode(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_2))
                    rtn.MpbLevelBonusCode(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_3))
                    rtn.MpbLevelBonusCode(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_4))
                    rtn.MpbLevelBonusCode(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_5))
                    rtn.MpbLevelBonusCode(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_6))
                    rtn.MpbLevelBonusCode(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_7))
                    rtn.MpbLevelBonusCode(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_8))
                    rtn.MpbLevelBonusCode(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_9))
                    rtn.MpbLevelBonusCode(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_10))
                    rtn.MpbLevelBonusCode(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_11))
                    rtn.MpbLevelBonusCode(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_12))
                    rtn.MpbLevelBonusCode(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_13))
                    rtn.MpbLevelBonusCode(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_14))
                    rtn.MpbLevelBonusCode(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_15))
                    rtn.MpbLevelBonusCode(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_16))
                    rtn.MpbLevelBonusCode(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_17))
                    rtn.MpbLevelBonusCode(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_18))
                    rtn.MpbLevelBonusCode(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_19))
                    rtn.MpbLevelBonusCode(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLevelBonusCode_20))
                    rtn.MpbProrateFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbProrateFlag))
                    rtn.MpbUseFteFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbUseFteFlag))
                    rtn.MpbPayrollLoadFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbPayrollLoadFlag))
                    rtn.MpbDPFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbDPFlag))
                    rtn.MpbClassFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbClassFlag))
                    rtn.MpbInclInHistFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbInclInHistFlag))
                    rtn.MpbFlagsRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbFlagsRfu))
                    rtn.MpbDefPayBonusCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbDefPayBonusCode))
                    rtn.MpbLoadPayType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbLoadPayType))
                    ' Only this layout carries the reserved tail into MpbRfu.
                    rtn.MpbRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpbRfu))
                End If
                ' The structure is returned by value, so the caller gets its own copy of the
                ' scalar fields. The arrays inside are reference types and are carried as
                ' references.
                Return rtn
            Catch ex As Exception
                ' Shows the error text, including the stack trace, in a message box before
                ' rethrowing. The call waits until the box is dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                ' The new exception carries the original message and stack trace only as text, not
                ' as an inner exception. Callers catching it see ApplicationException whatever the
                ' original type was.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Serializes this structure value through AsString, passing the same format string. This
        ''' makes it the counterpart of StringToObject for the chosen layout.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for reading. It delegates to FromString and boxes the result into
        ''' the interface, so the returned object is a separate copy of the parsed record. Parse
        ''' errors surface as the ApplicationException raised there.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return DirectCast(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure

End Class
End Namespace
End Namespace
