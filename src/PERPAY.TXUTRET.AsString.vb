Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
   Partial Public Structure TXUTRET
      Implements TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' Fills one of two layout structures from this record's fields and returns that layout's
      ''' text. A DataFormatString of QDBI uses VBDateToHPUnsignedNum and VarToHPUnsignedNum for
      ''' dates and rates. Every other value uses VBDateToCOMP and VarToCOMP. Both branches write
      ''' the same fields in the same sequence. The only width difference is TxutretAuditId, which
      ''' is 8 characters in QDBI and 4 in the other layout. A change to one branch must be repeated
      ''' in the other, or the two formats drift apart.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
         '---------------------------------------------------------------------------------------
         ' Procedure   : AsString
         ' Description : Structure to string functon
         ' Parameters  : (input) DataFormatString
         '             : (output) string that represents the structure
         '---------------------------------------------------------------------------------------
         Dim TmpStr As String

         ' Case and surrounding blanks are ignored, so " qdbi " selects the first layout. There is
         ' no error for an unknown format name.
         Select Case Trim(UCase(DataFormatString))
            ' The comparison runs on the text after Trim and UCase, and it must equal QDBI
            ' exactly, so an input such as "QDBI2" or "Q DBI" does not match and falls through to
            ' the other layout. Only this one name leads to sQDBIInt. Every other input fills
            ' sHPInt instead, and neither branch touches the other layout.
            Case "QDBI"
               ' The Try spans every field assignment and also the final sQDBIInt.AsString call,
               ' so a failure while building the text is reported the same way as a failure while
               ' converting a field. Nothing is rolled back. Fields written before the failing
               ' step keep their new values, and fields after it keep whatever an earlier call
               ' left in sQDBIInt.
               Try
                  ' sQDBIInt is not declared in this method, so the values written here stay in it
                  ' after the call. Each call rewrites every field listed below.
                  With sQDBIInt
                     ' Both dates use the same converter, and that converter family matches the
                     ' one used for the rates in this branch.
                     .TxutretEffDate = VBDateToHPUnsignedNum(TxutretEffDate)
                     ' Neither date is tested for Nothing, unlike the text fields below, so how an
                     ' unset date is written is decided inside VBDateToHPUnsignedNum. Changing the
                     ' converter for only one of the two dates would leave them converted by
                     ' different functions within the same record.
                     .TxutretAuditDate = VBDateToHPUnsignedNum(TxutretAuditDate)
                     ' The test has to come before PadRight, because calling PadRight on a Nothing
                     ' reference throws. Without it a missing audit id would not be blanked but
                     ' would reach the Catch and stop the whole record from being built.
                     If TxutretAuditId IsNot Nothing Then
                        ' PadRight only lengthens. For example, "AB".PadRight(8) gives "AB"
                        ' followed by six spaces. A value of nine or more characters passes
                        ' through unshortened, so its width is left to VBStrToHPStr.
                        .TxutretAuditId = VBStrToHPStr(TxutretAuditId.PadRight(8), 8)
                     Else
                        ' A missing audit id becomes eight spaces rather than an error, so the
                        ' field keeps its width in the fixed-width record. An empty string gives
                        ' the same eight spaces through PadRight.
                        .TxutretAuditId = VBStrToHPStr(Space(8), 8)
                     End If
                     ' For a comment of 11 characters, such as "Rate change", PadRight(30) adds 19
                     ' spaces, so VBStrToHPStr receives exactly the 30 characters it is asked to
                     ' write.
                     If TxutretComment IsNot Nothing Then
                        ' The comment is 30 characters in both layouts. A Nothing comment becomes
                        ' thirty spaces, so the fields after it keep their positions.
                        .TxutretComment = VBStrToHPStr(TxutretComment.PadRight(30), 30)
                     Else
                        ' Space(30) yields the same thirty blanks that PadRight(30) makes from an
                        ' empty string, so a Nothing comment and an empty one produce identical
                        ' output in this field.
                        .TxutretComment = VBStrToHPStr(Space(30), 30)
                     End If
                     ' The same two arguments, 0 and 6, go to every rate conversion in both
                     ' branches, so keep them matched if one rate changes. Unlike the text fields,
                     ' a rate has no Nothing check, so an empty value is passed straight to the
                     ' converter.
                     .TxutretCeRate = VarToHPUnsignedNum(TxutretCeRate, 0, 6)
                     ' The two trailing arguments are fixed literals rather than values taken from
                     ' the record, so every rate, whatever its size, is converted with the same
                     ' settings.
                     .TxutretCrRate = VarToHPUnsignedNum(TxutretCrRate, 0, 6)
                     ' Each of these assignments is a separate call. If this one throws,
                     ' TxutretCeRate and TxutretCrRate in sQDBIInt already hold their new values,
                     ' while TxutretNeRate and the fields after it still hold what an earlier call
                     ' wrote.
                     .TxutretNeRate = VarToHPUnsignedNum(TxutretNeRate, 0, 6)
                     .TxutretNrRate = VarToHPUnsignedNum(TxutretNrRate, 0, 6)
                     ' This is the last of the five single rates. The array rates further down use
                     ' the same converter and constants, but each reads one element of an array
                     ' instead of a single field.
                     .TxutretNr401kRate = VarToHPUnsignedNum(TxutretNr401kRate, 0, 6)
                     ' Two characters in both layouts. Nothing becomes two spaces.
                     If TxutretRateTableValid IsNot Nothing Then
                        ' For a one-character value such as "Y", PadRight(2) returns "Y" and one
                        ' space, so the converter gets two characters for a two-character field.
                        .TxutretRateTableValid = VBStrToHPStr(TxutretRateTableValid.PadRight(2), 2)
                     Else
                        ' Space(2) gives two blanks, which is also what PadRight(2) returns for an
                        ' empty string, so Nothing and an empty value look alike in the output.
                        .TxutretRateTableValid = VBStrToHPStr(Space(2), 2)
                     End If
                     ' Each array is read at indexes 0 through 9 and mapped to the field suffixes
                     ' _1 through _10. The array must exist and hold at least ten elements. A
                     ' Nothing array or a shorter one throws on the index, and the Catch turns
                     ' that into the message box and an ApplicationException. Elements past index
                     ' 9 are never written.
                     If TxutretXRs(0) IsNot Nothing Then
                        ' Index 0 feeds the field with suffix _1, and a code "A" becomes "A" and
                        ' one space before conversion. Each element is tested on its own, so a
                        ' Nothing at one index blanks only that slot and the other nine are still
                        ' converted.
                        .TxutretXRs_1 = VBStrToHPStr(TxutretXRs(0).PadRight(2), 2)
                     Else
                        ' The Else path writes two blanks rather than leaving TxutretXRs_1
                        ' untouched. Without it, this slot would keep the value written by an
                        ' earlier call of this method.
                        .TxutretXRs_1 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(1) IsNot Nothing Then
                        ' Index 1 feeds _2. A two-character code such as "K2" passes through
                        ' PadRight(2) unchanged.
                        .TxutretXRs_2 = VBStrToHPStr(TxutretXRs(1).PadRight(2), 2)
                     Else
                        .TxutretXRs_2 = VBStrToHPStr(Space(2), 2)
                     End If
                     ' The array index is one less than the field suffix in every assignment of
                     ' this method. Changing only one of the two numbers while copying a block
                     ' would write an element into the wrong slot, or leave a slot holding its
                     ' value from an earlier call.
                     If TxutretXRs(2) IsNot Nothing Then
                        ' Index 2 feeds _3. A code longer than two characters, such as "ABC",
                        ' comes out of PadRight(2) still three characters long.
                        .TxutretXRs_3 = VBStrToHPStr(TxutretXRs(2).PadRight(2), 2)
                     Else
                        .TxutretXRs_3 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(3) IsNot Nothing Then
                        .TxutretXRs_4 = VBStrToHPStr(TxutretXRs(3).PadRight(2), 2)
                     Else
                        .TxutretXRs_4 = VBStrToHPStr(Space(2), 2)
                     End If
                     ' Index 4 maps to _5. A TxutretXRs array of exactly five elements would fill
                     ' _1 to _5 and then throw when index 5 is read.
                     If TxutretXRs(4) IsNot Nothing Then
                        .TxutretXRs_5 = VBStrToHPStr(TxutretXRs(4).PadRight(2), 2)
                     Else
                        .TxutretXRs_5 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(5) IsNot Nothing Then
                        .TxutretXRs_6 = VBStrToHPStr(TxutretXRs(5).PadRight(2), 2)
                     Else
                        .TxutretXRs_6 = VBStrToHPStr(Space(2), 2)
                     End If
                     ' Index 6 feeds _7. A Nothing here does not stop indexes 7 to 9 from being
                     ' converted.
                     If TxutretXRs(6) IsNot Nothing Then
                        .TxutretXRs_7 = VBStrToHPStr(TxutretXRs(6).PadRight(2), 2)
                     Else
                        .TxutretXRs_7 = VBStrToHPStr(Space(2), 2)
                     End If
                     ' Index 7 feeds _8. A TxutretXRs array of eight elements would fill _1 to _8
                     ' and then throw when index 8 is read.
                     If TxutretXRs(7) IsNot Nothing Then
                        .TxutretXRs_8 = VBStrToHPStr(TxutretXRs(7).PadRight(2), 2)
                     Else
                        .TxutretXRs_8 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(8) IsNot Nothing Then
                        .TxutretXRs_9 = VBStrToHPStr(TxutretXRs(8).PadRight(2), 2)
                     Else
                        .TxutretXRs_9 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(9) IsNot Nothing Then
                        ' Index 9 fills _10, the last TxutretXRs slot, so an array of exactly ten
                        ' elements is used in full. After this block 20 characters of TxutretXRs
                        ' codes have been requested, ten entries of two.
                        .TxutretXRs_10 = VBStrToHPStr(TxutretXRs(9).PadRight(2), 2)
                     Else
                        .TxutretXRs_10 = VBStrToHPStr(Space(2), 2)
                     End If
                     ' Four characters per entry, ten entries. The same ten-element rule applies
                     ' as for TxutretXRs. For example, "A".PadRight(4) gives "A" followed by three
                     ' spaces.
                     If TxutretXSded(0) IsNot Nothing Then
                        ' A two-character entry such as "AB" gains two spaces here. A
                        ' five-character entry stays five long, because PadRight never shortens.
                        .TxutretXSded_1 = VBStrToHPStr(TxutretXSded(0).PadRight(4), 4)
                     Else
                        .TxutretXSded_1 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(1) IsNot Nothing Then
                        .TxutretXSded_2 = VBStrToHPStr(TxutretXSded(1).PadRight(4), 4)
                     Else
                        .TxutretXSded_2 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(2) IsNot Nothing Then
                        ' An entry of exactly four characters, such as "ABCD", passes through
                        ' PadRight(4) unchanged. Only shorter ones are padded.
                        .TxutretXSded_3 = VBStrToHPStr(TxutretXSded(2).PadRight(4), 4)
                     Else
                        .TxutretXSded_3 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(3) IsNot Nothing Then
                        .TxutretXSded_4 = VBStrToHPStr(TxutretXSded(3).PadRight(4), 4)
                     Else
                        .TxutretXSded_4 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' The width given to PadRight or Space matches the width given to
                     ' VBStrToHPStr in every text assignment of this method. Changing one without
                     ' the other hands the converter a string whose length differs from the width
                     ' it is asked for.
                     If TxutretXSded(4) IsNot Nothing Then
                        .TxutretXSded_5 = VBStrToHPStr(TxutretXSded(4).PadRight(4), 4)
                     Else
                        .TxutretXSded_5 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(5) IsNot Nothing Then
                        .TxutretXSded_6 = VBStrToHPStr(TxutretXSded(5).PadRight(4), 4)
                     Else
                        .TxutretXSded_6 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' Index 6 feeds _7. The Else path rewrites the slot with blanks, so an entry
                     ' set to Nothing since an earlier call does not survive in sQDBIInt.
                     If TxutretXSded(6) IsNot Nothing Then
                        .TxutretXSded_7 = VBStrToHPStr(TxutretXSded(6).PadRight(4), 4)
                     Else
                        .TxutretXSded_7 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' Index 7 feeds _8. Like every text element, it is read twice, once in the
                     ' test and once for PadRight.
                     If TxutretXSded(7) IsNot Nothing Then
                        .TxutretXSded_8 = VBStrToHPStr(TxutretXSded(7).PadRight(4), 4)
                     Else
                        .TxutretXSded_8 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(8) IsNot Nothing Then
                        .TxutretXSded_9 = VBStrToHPStr(TxutretXSded(8).PadRight(4), 4)
                     Else
                        .TxutretXSded_9 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(9) IsNot Nothing Then
                        ' With TxutretXSded(9) written, 40 characters of these entries have been
                        ' requested, ten of four each. That is the same total as for TxutretXFund
                        ' further down.
                        .TxutretXSded_10 = VBStrToHPStr(TxutretXSded(9).PadRight(4), 4)
                     Else
                        .TxutretXSded_10 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' Rate arrays follow the same rule of at least ten elements, read at indexes
                     ' 0 through 9. There is no Nothing branch here, so each element goes to the
                     ' converter as it stands.
                     .TxutretXEeRate_1 = VarToHPUnsignedNum(TxutretXEeRate(0), 0, 6)
                     ' TxutretXEeRate(1) feeds suffix _2. This keeps the same offset between index
                     ' and suffix that the text arrays use.
                     .TxutretXEeRate_2 = VarToHPUnsignedNum(TxutretXEeRate(1), 0, 6)
                     .TxutretXEeRate_3 = VarToHPUnsignedNum(TxutretXEeRate(2), 0, 6)
                     .TxutretXEeRate_4 = VarToHPUnsignedNum(TxutretXEeRate(3), 0, 6)
                     .TxutretXEeRate_5 = VarToHPUnsignedNum(TxutretXEeRate(4), 0, 6)
                     .TxutretXEeRate_6 = VarToHPUnsignedNum(TxutretXEeRate(5), 0, 6)
                     ' Index 5 of TxutretXEeRate feeds _6. This block has no If, so these ten
                     ' calls always run in a row unless one of them throws.
                     .TxutretXEeRate_7 = VarToHPUnsignedNum(TxutretXEeRate(6), 0, 6)
                     .TxutretXEeRate_8 = VarToHPUnsignedNum(TxutretXEeRate(7), 0, 6)
                     .TxutretXEeRate_9 = VarToHPUnsignedNum(TxutretXEeRate(8), 0, 6)
                     .TxutretXEeRate_10 = VarToHPUnsignedNum(TxutretXEeRate(9), 0, 6)
                     ' Counting the single rates, this branch makes 65 numeric conversions: the
                     ' five scalar rates plus six arrays of ten, namely TxutretXEeRate,
                     ' TxutretXBoRate, TxutretXErRate, TxutretX401kRate, TxutretX457Rate and
                     ' TxutretXOthRate. All 65 use VarToHPUnsignedNum with 0 and 6.
                     .TxutretXBoRate_1 = VarToHPUnsignedNum(TxutretXBoRate(0), 0, 6)
                     .TxutretXBoRate_2 = VarToHPUnsignedNum(TxutretXBoRate(1), 0, 6)
                     .TxutretXBoRate_3 = VarToHPUnsignedNum(TxutretXBoRate(2), 0, 6)
                     .TxutretXBoRate_4 = VarToHPUnsignedNum(TxutretXBoRate(3), 0, 6)
                     .TxutretXBoRate_5 = VarToHPUnsignedNum(TxutretXBoRate(4), 0, 6)
                     .TxutretXBoRate_6 = VarToHPUnsignedNum(TxutretXBoRate(5), 0, 6)
                     ' Index 6 of TxutretXBoRate feeds _7. Unlike a text element, a Nothing
                     ' element here is handed to the converter instead of being turned into blanks
                     ' first.
                     .TxutretXBoRate_7 = VarToHPUnsignedNum(TxutretXBoRate(6), 0, 6)
                     .TxutretXBoRate_8 = VarToHPUnsignedNum(TxutretXBoRate(7), 0, 6)
                     .TxutretXBoRate_9 = VarToHPUnsignedNum(TxutretXBoRate(8), 0, 6)
                     .TxutretXBoRate_10 = VarToHPUnsignedNum(TxutretXBoRate(9), 0, 6)
                     ' Each rate array is checked only by its own reads. A short TxutretXErRate
                     ' throws here even when TxutretXEeRate and TxutretXBoRate were complete, and
                     ' by then their twenty fields in sQDBIInt already hold the new values.
                     .TxutretXErRate_1 = VarToHPUnsignedNum(TxutretXErRate(0), 0, 6)
                     .TxutretXErRate_2 = VarToHPUnsignedNum(TxutretXErRate(1), 0, 6)
                     .TxutretXErRate_3 = VarToHPUnsignedNum(TxutretXErRate(2), 0, 6)
                     .TxutretXErRate_4 = VarToHPUnsignedNum(TxutretXErRate(3), 0, 6)
                     .TxutretXErRate_5 = VarToHPUnsignedNum(TxutretXErRate(4), 0, 6)
                     .TxutretXErRate_6 = VarToHPUnsignedNum(TxutretXErRate(5), 0, 6)
                     .TxutretXErRate_7 = VarToHPUnsignedNum(TxutretXErRate(6), 0, 6)
                     .TxutretXErRate_8 = VarToHPUnsignedNum(TxutretXErRate(7), 0, 6)
                     .TxutretXErRate_9 = VarToHPUnsignedNum(TxutretXErRate(8), 0, 6)
                     .TxutretXErRate_10 = VarToHPUnsignedNum(TxutretXErRate(9), 0, 6)
                     ' If TxutretX401kRate held only five elements, the calls for _1 to _5 would
                     ' succeed and the read at index 5 would throw. That would leave sQDBIInt with
                     ' new values in five TxutretX401kRate slots and older ones in the other five.
                     .TxutretX401kRate_1 = VarToHPUnsignedNum(TxutretX401kRate(0), 0, 6)
                     .TxutretX401kRate_2 = VarToHPUnsignedNum(TxutretX401kRate(1), 0, 6)
                     .TxutretX401kRate_3 = VarToHPUnsignedNum(TxutretX401kRate(2), 0, 6)
                     .TxutretX401kRate_4 = VarToHPUnsignedNum(TxutretX401kRate(3), 0, 6)
                     .TxutretX401kRate_5 = VarToHPUnsignedNum(TxutretX401kRate(4), 0, 6)
                     .TxutretX401kRate_6 = VarToHPUnsignedNum(TxutretX401kRate(5), 0, 6)
                     ' Index 6 of TxutretX401kRate feeds _7, the same offset as every other array
                     ' in this method.
                     .TxutretX401kRate_7 = VarToHPUnsignedNum(TxutretX401kRate(6), 0, 6)
                     .TxutretX401kRate_8 = VarToHPUnsignedNum(TxutretX401kRate(7), 0, 6)
                     .TxutretX401kRate_9 = VarToHPUnsignedNum(TxutretX401kRate(8), 0, 6)
                     .TxutretX401kRate_10 = VarToHPUnsignedNum(TxutretX401kRate(9), 0, 6)
                     ' TxutretX457Rate is converted exactly like TxutretX401kRate above. Nothing
                     ' in this method ties their lengths together, so one can be short while the
                     ' other is complete.
                     .TxutretX457Rate_1 = VarToHPUnsignedNum(TxutretX457Rate(0), 0, 6)
                     .TxutretX457Rate_2 = VarToHPUnsignedNum(TxutretX457Rate(1), 0, 6)
                     .TxutretX457Rate_3 = VarToHPUnsignedNum(TxutretX457Rate(2), 0, 6)
                     .TxutretX457Rate_4 = VarToHPUnsignedNum(TxutretX457Rate(3), 0, 6)
                     .TxutretX457Rate_5 = VarToHPUnsignedNum(TxutretX457Rate(4), 0, 6)
                     .TxutretX457Rate_6 = VarToHPUnsignedNum(TxutretX457Rate(5), 0, 6)
                     .TxutretX457Rate_7 = VarToHPUnsignedNum(TxutretX457Rate(6), 0, 6)
                     .TxutretX457Rate_8 = VarToHPUnsignedNum(TxutretX457Rate(7), 0, 6)
                     .TxutretX457Rate_9 = VarToHPUnsignedNum(TxutretX457Rate(8), 0, 6)
                     .TxutretX457Rate_10 = VarToHPUnsignedNum(TxutretX457Rate(9), 0, 6)
                     ' TxutretXOthRate is the last rate array. Once its tenth element is written,
                     ' every numeric field of sQDBIInt has been set, and only the TxutretXFund,
                     ' TxutretXUsrsType and TxutretXEeTs entries remain.
                     .TxutretXOthRate_1 = VarToHPUnsignedNum(TxutretXOthRate(0), 0, 6)
                     .TxutretXOthRate_2 = VarToHPUnsignedNum(TxutretXOthRate(1), 0, 6)
                     .TxutretXOthRate_3 = VarToHPUnsignedNum(TxutretXOthRate(2), 0, 6)
                     .TxutretXOthRate_4 = VarToHPUnsignedNum(TxutretXOthRate(3), 0, 6)
                     .TxutretXOthRate_5 = VarToHPUnsignedNum(TxutretXOthRate(4), 0, 6)
                     .TxutretXOthRate_6 = VarToHPUnsignedNum(TxutretXOthRate(5), 0, 6)
                     .TxutretXOthRate_7 = VarToHPUnsignedNum(TxutretXOthRate(6), 0, 6)
                     .TxutretXOthRate_8 = VarToHPUnsignedNum(TxutretXOthRate(7), 0, 6)
                     .TxutretXOthRate_9 = VarToHPUnsignedNum(TxutretXOthRate(8), 0, 6)
                     .TxutretXOthRate_10 = VarToHPUnsignedNum(TxutretXOthRate(9), 0, 6)
                     ' Fund codes take four characters each, ten entries, with the same null and
                     ' length handling as the TxutretXSded entries.
                     If TxutretXFund(0) IsNot Nothing Then
                        ' As with the other four-character arrays, a code "F1" becomes "F1" and
                        ' two spaces. A Nothing element gives four blanks without stopping the
                        ' remaining nine.
                        .TxutretXFund_1 = VBStrToHPStr(TxutretXFund(0).PadRight(4), 4)
                     Else
                        .TxutretXFund_1 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(1) IsNot Nothing Then
                        .TxutretXFund_2 = VBStrToHPStr(TxutretXFund(1).PadRight(4), 4)
                     Else
                        .TxutretXFund_2 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' Index 2 feeds _3. A four-character value such as "F123" is passed on
                     ' unchanged.
                     If TxutretXFund(2) IsNot Nothing Then
                        .TxutretXFund_3 = VBStrToHPStr(TxutretXFund(2).PadRight(4), 4)
                     Else
                        .TxutretXFund_3 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(3) IsNot Nothing Then
                        .TxutretXFund_4 = VBStrToHPStr(TxutretXFund(3).PadRight(4), 4)
                     Else
                        .TxutretXFund_4 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(4) IsNot Nothing Then
                        .TxutretXFund_5 = VBStrToHPStr(TxutretXFund(4).PadRight(4), 4)
                     Else
                        .TxutretXFund_5 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(5) IsNot Nothing Then
                        .TxutretXFund_6 = VBStrToHPStr(TxutretXFund(5).PadRight(4), 4)
                     Else
                        .TxutretXFund_6 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' A Nothing at index 6 blanks only _7. The remaining TxutretXFund entries and
                     ' the arrays after them are still written.
                     If TxutretXFund(6) IsNot Nothing Then
                        .TxutretXFund_7 = VBStrToHPStr(TxutretXFund(6).PadRight(4), 4)
                     Else
                        .TxutretXFund_7 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(7) IsNot Nothing Then
                        .TxutretXFund_8 = VBStrToHPStr(TxutretXFund(7).PadRight(4), 4)
                     Else
                        .TxutretXFund_8 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(8) IsNot Nothing Then
                        .TxutretXFund_9 = VBStrToHPStr(TxutretXFund(8).PadRight(4), 4)
                     Else
                        .TxutretXFund_9 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(9) IsNot Nothing Then
                        ' TxutretXFund(9) fills _10, the last slot of this array. A TxutretXFund
                        ' array of nine elements would fail on this element's test after _1 to _9
                        ' were already written.
                        .TxutretXFund_10 = VBStrToHPStr(TxutretXFund(9).PadRight(4), 4)
                     Else
                        .TxutretXFund_10 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' One character per entry. "AB".PadRight(1) stays "AB", so a longer value is
                     ' not cut here and its width is left to VBStrToHPStr.
                     If TxutretXUsrsType(0) IsNot Nothing Then
                        ' An empty string is not Nothing, so it takes this path. PadRight(1) then
                        ' makes it a single space, the same output the Else path gives.
                        .TxutretXUsrsType_1 = VBStrToHPStr(TxutretXUsrsType(0).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_1 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(1) IsNot Nothing Then
                        .TxutretXUsrsType_2 = VBStrToHPStr(TxutretXUsrsType(1).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_2 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(2) IsNot Nothing Then
                        .TxutretXUsrsType_3 = VBStrToHPStr(TxutretXUsrsType(2).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_3 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(3) IsNot Nothing Then
                        .TxutretXUsrsType_4 = VBStrToHPStr(TxutretXUsrsType(3).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_4 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' Index 4 feeds _5. A one-character value such as "E" passes through
                     ' PadRight(1) unchanged.
                     If TxutretXUsrsType(4) IsNot Nothing Then
                        .TxutretXUsrsType_5 = VBStrToHPStr(TxutretXUsrsType(4).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_5 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(5) IsNot Nothing Then
                        .TxutretXUsrsType_6 = VBStrToHPStr(TxutretXUsrsType(5).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_6 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(6) IsNot Nothing Then
                        .TxutretXUsrsType_7 = VBStrToHPStr(TxutretXUsrsType(6).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_7 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(7) IsNot Nothing Then
                        .TxutretXUsrsType_8 = VBStrToHPStr(TxutretXUsrsType(7).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_8 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' Index 8 feeds _9, and a Nothing here gives one blank.
                     If TxutretXUsrsType(8) IsNot Nothing Then
                        .TxutretXUsrsType_9 = VBStrToHPStr(TxutretXUsrsType(8).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_9 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(9) IsNot Nothing Then
                        ' Index 9 is the last TxutretXUsrsType element read. After it, ten
                        ' one-character slots, 10 characters in all, have been requested.
                        .TxutretXUsrsType_10 = VBStrToHPStr(TxutretXUsrsType(9).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_10 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' One character per entry, like the user type entries above. Nothing becomes
                     ' a single space.
                     If TxutretXEeTs(0) IsNot Nothing Then
                        ' Unlike the rate arrays, these entries are tested one by one, so a
                        ' Nothing element becomes a blank here and never reaches the converter or
                        ' the Catch.
                        .TxutretXEeTs_1 = VBStrToHPStr(TxutretXEeTs(0).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_1 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(1) IsNot Nothing Then
                        .TxutretXEeTs_2 = VBStrToHPStr(TxutretXEeTs(1).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_2 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(2) IsNot Nothing Then
                        .TxutretXEeTs_3 = VBStrToHPStr(TxutretXEeTs(2).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_3 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(3) IsNot Nothing Then
                        .TxutretXEeTs_4 = VBStrToHPStr(TxutretXEeTs(3).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_4 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(4) IsNot Nothing Then
                        .TxutretXEeTs_5 = VBStrToHPStr(TxutretXEeTs(4).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_5 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' Index 5 of TxutretXEeTs feeds _6. A Nothing here does not stop _7 to _10
                     ' from being written.
                     If TxutretXEeTs(5) IsNot Nothing Then
                        .TxutretXEeTs_6 = VBStrToHPStr(TxutretXEeTs(5).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_6 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(6) IsNot Nothing Then
                        .TxutretXEeTs_7 = VBStrToHPStr(TxutretXEeTs(6).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_7 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(7) IsNot Nothing Then
                        ' Index 7 feeds _8. An empty string here is not Nothing, so PadRight(1)
                        ' turns it into one blank.
                        .TxutretXEeTs_8 = VBStrToHPStr(TxutretXEeTs(7).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_8 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(8) IsNot Nothing Then
                        .TxutretXEeTs_9 = VBStrToHPStr(TxutretXEeTs(8).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_9 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(9) IsNot Nothing Then
                        ' This is the last assignment before the text is produced. A new field
                        ' added to the record belongs above the AsString call that follows, and in
                        ' the same place in the other branch.
                        .TxutretXEeTs_10 = VBStrToHPStr(TxutretXEeTs(9).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_10 = VBStrToHPStr(Space(1), 1)
                     End If

                     ' The text is taken only after every field has been assigned. Moving this
                     ' line up would return fields still holding earlier or default values. The
                     ' requested text widths here add up to 8 + 30 + 2 + 10×2 + 10×4 + 10×4 + 10×1
                     ' + 10×1 = 160 characters. The other layout asks for 156, because only the
                     ' audit id shrinks.
                     TmpStr = sQDBIInt.AsString
                  End With
               Catch ex As System.Exception
                  ' The message box comes before the rethrow, so the user sees the failure even
                  ' when a caller catches the exception. The Throw runs only after the dialog is
                  ' dismissed.
                  MsgBox("Error in public AsString.  Class>PERPAY and structure>TXUTRET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                  ' Only the text of the original exception and its stack trace survive. The new
                  ' ApplicationException carries no inner exception, so callers cannot test for
                  ' the original exception type. Any converter error and any missing or short
                  ' array ends up here.
                  Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXUTRET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               End Try
            ' Every format name other than QDBI lands here, including an empty string and any
            ' misspelling.
            Case Else
               ' This Try covers the same span as the QDBI one: every assignment to sHPInt and the
               ' final sHPInt.AsString call. sQDBIInt is not touched here, so after a call with
               ' another format name the QDBI layout still holds what the last QDBI call wrote.
               Try
                  ' sHPInt, like sQDBIInt, is not declared in this method, so its fields keep the
                  ' values written here after the call.
                  With sHPInt
                     ' VBDateToCOMP is used for both dates in this branch, matching VarToCOMP for
                     ' the rates.
                     .TxutretEffDate = VBDateToCOMP(TxutretEffDate)
                     ' VBDateToCOMP takes only the date, like VBDateToHPUnsignedNum in the other
                     ' branch. Neither date is tested for Nothing here either.
                     .TxutretAuditDate = VBDateToCOMP(TxutretAuditDate)
                     ' For example, "AB12" passes through PadRight(4) unchanged, while "AB" gains
                     ' two spaces. Without this test, PadRight on a Nothing reference would throw
                     ' and the record would end in the Catch.
                     If TxutretAuditId IsNot Nothing Then
                        ' This layout takes only four characters of the audit id, against eight in
                        ' the QDBI branch. "ABCDEF".PadRight(4) stays six characters long, so
                        ' anything past four is left to VBStrToHPStr.
                        .TxutretAuditId = VBStrToHPStr(TxutretAuditId.PadRight(4), 4)
                     Else
                        ' Four blanks fill the narrower audit slot. The QDBI branch writes eight
                        ' here, and those four extra characters are the whole difference between
                        ' its 160 requested characters and the 156 of this branch.
                        .TxutretAuditId = VBStrToHPStr(Space(4), 4)
                     End If
                     ' The comment handling matches the QDBI branch: 30 characters, with Nothing
                     ' written as thirty blanks.
                     If TxutretComment IsNot Nothing Then
                        .TxutretComment = VBStrToHPStr(TxutretComment.PadRight(30), 30)
                     Else
                        ' Space(30) blanks the comment slot of sHPInt, so a comment set to Nothing
                        ' since an earlier call does not linger in the layout.
                        .TxutretComment = VBStrToHPStr(Space(30), 30)
                     End If
                     ' These are the same arguments, 0 and 6, that VarToHPUnsignedNum receives in
                     ' the QDBI branch. Rates are passed without a Nothing check here too.
                     .TxutretCeRate = VarToCOMP(TxutretCeRate, 0, 6)
                     ' The argument list matches the QDBI call for the same field and only the
                     ' converter differs. A rate added or moved in one branch can therefore be
                     ' mirrored by changing just the function name.
                     .TxutretCrRate = VarToCOMP(TxutretCrRate, 0, 6)
                     .TxutretNeRate = VarToCOMP(TxutretNeRate, 0, 6)
                     .TxutretNrRate = VarToCOMP(TxutretNrRate, 0, 6)
                     ' After this line all five single rates of sHPInt are set. They go through
                     ' VarToCOMP, so the two layouts hold the same rates converted by different
                     ' functions.
                     .TxutretNr401kRate = VarToCOMP(TxutretNr401kRate, 0, 6)
                     If TxutretRateTableValid IsNot Nothing Then
                        ' A value "Y" becomes "Y" and one space, exactly as in the QDBI branch.
                        .TxutretRateTableValid = VBStrToHPStr(TxutretRateTableValid.PadRight(2), 2)
                     Else
                        ' When no value is set, this writes two blanks, as in the QDBI branch.
                        .TxutretRateTableValid = VBStrToHPStr(Space(2), 2)
                     End If
                     ' The same array rules apply as in the QDBI branch. The array must exist and
                     ' hold at least ten elements, and indexes 0 through 9 map to suffixes _1
                     ' through _10.
                     If TxutretXRs(0) IsNot Nothing Then
                        ' This TxutretXRs block matches the QDBI one element for element. Only the
                        ' target changes from sQDBIInt to sHPInt, so an edit to one block needs
                        ' the same edit in the other.
                        .TxutretXRs_1 = VBStrToHPStr(TxutretXRs(0).PadRight(2), 2)
                     Else
                        .TxutretXRs_1 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(1) IsNot Nothing Then
                        ' Index 1 feeds _2 in sHPInt, just as in the QDBI block.
                        .TxutretXRs_2 = VBStrToHPStr(TxutretXRs(1).PadRight(2), 2)
                     Else
                        .TxutretXRs_2 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(2) IsNot Nothing Then
                        .TxutretXRs_3 = VBStrToHPStr(TxutretXRs(2).PadRight(2), 2)
                     Else
                        .TxutretXRs_3 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(3) IsNot Nothing Then
                        .TxutretXRs_4 = VBStrToHPStr(TxutretXRs(3).PadRight(2), 2)
                     Else
                        .TxutretXRs_4 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(4) IsNot Nothing Then
                        .TxutretXRs_5 = VBStrToHPStr(TxutretXRs(4).PadRight(2), 2)
                     Else
                        .TxutretXRs_5 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(5) IsNot Nothing Then
                        .TxutretXRs_6 = VBStrToHPStr(TxutretXRs(5).PadRight(2), 2)
                     Else
                        .TxutretXRs_6 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(6) IsNot Nothing Then
                        .TxutretXRs_7 = VBStrToHPStr(TxutretXRs(6).PadRight(2), 2)
                     Else
                        .TxutretXRs_7 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(7) IsNot Nothing Then
                        .TxutretXRs_8 = VBStrToHPStr(TxutretXRs(7).PadRight(2), 2)
                     Else
                        .TxutretXRs_8 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(8) IsNot Nothing Then
                        .TxutretXRs_9 = VBStrToHPStr(TxutretXRs(8).PadRight(2), 2)
                     Else
                        .TxutretXRs_9 = VBStrToHPStr(Space(2), 2)
                     End If
                     If TxutretXRs(9) IsNot Nothing Then
                        .TxutretXRs_10 = VBStrToHPStr(TxutretXRs(9).PadRight(2), 2)
                     Else
                        ' Index 9 fills _10, the last TxutretXRs slot of sHPInt. That gives 20
                        ' requested characters for this array, as in the QDBI branch.
                        .TxutretXRs_10 = VBStrToHPStr(Space(2), 2)
                     End If
                     ' Four characters per entry, the same width as in the QDBI branch.
                     If TxutretXSded(0) IsNot Nothing Then
                        ' TxutretXSded(0) feeds _1. A short or missing TxutretXSded array fails
                        ' only after the whole TxutretXRs block of sHPInt has been rewritten.
                        .TxutretXSded_1 = VBStrToHPStr(TxutretXSded(0).PadRight(4), 4)
                     Else
                        .TxutretXSded_1 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(1) IsNot Nothing Then
                        .TxutretXSded_2 = VBStrToHPStr(TxutretXSded(1).PadRight(4), 4)
                     Else
                        .TxutretXSded_2 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(2) IsNot Nothing Then
                        .TxutretXSded_3 = VBStrToHPStr(TxutretXSded(2).PadRight(4), 4)
                     Else
                        .TxutretXSded_3 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(3) IsNot Nothing Then
                        ' A TxutretXSded array of three elements fills _1 to _3 of sHPInt and then
                        ' throws here, when index 3 is read.
                        .TxutretXSded_4 = VBStrToHPStr(TxutretXSded(3).PadRight(4), 4)
                     Else
                        .TxutretXSded_4 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(4) IsNot Nothing Then
                        .TxutretXSded_5 = VBStrToHPStr(TxutretXSded(4).PadRight(4), 4)
                     Else
                        .TxutretXSded_5 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(5) IsNot Nothing Then
                        .TxutretXSded_6 = VBStrToHPStr(TxutretXSded(5).PadRight(4), 4)
                     Else
                        .TxutretXSded_6 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(6) IsNot Nothing Then
                        ' Index 6 feeds _7. The Else path gives four blanks, so the slot is
                        ' rewritten on every call.
                        .TxutretXSded_7 = VBStrToHPStr(TxutretXSded(6).PadRight(4), 4)
                     Else
                        .TxutretXSded_7 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(7) IsNot Nothing Then
                        .TxutretXSded_8 = VBStrToHPStr(TxutretXSded(7).PadRight(4), 4)
                     Else
                        .TxutretXSded_8 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(8) IsNot Nothing Then
                        .TxutretXSded_9 = VBStrToHPStr(TxutretXSded(8).PadRight(4), 4)
                     Else
                        .TxutretXSded_9 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXSded(9) IsNot Nothing Then
                        .TxutretXSded_10 = VBStrToHPStr(TxutretXSded(9).PadRight(4), 4)
                     Else
                        .TxutretXSded_10 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' These conversions use VarToCOMP with the same 0 and 6 as the single rates.
                     ' The short-array rule still holds, and a failure here leaves the text fields
                     ' of sHPInt written above already replaced.
                     .TxutretXEeRate_1 = VarToCOMP(TxutretXEeRate(0), 0, 6)
                     .TxutretXEeRate_2 = VarToCOMP(TxutretXEeRate(1), 0, 6)
                     .TxutretXEeRate_3 = VarToCOMP(TxutretXEeRate(2), 0, 6)
                     .TxutretXEeRate_4 = VarToCOMP(TxutretXEeRate(3), 0, 6)
                     .TxutretXEeRate_5 = VarToCOMP(TxutretXEeRate(4), 0, 6)
                     .TxutretXEeRate_6 = VarToCOMP(TxutretXEeRate(5), 0, 6)
                     .TxutretXEeRate_7 = VarToCOMP(TxutretXEeRate(6), 0, 6)
                     .TxutretXEeRate_8 = VarToCOMP(TxutretXEeRate(7), 0, 6)
                     .TxutretXEeRate_9 = VarToCOMP(TxutretXEeRate(8), 0, 6)
                     .TxutretXEeRate_10 = VarToCOMP(TxutretXEeRate(9), 0, 6)
                     ' Like the QDBI branch, this branch makes 65 numeric conversions in all, five
                     ' single rates and six arrays of ten, each through VarToCOMP.
                     .TxutretXBoRate_1 = VarToCOMP(TxutretXBoRate(0), 0, 6)
                     .TxutretXBoRate_2 = VarToCOMP(TxutretXBoRate(1), 0, 6)
                     .TxutretXBoRate_3 = VarToCOMP(TxutretXBoRate(2), 0, 6)
                     .TxutretXBoRate_4 = VarToCOMP(TxutretXBoRate(3), 0, 6)
                     .TxutretXBoRate_5 = VarToCOMP(TxutretXBoRate(4), 0, 6)
                     .TxutretXBoRate_6 = VarToCOMP(TxutretXBoRate(5), 0, 6)
                     .TxutretXBoRate_7 = VarToCOMP(TxutretXBoRate(6), 0, 6)
                     .TxutretXBoRate_8 = VarToCOMP(TxutretXBoRate(7), 0, 6)
                     .TxutretXBoRate_9 = VarToCOMP(TxutretXBoRate(8), 0, 6)
                     .TxutretXBoRate_10 = VarToCOMP(TxutretXBoRate(9), 0, 6)
                     ' A TxutretXErRate array shorter than ten throws after TxutretXEeRate and
                     ' TxutretXBoRate have filled their twenty slots in sHPInt.
                     .TxutretXErRate_1 = VarToCOMP(TxutretXErRate(0), 0, 6)
                     .TxutretXErRate_2 = VarToCOMP(TxutretXErRate(1), 0, 6)
                     .TxutretXErRate_3 = VarToCOMP(TxutretXErRate(2), 0, 6)
                     .TxutretXErRate_4 = VarToCOMP(TxutretXErRate(3), 0, 6)
                     .TxutretXErRate_5 = VarToCOMP(TxutretXErRate(4), 0, 6)
                     .TxutretXErRate_6 = VarToCOMP(TxutretXErRate(5), 0, 6)
                     .TxutretXErRate_7 = VarToCOMP(TxutretXErRate(6), 0, 6)
                     .TxutretXErRate_8 = VarToCOMP(TxutretXErRate(7), 0, 6)
                     .TxutretXErRate_9 = VarToCOMP(TxutretXErRate(8), 0, 6)
                     .TxutretXErRate_10 = VarToCOMP(TxutretXErRate(9), 0, 6)
                     ' Index 0 of TxutretX401kRate feeds _1 through VarToCOMP. It is the
                     ' counterpart of the VarToHPUnsignedNum call in the other branch.
                     .TxutretX401kRate_1 = VarToCOMP(TxutretX401kRate(0), 0, 6)
                     .TxutretX401kRate_2 = VarToCOMP(TxutretX401kRate(1), 0, 6)
                     .TxutretX401kRate_3 = VarToCOMP(TxutretX401kRate(2), 0, 6)
                     .TxutretX401kRate_4 = VarToCOMP(TxutretX401kRate(3), 0, 6)
                     .TxutretX401kRate_5 = VarToCOMP(TxutretX401kRate(4), 0, 6)
                     .TxutretX401kRate_6 = VarToCOMP(TxutretX401kRate(5), 0, 6)
                     .TxutretX401kRate_7 = VarToCOMP(TxutretX401kRate(6), 0, 6)
                     .TxutretX401kRate_8 = VarToCOMP(TxutretX401kRate(7), 0, 6)
                     .TxutretX401kRate_9 = VarToCOMP(TxutretX401kRate(8), 0, 6)
                     .TxutretX401kRate_10 = VarToCOMP(TxutretX401kRate(9), 0, 6)
                     ' TxutretX457Rate goes through VarToCOMP like the rest. If this array is
                     ' short, the TxutretX401kRate slots of sHPInt have already been rewritten.
                     .TxutretX457Rate_1 = VarToCOMP(TxutretX457Rate(0), 0, 6)
                     .TxutretX457Rate_2 = VarToCOMP(TxutretX457Rate(1), 0, 6)
                     .TxutretX457Rate_3 = VarToCOMP(TxutretX457Rate(2), 0, 6)
                     .TxutretX457Rate_4 = VarToCOMP(TxutretX457Rate(3), 0, 6)
                     .TxutretX457Rate_5 = VarToCOMP(TxutretX457Rate(4), 0, 6)
                     .TxutretX457Rate_6 = VarToCOMP(TxutretX457Rate(5), 0, 6)
                     .TxutretX457Rate_7 = VarToCOMP(TxutretX457Rate(6), 0, 6)
                     .TxutretX457Rate_8 = VarToCOMP(TxutretX457Rate(7), 0, 6)
                     .TxutretX457Rate_9 = VarToCOMP(TxutretX457Rate(8), 0, 6)
                     .TxutretX457Rate_10 = VarToCOMP(TxutretX457Rate(9), 0, 6)
                     ' TxutretXOthRate closes the numeric part. Once index 9 is converted, every
                     ' numeric field of sHPInt has been set for this call.
                     .TxutretXOthRate_1 = VarToCOMP(TxutretXOthRate(0), 0, 6)
                     .TxutretXOthRate_2 = VarToCOMP(TxutretXOthRate(1), 0, 6)
                     .TxutretXOthRate_3 = VarToCOMP(TxutretXOthRate(2), 0, 6)
                     .TxutretXOthRate_4 = VarToCOMP(TxutretXOthRate(3), 0, 6)
                     .TxutretXOthRate_5 = VarToCOMP(TxutretXOthRate(4), 0, 6)
                     .TxutretXOthRate_6 = VarToCOMP(TxutretXOthRate(5), 0, 6)
                     ' Index 6 of TxutretXOthRate feeds _7 through VarToCOMP with the same 0 and
                     ' 6.
                     .TxutretXOthRate_7 = VarToCOMP(TxutretXOthRate(6), 0, 6)
                     .TxutretXOthRate_8 = VarToCOMP(TxutretXOthRate(7), 0, 6)
                     .TxutretXOthRate_9 = VarToCOMP(TxutretXOthRate(8), 0, 6)
                     .TxutretXOthRate_10 = VarToCOMP(TxutretXOthRate(9), 0, 6)
                     ' Fund codes are four characters each, matching the QDBI branch.
                     If TxutretXFund(0) IsNot Nothing Then
                        ' The TxutretXFund entries of sHPInt mirror the QDBI branch: "F1" becomes
                        ' "F1" and two spaces, and Nothing becomes four blanks.
                        .TxutretXFund_1 = VBStrToHPStr(TxutretXFund(0).PadRight(4), 4)
                     Else
                        .TxutretXFund_1 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(1) IsNot Nothing Then
                        .TxutretXFund_2 = VBStrToHPStr(TxutretXFund(1).PadRight(4), 4)
                     Else
                        .TxutretXFund_2 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(2) IsNot Nothing Then
                        .TxutretXFund_3 = VBStrToHPStr(TxutretXFund(2).PadRight(4), 4)
                     Else
                        .TxutretXFund_3 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(3) IsNot Nothing Then
                        .TxutretXFund_4 = VBStrToHPStr(TxutretXFund(3).PadRight(4), 4)
                     Else
                        .TxutretXFund_4 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(4) IsNot Nothing Then
                        .TxutretXFund_5 = VBStrToHPStr(TxutretXFund(4).PadRight(4), 4)
                     Else
                        .TxutretXFund_5 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(5) IsNot Nothing Then
                        ' Index 5 feeds _6. A Nothing value gives four blanks here, as in the QDBI
                        ' branch.
                        .TxutretXFund_6 = VBStrToHPStr(TxutretXFund(5).PadRight(4), 4)
                     Else
                        .TxutretXFund_6 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(6) IsNot Nothing Then
                        .TxutretXFund_7 = VBStrToHPStr(TxutretXFund(6).PadRight(4), 4)
                     Else
                        .TxutretXFund_7 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(7) IsNot Nothing Then
                        .TxutretXFund_8 = VBStrToHPStr(TxutretXFund(7).PadRight(4), 4)
                     Else
                        .TxutretXFund_8 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(8) IsNot Nothing Then
                        .TxutretXFund_9 = VBStrToHPStr(TxutretXFund(8).PadRight(4), 4)
                     Else
                        .TxutretXFund_9 = VBStrToHPStr(Space(4), 4)
                     End If
                     If TxutretXFund(9) IsNot Nothing Then
                        .TxutretXFund_10 = VBStrToHPStr(TxutretXFund(9).PadRight(4), 4)
                     Else
                        .TxutretXFund_10 = VBStrToHPStr(Space(4), 4)
                     End If
                     ' One character per entry, with Nothing written as a single space.
                     If TxutretXUsrsType(0) IsNot Nothing Then
                        ' An empty value takes this path, since "" is not Nothing, and PadRight(1)
                        ' turns it into one space.
                        .TxutretXUsrsType_1 = VBStrToHPStr(TxutretXUsrsType(0).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_1 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(1) IsNot Nothing Then
                        .TxutretXUsrsType_2 = VBStrToHPStr(TxutretXUsrsType(1).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_2 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(2) IsNot Nothing Then
                        .TxutretXUsrsType_3 = VBStrToHPStr(TxutretXUsrsType(2).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_3 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(3) IsNot Nothing Then
                        .TxutretXUsrsType_4 = VBStrToHPStr(TxutretXUsrsType(3).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_4 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(4) IsNot Nothing Then
                        .TxutretXUsrsType_5 = VBStrToHPStr(TxutretXUsrsType(4).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_5 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(5) IsNot Nothing Then
                        .TxutretXUsrsType_6 = VBStrToHPStr(TxutretXUsrsType(5).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_6 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' Index 6 feeds _7. After all ten TxutretXUsrsType entries, 10 characters of
                     ' that array have been requested for sHPInt.
                     If TxutretXUsrsType(6) IsNot Nothing Then
                        .TxutretXUsrsType_7 = VBStrToHPStr(TxutretXUsrsType(6).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_7 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(7) IsNot Nothing Then
                        .TxutretXUsrsType_8 = VBStrToHPStr(TxutretXUsrsType(7).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_8 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(8) IsNot Nothing Then
                        .TxutretXUsrsType_9 = VBStrToHPStr(TxutretXUsrsType(8).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_9 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXUsrsType(9) IsNot Nothing Then
                        .TxutretXUsrsType_10 = VBStrToHPStr(TxutretXUsrsType(9).PadRight(1), 1)
                     Else
                        .TxutretXUsrsType_10 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' One character per entry, the same as in the QDBI branch.
                     If TxutretXEeTs(0) IsNot Nothing Then
                        ' Each element is tested for Nothing before PadRight is called on it, so a
                        ' missing entry cannot throw here.
                        .TxutretXEeTs_1 = VBStrToHPStr(TxutretXEeTs(0).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_1 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(1) IsNot Nothing Then
                        ' Index 1 feeds _2. As with all these one-character entries, a Nothing
                        ' element is written as one blank.
                        .TxutretXEeTs_2 = VBStrToHPStr(TxutretXEeTs(1).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_2 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(2) IsNot Nothing Then
                        .TxutretXEeTs_3 = VBStrToHPStr(TxutretXEeTs(2).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_3 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(3) IsNot Nothing Then
                        .TxutretXEeTs_4 = VBStrToHPStr(TxutretXEeTs(3).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_4 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(4) IsNot Nothing Then
                        .TxutretXEeTs_5 = VBStrToHPStr(TxutretXEeTs(4).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_5 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(5) IsNot Nothing Then
                        .TxutretXEeTs_6 = VBStrToHPStr(TxutretXEeTs(5).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_6 = VBStrToHPStr(Space(1), 1)
                     End If
                     ' A Nothing at index 6 blanks only _7 of TxutretXEeTs. Indexes 7 to 9 are
                     ' still written.
                     If TxutretXEeTs(6) IsNot Nothing Then
                        .TxutretXEeTs_7 = VBStrToHPStr(TxutretXEeTs(6).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_7 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(7) IsNot Nothing Then
                        .TxutretXEeTs_8 = VBStrToHPStr(TxutretXEeTs(7).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_8 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(8) IsNot Nothing Then
                        .TxutretXEeTs_9 = VBStrToHPStr(TxutretXEeTs(8).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_9 = VBStrToHPStr(Space(1), 1)
                     End If
                     If TxutretXEeTs(9) IsNot Nothing Then
                        ' This is the last field written to sHPInt. A field added to the record
                        ' belongs before the sHPInt.AsString call, and in the matching place of
                        ' the QDBI branch.
                        .TxutretXEeTs_10 = VBStrToHPStr(TxutretXEeTs(9).PadRight(1), 1)
                     Else
                        .TxutretXEeTs_10 = VBStrToHPStr(Space(1), 1)
                     End If

                     ' The text is taken only after every field of sHPInt has been assigned, for
                     ' the same reason as in the QDBI branch. The requested text widths total 156
                     ' characters here.
                     TmpStr = sHPInt.AsString
                  End With
               Catch ex As System.Exception
                  ' This is the same handling as in the QDBI branch. The dialog is shown first,
                  ' then an ApplicationException is thrown holding only the original message and
                  ' stack trace text.
                  MsgBox("Error in public AsString.  Class>PERPAY and structure>TXUTRET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                  ' The Throw ends the method, so the caller gets either the full text of sHPInt
                  ' or this exception, never a partial string. The dialog and the exception
                  ' message are built from identical text, so both show the same details.
                  Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXUTRET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               End Try
         End Select
         ' TmpStr is set only at the end of a successful branch. Every failure leaves through a
         ' Throw, so this line is reached only with a finished record.
         AsString = TmpStr
      End Function
   End Structure
End Class
