' Builds the fixed-length record text for one M_DED_SCHEDULE entry of the PERPAY masterfile, in
' one of two layouts chosen by the caller's format name. AsString also serves the
' IMasterfileRetriever interface. It copies every property of the structure into a layout member,
' sQDBIInt for the QDBI format and sHPInt for any other name, passing each value through a
' QSSHPNET converter with a fixed width, and then returns that member's own AsString text. Null
' strings become blanks of the field's width before conversion, so a partly filled structure still
' yields every field. Any failure is shown in a message box and rethrown as an
' ApplicationException.
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region " Masterfile "

    Partial Public Structure M_DED_SCHEDULE
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " Public Methods "

        ''' <summary>
        ''' Sets the values of the structures properties to a string that matches the data file this structure duplicates.
        ''' </summary>
        ''' <returns>A fix length string that can be written to the data file</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' Holds the converted record. Only the selected branch assigns it, and each branch
            ' either assigns it or throws, so the Return at the end never hands back an unset
            ' value after a failure.
            Dim returnString As String

            ' The format name is upper-cased and trimmed before matching, so "qdbi", " QDBI " and
            ' "Qdbi" all take the QDBI layout. Every other value, including an empty string or a
            ' near miss such as "QDB", falls to Case Else and gets the HP layout rather than an
            ' error, so a misspelt format name produces a record in the other layout without any
            ' warning.
            Select Case Trim(UCase(DataFormatString))
                ' QDBI layout. Most fields use the same widths and converters as the HP branch
                ' below. The differences are: MdsDiNo (width 3, InflateString), MdsYrNo (width 4,
                ' VBStrToQDBIYear), MdsAuditId (width 8), the factor fields (VarToQDBISignedNum
                ' instead of VarToCOMP3), and the audit date and time converters. A field added or
                ' resized in one branch has no effect on the other.
                Case Is = "QDBI"
                    ' Any exception in the field copies is caught below, including an out-of-range
                    ' array index, a null array or a converter failure. No partial string is
                    ' returned, because returnString is only set on the last line of the block.
                    Try
                        ' The assignments go straight into this structure's sQDBIInt member. Each
                        ' field named below is therefore overwritten on every QDBI call, whatever
                        ' an earlier call left there.
                        With sQDBIInt
                            ' MdsDiNo is the only field that goes through InflateString, with
                            ' width 3, fill character "0" and False. The HP branch gives the same
                            ' property only width 2. A null value is replaced by three spaces
                            ' before the call, so null and blank reach the converter identically.
                            ' Example: MdsDiNo = "7" becomes "7  " after PadRight(3) and is then
                            ' handed to InflateString with those arguments.
                            If Not MdsDiNo Is Nothing Then .MdsDiNo = QSSHPNET.InflateString(MdsDiNo.PadRight(3), 3, "0", False) Else .MdsDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' MdsYrNo is padded to 4 characters and converted with VBStrToQDBIYear
                            ' and the "XXXX" argument, while the HP branch stores the same
                            ' property as plain 2-character text. Example: "98" is padded to "98
                            ' " before conversion, and a null MdsYrNo is sent as four spaces.
                            If Not MdsYrNo Is Nothing Then .MdsYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(MdsYrNo.PadRight(4), "XXXX") Else .MdsYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            ' This is the pattern for every text field from here on. A non-null
                            ' value is right-padded with spaces to the field width and passed to
                            ' VBStrToHPStr together with that width. A null value is replaced by
                            ' Space(width). PadRight only lengthens, so "A" becomes "A " but "ABC"
                            ' stays "ABC" and reaches the converter longer than its 2-character
                            ' width.
                            If Not MdsDedSched Is Nothing Then .MdsDedSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsDedSched.PadRight(2), 2) Else .MdsDedSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' MdsSeqNo has the same 2-character width as MdsDedSched, in both
                            ' layouts.
                            If Not MdsSeqNo Is Nothing Then .MdsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsSeqNo.PadRight(2), 2) Else .MdsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' At 30 characters, MdsDedSchedDesc is the widest text field apart
                            ' from MdsRfu. A 12-character value is sent as that text plus 18
                            ' trailing spaces.
                            If Not MdsDedSchedDesc Is Nothing Then .MdsDedSchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsDedSchedDesc.PadRight(30), 30) Else .MdsDedSchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Not MdsClass Is Nothing Then .MdsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsClass.PadRight(2), 2) Else .MdsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The 13 MdsPayroll entries come from a zero-based array and land in
                            ' the one-based fields MdsPayroll_1 to MdsPayroll_13, so element 0
                            ' goes to _1 and element 12 to _13. The array must exist and hold at
                            ' least 13 elements. A null array or a shorter one throws here, and
                            ' the Catch below turns that into a message box and an
                            ' ApplicationException. Elements past index 12 are never read.
                            If Not MdsPayroll(0) Is Nothing Then .MdsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(0).PadRight(2), 2) Else .MdsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(1) Is Nothing Then .MdsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(1).PadRight(2), 2) Else .MdsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(2) Is Nothing Then .MdsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(2).PadRight(2), 2) Else .MdsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(3) Is Nothing Then .MdsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(3).PadRight(2), 2) Else .MdsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(4) Is Nothing Then .MdsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(4).PadRight(2), 2) Else .MdsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(5) Is Nothing Then .MdsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(5).PadRight(2), 2) Else .MdsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(6) Is Nothing Then .MdsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(6).PadRight(2), 2) Else .MdsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(7) Is Nothing Then .MdsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(7).PadRight(2), 2) Else .MdsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(8) Is Nothing Then .MdsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(8).PadRight(2), 2) Else .MdsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(9) Is Nothing Then .MdsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(9).PadRight(2), 2) Else .MdsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(10) Is Nothing Then .MdsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(10).PadRight(2), 2) Else .MdsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(11) Is Nothing Then .MdsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(11).PadRight(2), 2) Else .MdsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Index 12 is the last element read, which is what sets the minimum
                            ' array length of 13.
                            If Not MdsPayroll(12) Is Nothing Then .MdsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(12).PadRight(2), 2) Else .MdsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' MdsPayrollFlag uses the same zero-to-one-based mapping and
                            ' 13-element minimum as MdsPayroll, with each entry padded to 2
                            ' characters. Element n of each array ends up in the fields with
                            ' suffix n+1, so the two arrays stay paired by position.
                            If Not MdsPayrollFlag(0) Is Nothing Then .MdsPayrollFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(0).PadRight(2), 2) Else .MdsPayrollFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(1) Is Nothing Then .MdsPayrollFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(1).PadRight(2), 2) Else .MdsPayrollFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(2) Is Nothing Then .MdsPayrollFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(2).PadRight(2), 2) Else .MdsPayrollFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(3) Is Nothing Then .MdsPayrollFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(3).PadRight(2), 2) Else .MdsPayrollFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(4) Is Nothing Then .MdsPayrollFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(4).PadRight(2), 2) Else .MdsPayrollFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(5) Is Nothing Then .MdsPayrollFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(5).PadRight(2), 2) Else .MdsPayrollFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(6) Is Nothing Then .MdsPayrollFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(6).PadRight(2), 2) Else .MdsPayrollFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(7) Is Nothing Then .MdsPayrollFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(7).PadRight(2), 2) Else .MdsPayrollFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(8) Is Nothing Then .MdsPayrollFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(8).PadRight(2), 2) Else .MdsPayrollFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(9) Is Nothing Then .MdsPayrollFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(9).PadRight(2), 2) Else .MdsPayrollFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(10) Is Nothing Then .MdsPayrollFlag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(10).PadRight(2), 2) Else .MdsPayrollFlag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(11) Is Nothing Then .MdsPayrollFlag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(11).PadRight(2), 2) Else .MdsPayrollFlag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(12) Is Nothing Then .MdsPayrollFlag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(12).PadRight(2), 2) Else .MdsPayrollFlag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The MdsEmprFactor elements have no null check. Each raw element is
                            ' handed to VarToQDBISignedNum with the arguments 5 and 2, and that
                            ' converter decides how an unset or non-numeric element is treated. As
                            ' with the payroll arrays, the array needs at least 13 elements; index
                            ' 0 fills MdsEmprFactor_1.
                            .MdsEmprFactor_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(0), 5, 2)
                            .MdsEmprFactor_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(1), 5, 2)
                            .MdsEmprFactor_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(2), 5, 2)
                            .MdsEmprFactor_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(3), 5, 2)
                            .MdsEmprFactor_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(4), 5, 2)
                            .MdsEmprFactor_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(5), 5, 2)
                            .MdsEmprFactor_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(6), 5, 2)
                            .MdsEmprFactor_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(7), 5, 2)
                            .MdsEmprFactor_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(8), 5, 2)
                            .MdsEmprFactor_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(9), 5, 2)
                            .MdsEmprFactor_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(10), 5, 2)
                            .MdsEmprFactor_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(11), 5, 2)
                            ' Index 12 fills MdsEmprFactor_13, the last of this set.
                            .MdsEmprFactor_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmprFactor(12), 5, 2)
                            ' MdsEmpeFactor uses the same converter and the same 5 and 2 arguments
                            ' as MdsEmprFactor, so both sets are encoded alike in this layout. The
                            ' HP branch gives both sets VarToCOMP3 with these arguments instead.
                            .MdsEmpeFactor_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(0), 5, 2)
                            .MdsEmpeFactor_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(1), 5, 2)
                            .MdsEmpeFactor_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(2), 5, 2)
                            .MdsEmpeFactor_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(3), 5, 2)
                            .MdsEmpeFactor_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(4), 5, 2)
                            .MdsEmpeFactor_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(5), 5, 2)
                            .MdsEmpeFactor_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(6), 5, 2)
                            .MdsEmpeFactor_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(7), 5, 2)
                            .MdsEmpeFactor_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(8), 5, 2)
                            .MdsEmpeFactor_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(9), 5, 2)
                            .MdsEmpeFactor_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(10), 5, 2)
                            .MdsEmpeFactor_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(11), 5, 2)
                            .MdsEmpeFactor_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MdsEmpeFactor(12), 5, 2)
                            ' The MdsEmprFlag and MdsEmpeFlag values are separate scalar
                            ' properties, not arrays, and are written in interleaved order:
                            ' MdsEmprFlag1, MdsEmpeFlag1, MdsEmprFlag2 and so on up to 13. Each is
                            ' one character wide. An empty string is padded to a single space and
                            ' a null flag is sent as Space(1). A longer value such as "YN" passes
                            ' through PadRight(1) unchanged.
                            If Not MdsEmprFlag1 Is Nothing Then .MdsEmprFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag1.PadRight(1), 1) Else .MdsEmprFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag1 Is Nothing Then .MdsEmpeFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag1.PadRight(1), 1) Else .MdsEmpeFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag2 Is Nothing Then .MdsEmprFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag2.PadRight(1), 1) Else .MdsEmprFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag2 Is Nothing Then .MdsEmpeFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag2.PadRight(1), 1) Else .MdsEmpeFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag3 Is Nothing Then .MdsEmprFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag3.PadRight(1), 1) Else .MdsEmprFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag3 Is Nothing Then .MdsEmpeFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag3.PadRight(1), 1) Else .MdsEmpeFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag4 Is Nothing Then .MdsEmprFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag4.PadRight(1), 1) Else .MdsEmprFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag4 Is Nothing Then .MdsEmpeFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag4.PadRight(1), 1) Else .MdsEmpeFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag5 Is Nothing Then .MdsEmprFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag5.PadRight(1), 1) Else .MdsEmprFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag5 Is Nothing Then .MdsEmpeFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag5.PadRight(1), 1) Else .MdsEmpeFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag6 Is Nothing Then .MdsEmprFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag6.PadRight(1), 1) Else .MdsEmprFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag6 Is Nothing Then .MdsEmpeFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag6.PadRight(1), 1) Else .MdsEmpeFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag7 Is Nothing Then .MdsEmprFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag7.PadRight(1), 1) Else .MdsEmprFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag7 Is Nothing Then .MdsEmpeFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag7.PadRight(1), 1) Else .MdsEmpeFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag8 Is Nothing Then .MdsEmprFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag8.PadRight(1), 1) Else .MdsEmprFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag8 Is Nothing Then .MdsEmpeFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag8.PadRight(1), 1) Else .MdsEmpeFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag9 Is Nothing Then .MdsEmprFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag9.PadRight(1), 1) Else .MdsEmprFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag9 Is Nothing Then .MdsEmpeFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag9.PadRight(1), 1) Else .MdsEmpeFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag10 Is Nothing Then .MdsEmprFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag10.PadRight(1), 1) Else .MdsEmprFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag10 Is Nothing Then .MdsEmpeFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag10.PadRight(1), 1) Else .MdsEmpeFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag11 Is Nothing Then .MdsEmprFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag11.PadRight(1), 1) Else .MdsEmprFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag11 Is Nothing Then .MdsEmpeFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag11.PadRight(1), 1) Else .MdsEmpeFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag12 Is Nothing Then .MdsEmprFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag12.PadRight(1), 1) Else .MdsEmprFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag12 Is Nothing Then .MdsEmpeFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag12.PadRight(1), 1) Else .MdsEmpeFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag13 Is Nothing Then .MdsEmprFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag13.PadRight(1), 1) Else .MdsEmprFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' MdsEmpeFlag13 closes the flag block. Because these are 26 named
                            ' properties rather than arrays, adding a position means adding lines
                            ' here and in the HP branch.
                            If Not MdsEmpeFlag13 Is Nothing Then .MdsEmpeFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag13.PadRight(1), 1) Else .MdsEmpeFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Thirteen 8-character values come from the zero-based MdsUserField
                            ' array and map to MdsUserField_1 to _13 in the same way as the
                            ' payroll arrays. The array likewise needs at least 13 elements. A
                            ' null element is written from eight spaces.
                            If Not MdsUserField(0) Is Nothing Then .MdsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(0).PadRight(8), 8) Else .MdsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(1) Is Nothing Then .MdsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(1).PadRight(8), 8) Else .MdsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(2) Is Nothing Then .MdsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(2).PadRight(8), 8) Else .MdsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(3) Is Nothing Then .MdsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(3).PadRight(8), 8) Else .MdsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(4) Is Nothing Then .MdsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(4).PadRight(8), 8) Else .MdsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(5) Is Nothing Then .MdsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(5).PadRight(8), 8) Else .MdsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(6) Is Nothing Then .MdsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(6).PadRight(8), 8) Else .MdsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(7) Is Nothing Then .MdsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(7).PadRight(8), 8) Else .MdsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(8) Is Nothing Then .MdsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(8).PadRight(8), 8) Else .MdsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(9) Is Nothing Then .MdsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(9).PadRight(8), 8) Else .MdsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(10) Is Nothing Then .MdsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(10).PadRight(8), 8) Else .MdsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(11) Is Nothing Then .MdsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(11).PadRight(8), 8) Else .MdsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(12) Is Nothing Then .MdsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(12).PadRight(8), 8) Else .MdsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' MdsRfu is the widest text field, at 52 characters. A null value is
                            ' converted from 52 spaces, exactly as a blank value would be.
                            If Not MdsRfu Is Nothing Then .MdsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsRfu.PadRight(52), 52) Else .MdsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(52), 52)
                            ' MdsAuditId is 8 characters wide in this layout but only 4 in the HP
                            ' branch. Example: a 6-character id is padded to 8 here, but in the HP
                            ' branch it is passed unshortened at 6 characters, since PadRight(4)
                            ' does not cut.
                            If Not MdsAuditId Is Nothing Then .MdsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsAuditId.PadRight(8), 8) Else .MdsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' MdsAuditDate is passed straight to VBDateToHPUnsignedNum with no
                            ' null check. This branch uses HP-named converters for both audit
                            ' values, while the HP branch uses VBDateToCOMP and VarToCOMP.
                            .MdsAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MdsAuditDate)
                            ' MdsAuditTime is converted with the arguments 8 and 0, the same pair
                            ' the HP branch passes to VarToCOMP.
                            .MdsAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MdsAuditTime, 8, 0)
                            ' The layout member's own AsString produces the result only after
                            ' every field has been assigned. If any line above threw, this line is
                            ' skipped and returnString stays unassigned; the Catch then always
                            ' rethrows, so that value is never returned.
                            returnString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox shows the failure text, including the stack trace, and blocks
                        ' this thread until the dialog is dismissed. The exception below is only
                        ' thrown after that.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The failure is rethrown as a new ApplicationException. Its text names
                        ' the class and structure and embeds the original message and stack trace,
                        ' but the original exception object is not attached. Callers therefore see
                        ' only ApplicationException and this text.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Case Else is the HP layout and also the fallback for any unrecognised format
                ' name. It fills sHPInt instead of sQDBIInt, so a call in one format leaves the
                ' other layout member as it was.
                Case Else
                    ' Failures here are handled the same way as in the QDBI branch and with the
                    ' same message text, so the message alone does not show which layout was being
                    ' built.
                    Try
                        ' As with sQDBIInt, each field of sHPInt named below is reassigned on
                        ' every call that reaches this branch.
                        With sHPInt
                            ' Here MdsDiNo is plain 2-character text, converted by VBStrToHPStr
                            ' rather than InflateString, so no "0" fill argument is involved.
                            ' Example: "7" becomes "7 " before conversion. A 3-character value
                            ' passes at full length, because PadRight(2) does not cut it.
                            If Not MdsDiNo Is Nothing Then .MdsDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsDiNo.PadRight(2), 2) Else .MdsDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' MdsYrNo is also plain 2-character text in this layout, with no year
                            ' conversion. "98" passes as is, but "1998" stays "1998" after
                            ' PadRight(2) and reaches VBStrToHPStr longer than the width it is
                            ' given.
                            If Not MdsYrNo Is Nothing Then .MdsYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsYrNo.PadRight(2), 2) Else .MdsYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' From MdsDedSched through MdsClass, the widths (2, 2, 30 and 2) match
                            ' the QDBI branch.
                            If Not MdsDedSched Is Nothing Then .MdsDedSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsDedSched.PadRight(2), 2) Else .MdsDedSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsSeqNo Is Nothing Then .MdsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsSeqNo.PadRight(2), 2) Else .MdsSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsDedSchedDesc Is Nothing Then .MdsDedSchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsDedSchedDesc.PadRight(30), 30) Else .MdsDedSchedDesc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Not MdsClass Is Nothing Then .MdsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsClass.PadRight(2), 2) Else .MdsClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' As in the QDBI branch, element 0 of MdsPayroll goes to field _1, and
                            ' the array needs at least 13 elements; a shorter array ends in the
                            ' Catch below.
                            If Not MdsPayroll(0) Is Nothing Then .MdsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(0).PadRight(2), 2) Else .MdsPayroll_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(1) Is Nothing Then .MdsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(1).PadRight(2), 2) Else .MdsPayroll_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(2) Is Nothing Then .MdsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(2).PadRight(2), 2) Else .MdsPayroll_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(3) Is Nothing Then .MdsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(3).PadRight(2), 2) Else .MdsPayroll_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(4) Is Nothing Then .MdsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(4).PadRight(2), 2) Else .MdsPayroll_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(5) Is Nothing Then .MdsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(5).PadRight(2), 2) Else .MdsPayroll_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(6) Is Nothing Then .MdsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(6).PadRight(2), 2) Else .MdsPayroll_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(7) Is Nothing Then .MdsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(7).PadRight(2), 2) Else .MdsPayroll_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(8) Is Nothing Then .MdsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(8).PadRight(2), 2) Else .MdsPayroll_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(9) Is Nothing Then .MdsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(9).PadRight(2), 2) Else .MdsPayroll_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(10) Is Nothing Then .MdsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(10).PadRight(2), 2) Else .MdsPayroll_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(11) Is Nothing Then .MdsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(11).PadRight(2), 2) Else .MdsPayroll_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayroll(12) Is Nothing Then .MdsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayroll(12).PadRight(2), 2) Else .MdsPayroll_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' MdsPayrollFlag entries are 2 characters wide and keep the same
                            ' positional pairing with MdsPayroll as in the QDBI branch.
                            If Not MdsPayrollFlag(0) Is Nothing Then .MdsPayrollFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(0).PadRight(2), 2) Else .MdsPayrollFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(1) Is Nothing Then .MdsPayrollFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(1).PadRight(2), 2) Else .MdsPayrollFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(2) Is Nothing Then .MdsPayrollFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(2).PadRight(2), 2) Else .MdsPayrollFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(3) Is Nothing Then .MdsPayrollFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(3).PadRight(2), 2) Else .MdsPayrollFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(4) Is Nothing Then .MdsPayrollFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(4).PadRight(2), 2) Else .MdsPayrollFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(5) Is Nothing Then .MdsPayrollFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(5).PadRight(2), 2) Else .MdsPayrollFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(6) Is Nothing Then .MdsPayrollFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(6).PadRight(2), 2) Else .MdsPayrollFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(7) Is Nothing Then .MdsPayrollFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(7).PadRight(2), 2) Else .MdsPayrollFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(8) Is Nothing Then .MdsPayrollFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(8).PadRight(2), 2) Else .MdsPayrollFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(9) Is Nothing Then .MdsPayrollFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(9).PadRight(2), 2) Else .MdsPayrollFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(10) Is Nothing Then .MdsPayrollFlag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(10).PadRight(2), 2) Else .MdsPayrollFlag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(11) Is Nothing Then .MdsPayrollFlag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(11).PadRight(2), 2) Else .MdsPayrollFlag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not MdsPayrollFlag(12) Is Nothing Then .MdsPayrollFlag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsPayrollFlag(12).PadRight(2), 2) Else .MdsPayrollFlag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' In this layout the factors go through VarToCOMP3 with the same 5 and
                            ' 2 arguments that the QDBI branch gives VarToQDBISignedNum, so only
                            ' the encoding routine differs between the two. Elements are again
                            ' passed without a null check.
                            .MdsEmprFactor_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(0), 5, 2)
                            .MdsEmprFactor_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(1), 5, 2)
                            .MdsEmprFactor_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(2), 5, 2)
                            .MdsEmprFactor_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(3), 5, 2)
                            .MdsEmprFactor_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(4), 5, 2)
                            .MdsEmprFactor_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(5), 5, 2)
                            .MdsEmprFactor_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(6), 5, 2)
                            .MdsEmprFactor_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(7), 5, 2)
                            .MdsEmprFactor_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(8), 5, 2)
                            .MdsEmprFactor_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(9), 5, 2)
                            .MdsEmprFactor_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(10), 5, 2)
                            .MdsEmprFactor_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(11), 5, 2)
                            .MdsEmprFactor_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmprFactor(12), 5, 2)
                            ' MdsEmpeFactor elements 0 to 12 fill MdsEmpeFactor_1 to _13, using
                            ' the same converter and arguments as the MdsEmprFactor block above.
                            .MdsEmpeFactor_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(0), 5, 2)
                            .MdsEmpeFactor_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(1), 5, 2)
                            .MdsEmpeFactor_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(2), 5, 2)
                            .MdsEmpeFactor_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(3), 5, 2)
                            .MdsEmpeFactor_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(4), 5, 2)
                            .MdsEmpeFactor_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(5), 5, 2)
                            .MdsEmpeFactor_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(6), 5, 2)
                            .MdsEmpeFactor_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(7), 5, 2)
                            .MdsEmpeFactor_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(8), 5, 2)
                            .MdsEmpeFactor_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(9), 5, 2)
                            .MdsEmpeFactor_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(10), 5, 2)
                            .MdsEmpeFactor_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(11), 5, 2)
                            .MdsEmpeFactor_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(MdsEmpeFactor(12), 5, 2)
                            ' The flags are one character each and are written in the same
                            ' interleaved MdsEmprFlag/MdsEmpeFlag order as the QDBI branch. A null
                            ' flag is sent as a single space.
                            If Not MdsEmprFlag1 Is Nothing Then .MdsEmprFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag1.PadRight(1), 1) Else .MdsEmprFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag1 Is Nothing Then .MdsEmpeFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag1.PadRight(1), 1) Else .MdsEmpeFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag2 Is Nothing Then .MdsEmprFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag2.PadRight(1), 1) Else .MdsEmprFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag2 Is Nothing Then .MdsEmpeFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag2.PadRight(1), 1) Else .MdsEmpeFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag3 Is Nothing Then .MdsEmprFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag3.PadRight(1), 1) Else .MdsEmprFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag3 Is Nothing Then .MdsEmpeFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag3.PadRight(1), 1) Else .MdsEmpeFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag4 Is Nothing Then .MdsEmprFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag4.PadRight(1), 1) Else .MdsEmprFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag4 Is Nothing Then .MdsEmpeFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag4.PadRight(1), 1) Else .MdsEmpeFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag5 Is Nothing Then .MdsEmprFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag5.PadRight(1), 1) Else .MdsEmprFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag5 Is Nothing Then .MdsEmpeFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag5.PadRight(1), 1) Else .MdsEmpeFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag6 Is Nothing Then .MdsEmprFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag6.PadRight(1), 1) Else .MdsEmprFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag6 Is Nothing Then .MdsEmpeFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag6.PadRight(1), 1) Else .MdsEmpeFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag7 Is Nothing Then .MdsEmprFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag7.PadRight(1), 1) Else .MdsEmprFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag7 Is Nothing Then .MdsEmpeFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag7.PadRight(1), 1) Else .MdsEmpeFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag8 Is Nothing Then .MdsEmprFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag8.PadRight(1), 1) Else .MdsEmprFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag8 Is Nothing Then .MdsEmpeFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag8.PadRight(1), 1) Else .MdsEmpeFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag9 Is Nothing Then .MdsEmprFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag9.PadRight(1), 1) Else .MdsEmprFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag9 Is Nothing Then .MdsEmpeFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag9.PadRight(1), 1) Else .MdsEmpeFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag10 Is Nothing Then .MdsEmprFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag10.PadRight(1), 1) Else .MdsEmprFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag10 Is Nothing Then .MdsEmpeFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag10.PadRight(1), 1) Else .MdsEmpeFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag11 Is Nothing Then .MdsEmprFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag11.PadRight(1), 1) Else .MdsEmprFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag11 Is Nothing Then .MdsEmpeFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag11.PadRight(1), 1) Else .MdsEmpeFlag11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag12 Is Nothing Then .MdsEmprFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag12.PadRight(1), 1) Else .MdsEmprFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag12 Is Nothing Then .MdsEmpeFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag12.PadRight(1), 1) Else .MdsEmpeFlag12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmprFlag13 Is Nothing Then .MdsEmprFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmprFlag13.PadRight(1), 1) Else .MdsEmprFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not MdsEmpeFlag13 Is Nothing Then .MdsEmpeFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsEmpeFlag13.PadRight(1), 1) Else .MdsEmpeFlag13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The MdsUserField entries keep their 8-character width in both
                            ' layouts, unlike MdsAuditId, which shrinks to 4 here.
                            If Not MdsUserField(0) Is Nothing Then .MdsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(0).PadRight(8), 8) Else .MdsUserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(1) Is Nothing Then .MdsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(1).PadRight(8), 8) Else .MdsUserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(2) Is Nothing Then .MdsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(2).PadRight(8), 8) Else .MdsUserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(3) Is Nothing Then .MdsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(3).PadRight(8), 8) Else .MdsUserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(4) Is Nothing Then .MdsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(4).PadRight(8), 8) Else .MdsUserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(5) Is Nothing Then .MdsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(5).PadRight(8), 8) Else .MdsUserField_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(6) Is Nothing Then .MdsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(6).PadRight(8), 8) Else .MdsUserField_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(7) Is Nothing Then .MdsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(7).PadRight(8), 8) Else .MdsUserField_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(8) Is Nothing Then .MdsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(8).PadRight(8), 8) Else .MdsUserField_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(9) Is Nothing Then .MdsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(9).PadRight(8), 8) Else .MdsUserField_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(10) Is Nothing Then .MdsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(10).PadRight(8), 8) Else .MdsUserField_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(11) Is Nothing Then .MdsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(11).PadRight(8), 8) Else .MdsUserField_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not MdsUserField(12) Is Nothing Then .MdsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsUserField(12).PadRight(8), 8) Else .MdsUserField_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' MdsRfu keeps its 52-character width in this layout.
                            If Not MdsRfu Is Nothing Then .MdsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsRfu.PadRight(52), 52) Else .MdsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(52), 52)
                            ' MdsAuditId gets only 4 characters here, half the QDBI width.
                            ' Example: "AB" becomes "AB  ". "ABCDEFGH" passes unshortened because
                            ' PadRight(4) leaves it alone, while the converter still receives
                            ' width 4.
                            If Not MdsAuditId Is Nothing Then .MdsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MdsAuditId.PadRight(4), 4) Else .MdsAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' MdsAuditDate goes through VBDateToCOMP, again without a null check,
                            ' in place of the QDBI branch's VBDateToHPUnsignedNum.
                            .MdsAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MdsAuditDate)
                            ' MdsAuditTime uses VarToCOMP with the arguments 8 and 0, the same
                            ' pair used in the QDBI branch.
                            .MdsAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(MdsAuditTime, 8, 0)
                            ' The final text comes from sHPInt's own AsString and is reached only
                            ' when every assignment above has succeeded.
                            returnString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This is the same dialog as in the QDBI branch; it must be dismissed
                        ' before the exception below is raised.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The failure is rethrown as an ApplicationException carrying the original
                        ' message and stack trace as text, matching the QDBI branch. Callers
                        ' cannot tell the two layouts' failures apart by exception type.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

            ' This line is reached only after a branch has completed without error, so the value
            ' returned is always the selected layout member's AsString output. Any failure leaves
            ' the method through the rethrow instead.
            Return returnString

        End Function

#End Region

    End Structure

#End Region

End Class
