Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure M_STA_DED_PROFLE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-width record text for this profile in the layout named by
        ''' DataFormatString. Text fields are right-padded with spaces to their width, and Nothing
        ''' becomes blanks of that width. Rate, date and time values go to the numeric converters
        ''' without a Nothing check.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Matching ignores case and surrounding spaces, so " qdbi " also selects the database
            ' layout. Every other value, including an empty string or Nothing, falls through to
            ' the legacy layout. An unknown format name raises no error.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Everything from the first field conversion to the final AsString call runs
                ' inside this Try. The first exception from any converter or array index stops the
                ' remaining assignments, and no record text is returned for that call.
                Try
                    ' The With block writes each converted field into sQDBIInt, and the Return
                    ' below serializes that same structure, so the record text is built only from
                    ' these assignments. Each field set here is overwritten on every call through
                    ' this branch, so values from an earlier call are not carried over for these
                    ' fields.
                    With sQDBIInt
                        ' Only Nothing takes the Else path. Any other string is padded and
                        ' converted whatever its length. For example, "7" is passed to
                        ' InflateString as "7  " with width 3 and fill "0".
                        If MspDiNo IsNot Nothing Then
                            ' This is the only text field that differs at the start of the record
                            ' between layouts. Here it is three characters and goes through
                            ' InflateString with "0". The legacy branch uses two characters
                            ' through VBStrToHPStr. In a fixed-width record, changing this width
                            ' would move every later field.
                            .MspDiNo = QSSHPNET.InflateString(MspDiNo.PadRight(3), 3, "0", False)
                        Else
                            ' A Nothing value is written as blanks of the full field width rather
                            ' than skipped, so the field still fills its slot in the record.
                            .MspDiNo = QSSHPNET.InflateString(Strings.Space(3), 3, "0", False)
                        End If
                        ' Profile, SeqNo, Name and ProfileUse all follow one pattern. The value is
                        ' padded to the field width, or replaced by that many spaces when it is
                        ' Nothing, and then converted with the same width.
                        If MspProfile IsNot Nothing Then
                            ' PadRight only adds trailing spaces and never shortens, so a value
                            ' longer than six characters reaches VBStrToHPStr at full length. The
                            ' width argument alone then decides what is stored. For example, "AB"
                            ' becomes "AB    " before conversion.
                            .MspProfile = QSSHPNET.VBStrToHPStr(MspProfile.PadRight(6), 6)
                        Else
                            ' Strings.Space(6) is exactly the padded form of an all-blank value. A
                            ' Nothing profile and a profile of six spaces therefore give the
                            ' converter the same input and store the same field.
                            .MspProfile = QSSHPNET.VBStrToHPStr(Strings.Space(6), 6)
                        End If
                        ' The sequence number is handled as text, not as a number. "5" is padded
                        ' on the right to "5 ", so it is left-aligned with a trailing space rather
                        ' than zero-filled.
                        If MspSeqNo IsNot Nothing Then
                            .MspSeqNo = QSSHPNET.VBStrToHPStr(MspSeqNo.PadRight(2), 2)
                        Else
                            .MspSeqNo = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspName IsNot Nothing Then
                            ' The 30 appears twice, once for PadRight and once as the converter
                            ' width. Both must change together, or a short name would be padded to
                            ' one width and stored at another. The same pairing of equal widths
                            ' holds for every text field in both branches.
                            .MspName = QSSHPNET.VBStrToHPStr(MspName.PadRight(30), 30)
                        Else
                            .MspName = QSSHPNET.VBStrToHPStr(Strings.Space(30), 30)
                        End If
                        ' ProfileUse is two characters in both layouts, so the same value reaches
                        ' its converter as the same padded text in either branch.
                        If MspProfileUse IsNot Nothing Then
                            .MspProfileUse = QSSHPNET.VBStrToHPStr(MspProfileUse.PadRight(2), 2)
                        Else
                            .MspProfileUse = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        ' The ten-element arrays are read at indexes 0 through 9 and written to
                        ' the fields suffixed _1 through _10. If the array is Nothing or has fewer
                        ' than ten elements, this line throws, and the Catch below turns that into
                        ' an ApplicationException. Entries past index 9 are never written.
                        If MspStaDedCode(0) IsNot Nothing Then
                            ' Array index 0 goes to the field suffixed _1. This shift of one
                            ' between index and suffix holds for every element of all four arrays
                            ' in both branches, so any reordering must move the index and the
                            ' suffix together.
                            .MspStaDedCode_1 = QSSHPNET.VBStrToHPStr(MspStaDedCode(0).PadRight(4), 4)
                        Else
                            ' The Nothing check is made per element, so an array with some Nothing
                            ' entries is accepted. Each Nothing entry becomes four spaces in its
                            ' own slot, and the entries around it keep their values.
                            .MspStaDedCode_1 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(1) IsNot Nothing Then
                            .MspStaDedCode_2 = QSSHPNET.VBStrToHPStr(MspStaDedCode(1).PadRight(4), 4)
                        Else
                            .MspStaDedCode_2 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(2) IsNot Nothing Then
                            .MspStaDedCode_3 = QSSHPNET.VBStrToHPStr(MspStaDedCode(2).PadRight(4), 4)
                        Else
                            .MspStaDedCode_3 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(3) IsNot Nothing Then
                            .MspStaDedCode_4 = QSSHPNET.VBStrToHPStr(MspStaDedCode(3).PadRight(4), 4)
                        Else
                            .MspStaDedCode_4 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(4) IsNot Nothing Then
                            .MspStaDedCode_5 = QSSHPNET.VBStrToHPStr(MspStaDedCode(4).PadRight(4), 4)
                        Else
                            .MspStaDedCode_5 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(5) IsNot Nothing Then
                            .MspStaDedCode_6 = QSSHPNET.VBStrToHPStr(MspStaDedCode(5).PadRight(4), 4)
                        Else
                            .MspStaDedCode_6 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(6) IsNot Nothing Then
                            .MspStaDedCode_7 = QSSHPNET.VBStrToHPStr(MspStaDedCode(6).PadRight(4), 4)
                        Else
                            .MspStaDedCode_7 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(7) IsNot Nothing Then
                            .MspStaDedCode_8 = QSSHPNET.VBStrToHPStr(MspStaDedCode(7).PadRight(4), 4)
                        Else
                            .MspStaDedCode_8 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(8) IsNot Nothing Then
                            .MspStaDedCode_9 = QSSHPNET.VBStrToHPStr(MspStaDedCode(8).PadRight(4), 4)
                        Else
                            .MspStaDedCode_9 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(9) IsNot Nothing Then
                            .MspStaDedCode_10 = QSSHPNET.VBStrToHPStr(MspStaDedCode(9).PadRight(4), 4)
                        Else
                            .MspStaDedCode_10 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        ' Option codes are two characters each. MspOption is indexed 0 through 9
                        ' in the same way as MspStaDedCode, so it also needs at least ten
                        ' elements, or the lookup throws into the Catch.
                        If MspOption(0) IsNot Nothing Then
                            .MspOption_1 = QSSHPNET.VBStrToHPStr(MspOption(0).PadRight(2), 2)
                        Else
                            ' A Nothing option becomes two spaces, the same input the converter
                            ' would get from an option that was blank.
                            .MspOption_1 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(1) IsNot Nothing Then
                            .MspOption_2 = QSSHPNET.VBStrToHPStr(MspOption(1).PadRight(2), 2)
                        Else
                            .MspOption_2 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(2) IsNot Nothing Then
                            .MspOption_3 = QSSHPNET.VBStrToHPStr(MspOption(2).PadRight(2), 2)
                        Else
                            .MspOption_3 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(3) IsNot Nothing Then
                            .MspOption_4 = QSSHPNET.VBStrToHPStr(MspOption(3).PadRight(2), 2)
                        Else
                            .MspOption_4 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(4) IsNot Nothing Then
                            .MspOption_5 = QSSHPNET.VBStrToHPStr(MspOption(4).PadRight(2), 2)
                        Else
                            .MspOption_5 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(5) IsNot Nothing Then
                            .MspOption_6 = QSSHPNET.VBStrToHPStr(MspOption(5).PadRight(2), 2)
                        Else
                            .MspOption_6 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(6) IsNot Nothing Then
                            .MspOption_7 = QSSHPNET.VBStrToHPStr(MspOption(6).PadRight(2), 2)
                        Else
                            .MspOption_7 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(7) IsNot Nothing Then
                            .MspOption_8 = QSSHPNET.VBStrToHPStr(MspOption(7).PadRight(2), 2)
                        Else
                            .MspOption_8 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(8) IsNot Nothing Then
                            .MspOption_9 = QSSHPNET.VBStrToHPStr(MspOption(8).PadRight(2), 2)
                        Else
                            .MspOption_9 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(9) IsNot Nothing Then
                            .MspOption_10 = QSSHPNET.VBStrToHPStr(MspOption(9).PadRight(2), 2)
                        Else
                            .MspOption_10 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        ' MspCycle follows the same rules as MspOption: ten entries read by index,
                        ' two characters each, and spaces for a Nothing entry.
                        If MspCycle(0) IsNot Nothing Then
                            .MspCycle_1 = QSSHPNET.VBStrToHPStr(MspCycle(0).PadRight(2), 2)
                        Else
                            ' As with the other arrays, one Nothing cycle blanks only its own slot
                            ' and leaves cycles 2 through 10 as supplied.
                            .MspCycle_1 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(1) IsNot Nothing Then
                            .MspCycle_2 = QSSHPNET.VBStrToHPStr(MspCycle(1).PadRight(2), 2)
                        Else
                            .MspCycle_2 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(2) IsNot Nothing Then
                            .MspCycle_3 = QSSHPNET.VBStrToHPStr(MspCycle(2).PadRight(2), 2)
                        Else
                            .MspCycle_3 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(3) IsNot Nothing Then
                            .MspCycle_4 = QSSHPNET.VBStrToHPStr(MspCycle(3).PadRight(2), 2)
                        Else
                            .MspCycle_4 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(4) IsNot Nothing Then
                            .MspCycle_5 = QSSHPNET.VBStrToHPStr(MspCycle(4).PadRight(2), 2)
                        Else
                            .MspCycle_5 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(5) IsNot Nothing Then
                            .MspCycle_6 = QSSHPNET.VBStrToHPStr(MspCycle(5).PadRight(2), 2)
                        Else
                            .MspCycle_6 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(6) IsNot Nothing Then
                            .MspCycle_7 = QSSHPNET.VBStrToHPStr(MspCycle(6).PadRight(2), 2)
                        Else
                            .MspCycle_7 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(7) IsNot Nothing Then
                            .MspCycle_8 = QSSHPNET.VBStrToHPStr(MspCycle(7).PadRight(2), 2)
                        Else
                            .MspCycle_8 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(8) IsNot Nothing Then
                            .MspCycle_9 = QSSHPNET.VBStrToHPStr(MspCycle(8).PadRight(2), 2)
                        Else
                            .MspCycle_9 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(9) IsNot Nothing Then
                            .MspCycle_10 = QSSHPNET.VBStrToHPStr(MspCycle(9).PadRight(2), 2)
                        Else
                            .MspCycle_10 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        ' Rates have no Nothing check, and each element goes to the converter as
                        ' it is. The (3, 4) arguments match the legacy branch, so the two layouts
                        ' differ only in the converter used. Keep both branches in step if the
                        ' digit arguments change.
                        .MspRate_1 = QSSHPNET.VarToQDBISignedNum(MspRate(0), 3, 4)
                        ' MspRate is also indexed 0 through 9 and needs at least ten elements. No
                        ' element is checked for Nothing, so how a Nothing rate is stored depends
                        ' on VarToQDBISignedNum, and any exception it raises ends in the Catch
                        ' below.
                        .MspRate_2 = QSSHPNET.VarToQDBISignedNum(MspRate(1), 3, 4)
                        .MspRate_3 = QSSHPNET.VarToQDBISignedNum(MspRate(2), 3, 4)
                        .MspRate_4 = QSSHPNET.VarToQDBISignedNum(MspRate(3), 3, 4)
                        .MspRate_5 = QSSHPNET.VarToQDBISignedNum(MspRate(4), 3, 4)
                        .MspRate_6 = QSSHPNET.VarToQDBISignedNum(MspRate(5), 3, 4)
                        .MspRate_7 = QSSHPNET.VarToQDBISignedNum(MspRate(6), 3, 4)
                        .MspRate_8 = QSSHPNET.VarToQDBISignedNum(MspRate(7), 3, 4)
                        .MspRate_9 = QSSHPNET.VarToQDBISignedNum(MspRate(8), 3, 4)
                        .MspRate_10 = QSSHPNET.VarToQDBISignedNum(MspRate(9), 3, 4)
                        ' The audit id is eight characters wide in this layout but four in the
                        ' legacy one.
                        If MspAuditId IsNot Nothing Then
                            ' For example, the id "AB12" is padded to "AB12    " here, while the
                            ' legacy branch passes it as "AB12" with width 4. The same id
                            ' therefore occupies a slot of different size in the two records.
                            .MspAuditId = QSSHPNET.VBStrToHPStr(MspAuditId.PadRight(8), 8)
                        Else
                            ' Eight spaces stand in for a Nothing id, against four in the legacy
                            ' branch.
                            .MspAuditId = QSSHPNET.VBStrToHPStr(Strings.Space(8), 8)
                        End If
                        ' Date and time use the database layout's unsigned converters. The legacy
                        ' branch uses the COMP converters, with the same (8, 0) arguments for
                        ' time.
                        .MspAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MspAuditDate)
                        ' The time, like the date on the line above, is handed to its converter
                        ' with no Nothing check. What a Nothing date or time produces is left to
                        ' VBDateToHPUnsignedNum and VarToHPUnsignedNum, and any exception they
                        ' raise is reported through the Catch.
                        .MspAuditTime = QSSHPNET.VarToHPUnsignedNum(MspAuditTime, 8, 0)
                        ' The return sits inside the Try, so an exception from the layout
                        ' structure's own AsString is also reported through the Catch below.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' MsgBox is modal, so the exception is raised again only after the user closes
                    ' the dialog.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers always receive an ApplicationException. The original exception's
                    ' message and stack trace are copied into its text but not attached as
                    ' InnerException, so handlers cannot catch or inspect the original exception
                    ' type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This Try covers the legacy branch in the same way. The first failing conversion
                ' or array index stops the remaining assignments, and no record text is returned.
                Try
                    ' The legacy branch fills sHPInt, a structure separate from sQDBIInt. A call
                    ' with one format leaves the other layout's fields as they were after its last
                    ' use.
                    With sHPInt
                        ' Here, too, only Nothing takes the Else path. A DiNo of any other length
                        ' is padded to two and passed to VBStrToHPStr, which is given the width 2.
                        If MspDiNo IsNot Nothing Then
                            ' The legacy DiNo is two characters and goes through VBStrToHPStr like
                            ' the other text fields. The database branch uses three characters
                            ' through InflateString instead.
                            .MspDiNo = QSSHPNET.VBStrToHPStr(MspDiNo.PadRight(2), 2)
                        Else
                            ' Two spaces replace a Nothing DiNo here, against three in the
                            ' database branch, so the same Nothing value becomes a blank of a
                            ' different width in each layout.
                            .MspDiNo = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspProfile IsNot Nothing Then
                            ' From here the text fields repeat the database branch with the same
                            ' widths. Only DiNo and AuditId differ in width between the two
                            ' layouts.
                            .MspProfile = QSSHPNET.VBStrToHPStr(MspProfile.PadRight(6), 6)
                        Else
                            .MspProfile = QSSHPNET.VBStrToHPStr(Strings.Space(6), 6)
                        End If
                        ' The sequence number is padded as text, as in the database branch, so "5"
                        ' again becomes "5 " before conversion.
                        If MspSeqNo IsNot Nothing Then
                            .MspSeqNo = QSSHPNET.VBStrToHPStr(MspSeqNo.PadRight(2), 2)
                        Else
                            .MspSeqNo = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspName IsNot Nothing Then
                            .MspName = QSSHPNET.VBStrToHPStr(MspName.PadRight(30), 30)
                        Else
                            .MspName = QSSHPNET.VBStrToHPStr(Strings.Space(30), 30)
                        End If
                        If MspProfileUse IsNot Nothing Then
                            .MspProfileUse = QSSHPNET.VBStrToHPStr(MspProfileUse.PadRight(2), 2)
                        Else
                            .MspProfileUse = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        ' The code array is read with the same index-to-suffix shift, the same
                        ' per-element Nothing handling and the same four-character width as in the
                        ' database branch.
                        If MspStaDedCode(0) IsNot Nothing Then
                            .MspStaDedCode_1 = QSSHPNET.VBStrToHPStr(MspStaDedCode(0).PadRight(4), 4)
                        Else
                            ' A Nothing code becomes four spaces, so an array that is partly
                            ' Nothing still fills all ten code slots.
                            .MspStaDedCode_1 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(1) IsNot Nothing Then
                            .MspStaDedCode_2 = QSSHPNET.VBStrToHPStr(MspStaDedCode(1).PadRight(4), 4)
                        Else
                            .MspStaDedCode_2 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(2) IsNot Nothing Then
                            .MspStaDedCode_3 = QSSHPNET.VBStrToHPStr(MspStaDedCode(2).PadRight(4), 4)
                        Else
                            .MspStaDedCode_3 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(3) IsNot Nothing Then
                            .MspStaDedCode_4 = QSSHPNET.VBStrToHPStr(MspStaDedCode(3).PadRight(4), 4)
                        Else
                            .MspStaDedCode_4 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(4) IsNot Nothing Then
                            .MspStaDedCode_5 = QSSHPNET.VBStrToHPStr(MspStaDedCode(4).PadRight(4), 4)
                        Else
                            .MspStaDedCode_5 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(5) IsNot Nothing Then
                            .MspStaDedCode_6 = QSSHPNET.VBStrToHPStr(MspStaDedCode(5).PadRight(4), 4)
                        Else
                            .MspStaDedCode_6 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(6) IsNot Nothing Then
                            .MspStaDedCode_7 = QSSHPNET.VBStrToHPStr(MspStaDedCode(6).PadRight(4), 4)
                        Else
                            .MspStaDedCode_7 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(7) IsNot Nothing Then
                            .MspStaDedCode_8 = QSSHPNET.VBStrToHPStr(MspStaDedCode(7).PadRight(4), 4)
                        Else
                            .MspStaDedCode_8 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(8) IsNot Nothing Then
                            .MspStaDedCode_9 = QSSHPNET.VBStrToHPStr(MspStaDedCode(8).PadRight(4), 4)
                        Else
                            .MspStaDedCode_9 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        If MspStaDedCode(9) IsNot Nothing Then
                            .MspStaDedCode_10 = QSSHPNET.VBStrToHPStr(MspStaDedCode(9).PadRight(4), 4)
                        Else
                            .MspStaDedCode_10 = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        ' Options here keep the two-character width and the ten-element
                        ' requirement of the database branch.
                        If MspOption(0) IsNot Nothing Then
                            .MspOption_1 = QSSHPNET.VBStrToHPStr(MspOption(0).PadRight(2), 2)
                        Else
                            .MspOption_1 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(1) IsNot Nothing Then
                            .MspOption_2 = QSSHPNET.VBStrToHPStr(MspOption(1).PadRight(2), 2)
                        Else
                            .MspOption_2 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(2) IsNot Nothing Then
                            .MspOption_3 = QSSHPNET.VBStrToHPStr(MspOption(2).PadRight(2), 2)
                        Else
                            .MspOption_3 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(3) IsNot Nothing Then
                            .MspOption_4 = QSSHPNET.VBStrToHPStr(MspOption(3).PadRight(2), 2)
                        Else
                            .MspOption_4 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(4) IsNot Nothing Then
                            .MspOption_5 = QSSHPNET.VBStrToHPStr(MspOption(4).PadRight(2), 2)
                        Else
                            .MspOption_5 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(5) IsNot Nothing Then
                            .MspOption_6 = QSSHPNET.VBStrToHPStr(MspOption(5).PadRight(2), 2)
                        Else
                            .MspOption_6 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(6) IsNot Nothing Then
                            .MspOption_7 = QSSHPNET.VBStrToHPStr(MspOption(6).PadRight(2), 2)
                        Else
                            .MspOption_7 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(7) IsNot Nothing Then
                            .MspOption_8 = QSSHPNET.VBStrToHPStr(MspOption(7).PadRight(2), 2)
                        Else
                            .MspOption_8 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(8) IsNot Nothing Then
                            .MspOption_9 = QSSHPNET.VBStrToHPStr(MspOption(8).PadRight(2), 2)
                        Else
                            .MspOption_9 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspOption(9) IsNot Nothing Then
                            .MspOption_10 = QSSHPNET.VBStrToHPStr(MspOption(9).PadRight(2), 2)
                        Else
                            .MspOption_10 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        ' Cycles here keep the two-character width and the ten-element requirement
                        ' of the database branch, and a Nothing entry again blanks only its own
                        ' slot.
                        If MspCycle(0) IsNot Nothing Then
                            .MspCycle_1 = QSSHPNET.VBStrToHPStr(MspCycle(0).PadRight(2), 2)
                        Else
                            .MspCycle_1 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(1) IsNot Nothing Then
                            .MspCycle_2 = QSSHPNET.VBStrToHPStr(MspCycle(1).PadRight(2), 2)
                        Else
                            .MspCycle_2 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(2) IsNot Nothing Then
                            .MspCycle_3 = QSSHPNET.VBStrToHPStr(MspCycle(2).PadRight(2), 2)
                        Else
                            .MspCycle_3 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(3) IsNot Nothing Then
                            .MspCycle_4 = QSSHPNET.VBStrToHPStr(MspCycle(3).PadRight(2), 2)
                        Else
                            .MspCycle_4 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(4) IsNot Nothing Then
                            .MspCycle_5 = QSSHPNET.VBStrToHPStr(MspCycle(4).PadRight(2), 2)
                        Else
                            .MspCycle_5 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(5) IsNot Nothing Then
                            .MspCycle_6 = QSSHPNET.VBStrToHPStr(MspCycle(5).PadRight(2), 2)
                        Else
                            .MspCycle_6 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(6) IsNot Nothing Then
                            .MspCycle_7 = QSSHPNET.VBStrToHPStr(MspCycle(6).PadRight(2), 2)
                        Else
                            .MspCycle_7 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(7) IsNot Nothing Then
                            .MspCycle_8 = QSSHPNET.VBStrToHPStr(MspCycle(7).PadRight(2), 2)
                        Else
                            .MspCycle_8 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(8) IsNot Nothing Then
                            .MspCycle_9 = QSSHPNET.VBStrToHPStr(MspCycle(8).PadRight(2), 2)
                        Else
                            .MspCycle_9 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        If MspCycle(9) IsNot Nothing Then
                            .MspCycle_10 = QSSHPNET.VBStrToHPStr(MspCycle(9).PadRight(2), 2)
                        Else
                            .MspCycle_10 = QSSHPNET.VBStrToHPStr(Strings.Space(2), 2)
                        End If
                        ' Legacy rates are encoded with VarToCOMP3 instead of VarToQDBISignedNum,
                        ' with the same (3, 4) arguments.
                        .MspRate_1 = QSSHPNET.VarToCOMP3(MspRate(0), 3, 4)
                        ' Each MspRate element is passed to VarToCOMP3 as it stands, as in the
                        ' database branch. The array still needs ten elements, and a Nothing
                        ' element is left to the converter to handle or reject.
                        .MspRate_2 = QSSHPNET.VarToCOMP3(MspRate(1), 3, 4)
                        .MspRate_3 = QSSHPNET.VarToCOMP3(MspRate(2), 3, 4)
                        .MspRate_4 = QSSHPNET.VarToCOMP3(MspRate(3), 3, 4)
                        .MspRate_5 = QSSHPNET.VarToCOMP3(MspRate(4), 3, 4)
                        .MspRate_6 = QSSHPNET.VarToCOMP3(MspRate(5), 3, 4)
                        .MspRate_7 = QSSHPNET.VarToCOMP3(MspRate(6), 3, 4)
                        .MspRate_8 = QSSHPNET.VarToCOMP3(MspRate(7), 3, 4)
                        .MspRate_9 = QSSHPNET.VarToCOMP3(MspRate(8), 3, 4)
                        .MspRate_10 = QSSHPNET.VarToCOMP3(MspRate(9), 3, 4)
                        ' MspAuditId is the last field in the method to get a Nothing check. The
                        ' date and time below go to their converters unchecked.
                        If MspAuditId IsNot Nothing Then
                            ' This field is four characters here against eight in the database
                            ' layout. Because PadRight does not shorten, an id longer than four
                            ' characters reaches VBStrToHPStr intact, and the width argument
                            ' decides what is kept.
                            .MspAuditId = QSSHPNET.VBStrToHPStr(MspAuditId.PadRight(4), 4)
                        Else
                            ' Four spaces fill the audit id slot when the id is Nothing.
                            .MspAuditId = QSSHPNET.VBStrToHPStr(Strings.Space(4), 4)
                        End If
                        ' The legacy layout stores the audit date and time through the COMP
                        ' converters, not the unsigned ones used by the database layout.
                        .MspAuditDate = QSSHPNET.VBDateToCOMP(MspAuditDate)
                        ' As in the database branch, neither the date nor the time is checked for
                        ' Nothing. Both go straight to the COMP converters, and any failure there
                        ' is reported through the Catch.
                        .MspAuditTime = QSSHPNET.VarToCOMP(MspAuditTime, 8, 0)
                        ' A failure while serializing sHPInt is caught here as well, because this
                        ' Return is inside the Try. The caller then gets the ApplicationException,
                        ' not the raw error.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Reporting matches the database branch: the dialog must be closed before the
                    ' ApplicationException is raised, and the original exception is not attached
                    ' as InnerException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The exception text repeats the dialog text word for word, including the
                    ' original stack trace. A caller that reads Message therefore gets that stack
                    ' trace as plain text, even though the original exception itself is not
                    ' attached.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
