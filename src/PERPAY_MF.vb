Partial Public Class PERPAY


#Region "Master File Structure: BENEFIT_DEF"
Partial Public Structure BENEFIT_DEF
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' Builds the fixed-width text of this record in one of two layouts, chosen by
    ''' DataFormatString. Each string field is right-padded with spaces to its width. A field left
    ''' as Nothing is written as all spaces of the same width, so the record length does not depend
    ''' on which fields are set. On any failure the error is shown to the user and then raised as an
    ''' ApplicationException.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        ' Receives the finished record text from the member filled by the chosen branch. It is set
        ' only as the last statement inside each Try. A branch whose field conversions fail part
        ' way through therefore never hands back text. The same call either returns a whole record
        ' or raises an exception.
        Dim mResponse As String 'Required return value for AsString function.
        ' The format name is upper-cased and trimmed before matching, so " qdbi " also selects the
        ' QDBI layout. Every other value, including an empty string, falls through to the layout
        ' in Case Else.
        Select Case Trim(UCase(DataFormatString))
            ' Only the exact word QDBI matches after trimming and upper-casing. Near misses such
            ' as "QDBI2" or "Q DBI" are not rejected: they get the Case Else layout, and a
            ' DataFormatString of Nothing lands there as well. A typo in a caller's format name
            ' therefore produces the Case Else record instead of raising an error.
            Case "QDBI"
                ' The Try spans every field conversion, every CType to Char() and the closing
                ' sQDBIInt.AsString() call. A failure at any of these steps ends in the same
                ' Catch, and the method returns no text for it.
                Try
                    ' Fields are written into the member sQDBIInt, whose AsString produces the
                    ' text. DataFormatString only decides whether sQDBIInt or sHPInt is filled.
                    With sQDBIInt
                        ' Only Nothing selects the Else branch. Because PadRight(3) adds spaces
                        ' only up to 3 characters, "7" and "7  " both reach InflateString as "7
                        ' ". A 4-character DiNo such as "1234" reaches it unchanged.
                        If DiNo IsNot Nothing Then
                            ' Only in the QDBI layout does DiNo go through InflateString with "0"
                            ' and a width of 3. The other layout writes it as a plain 2-character
                            ' string through VBStrToHPStr.
                            .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            ' Nothing becomes 3 spaces, so the field keeps its width in the
                            ' record.
                            .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' A RecType of "" is not Nothing, so it takes this branch. "".PadRight(2)
                        ' gives two spaces, which is exactly the input the Else branch builds with
                        ' Space(2). An empty RecType and a missing one therefore give VBStrToHPStr
                        ' the same arguments.
                        If RecType IsNot Nothing Then
                            ' PadRight only adds spaces and never shortens. RecType "A" becomes "A
                            ' " (2 characters), but a 3-character value stays 3 characters long,
                            ' and any cut to width is left to VBStrToHPStr.
                            .RecType = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2), Char())
                        Else
                            ' RecType uses Space(2) with width 2 in both branches, so a missing
                            ' RecType is handled identically whichever layout is chosen.
                            .RecType = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If No IsNot Nothing Then
                            .No = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(No.PadRight(3), 8), Char())
                        Else
                            .No = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(3), 8), Char())
                        End If
                        ' From here on, 12 DrOb/DrSo pairs and then 12 CrOb/CrSo pairs are each
                        ' padded to 8 characters and written at width 8. The layout in Case Else
                        ' uses the same 8-character widths for these fields.
                        If DrOb1 IsNot Nothing Then
                            ' Worked example: DrOb1 = "A100" becomes "A100    " (4 characters plus
                            ' 4 spaces) before VBStrToHPStr receives it with width 8.
                            .DrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb1.PadRight(8), 8), Char())
                        Else
                            ' Space(8) supplies the same 8 blanks that PadRight(8) would make from
                            ' an empty DrOb1. An empty string and Nothing therefore give the
                            ' converter identical arguments.
                            .DrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Each DrSo is tested for Nothing on its own, not together with its DrOb
                        ' partner. DrOb1 set with DrSo1 left as Nothing yields one filled field
                        ' and one blank field. No check here requires both halves of a pair to be
                        ' present.
                        If DrSo1 IsNot Nothing Then
                            ' Leading spaces survive: " X1" becomes " X1     " (8 characters).
                            ' Field values are not trimmed the way DataFormatString is trimmed
                            ' before the Select Case.
                            .DrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo1.PadRight(8), 8), Char())
                        Else
                            ' When DrSo1 is Nothing, 8 appears twice: as the length of the blank
                            ' string and as the width argument. Changing one without the other
                            ' gives the converter a blank input whose length differs from the
                            ' width it is told to use.
                            .DrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Letter case is left as given, so "ab12" stays lower case. Only the
                        ' format name is upper-cased in this method, never a field value.
                        If DrOb2 IsNot Nothing Then
                            ' Trailing spaces count toward the 8. "AB  " (4 characters) pads to
                            ' "AB      ", the same string that "AB" pads to, so the converter
                            ' receives the same argument for both.
                            .DrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb2.PadRight(8), 8), Char())
                        Else
                            .DrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' DrSo2 is read but never changed. PadRight returns a new string and
                        ' leaves the structure's own DrSo2 exactly as the caller set it.
                        If DrSo2 IsNot Nothing Then
                            .DrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo2.PadRight(8), 8), Char())
                        Else
                            .DrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The order of these assignments does not shape the output text. All
                        ' fields are set before sQDBIInt.AsString() reads them at the end of the
                        ' With block.
                        If DrOb3 IsNot Nothing Then
                            ' A value longer than the width is not cut here. The 10-character
                            ' "ABCDEFGHIJ" passes through PadRight(8) unchanged and reaches
                            ' VBStrToHPStr still 10 characters long.
                            .DrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb3.PadRight(8), 8), Char())
                        Else
                            .DrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo3 IsNot Nothing Then
                            ' The Nothing test checks the reference only and does not treat "" or
                            ' spaces as missing. A caller that wants a blank DrSo3 can pass
                            ' Nothing, an empty string or spaces.
                            .DrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo3.PadRight(8), 8), Char())
                        Else
                            .DrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The IsNot Nothing test is what keeps PadRight from being called on
                        ' Nothing. Such a call would raise a NullReferenceException and send the
                        ' whole record to the Catch. A new field added to the record needs the
                        ' same two-branch form.
                        If DrOb4 IsNot Nothing Then
                            .DrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb4.PadRight(8), 8), Char())
                        Else
                            .DrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' If a conversion from here on throws, the fields already assigned keep
                        ' their new values in sQDBIInt: DiNo, RecType, No and DrOb1 through DrOb4.
                        ' The later fields keep whatever they held before this call, so sQDBIInt
                        ' then mixes values from two different calls.
                        If DrSo4 IsNot Nothing Then
                            .DrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo4.PadRight(8), 8), Char())
                        Else
                            .DrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The converter's result goes through CType to Char() before it is stored.
                        ' If that conversion fails, the exception is handled by the same Catch as
                        ' a failure inside the converter.
                        If DrOb5 IsNot Nothing Then
                            .DrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb5.PadRight(8), 8), Char())
                        Else
                            .DrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Each pair is a separate named member, not an array element. Adding a
                        ' thirteenth pair would need new members in BENEFIT_DEF, sQDBIInt and
                        ' sHPInt, and a new block in each branch.
                        If DrSo5 IsNot Nothing Then
                            .DrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo5.PadRight(8), 8), Char())
                        Else
                            .DrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The text built in the Catch names the class and structure but not the
                        ' field being converted. A failure on DrOb6 is reported only through the
                        ' original message and stack trace.
                        If DrOb6 IsNot Nothing Then
                            ' A value of exactly 8 characters, such as "12345678", is passed on
                            ' unchanged by PadRight(8), with no spaces added.
                            .DrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb6.PadRight(8), 8), Char())
                        Else
                            .DrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' A whitespace-only DrSo6 such as "   " is not Nothing. It pads to 8
                        ' spaces, so it gives the converter the same argument as a missing value.
                        If DrSo6 IsNot Nothing Then
                            .DrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo6.PadRight(8), 8), Char())
                        Else
                            .DrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb7 IsNot Nothing Then
                            .DrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb7.PadRight(8), 8), Char())
                        Else
                            .DrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo7 IsNot Nothing Then
                            .DrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo7.PadRight(8), 8), Char())
                        Else
                            .DrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Twelve debit pairs are handled, DrOb1/DrSo1 through DrOb12/DrSo12, each
                        ' with its own IsNot Nothing test. No field's result depends on another
                        ' field's value.
                        If DrOb8 IsNot Nothing Then
                            .DrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb8.PadRight(8), 8), Char())
                        Else
                            .DrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Numbers are not formatted. A DrOb8 of "42" is treated as text padded on
                        ' the right to "42      ", not aligned to the right or filled with zeros
                        ' before conversion.
                        If DrSo8 IsNot Nothing Then
                            .DrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo8.PadRight(8), 8), Char())
                        Else
                            .DrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb9 IsNot Nothing Then
                            .DrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb9.PadRight(8), 8), Char())
                        Else
                            .DrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Control characters in the value are passed along as they are. PadRight
                        ' only appends spaces and does not inspect the content.
                        If DrSo9 IsNot Nothing Then
                            .DrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo9.PadRight(8), 8), Char())
                        Else
                            .DrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' DrOb10 and the pairs after it have two-digit indices but the same
                        ' 8-character handling. The index only selects the member and plays no
                        ' part in the width.
                        If DrOb10 IsNot Nothing Then
                            .DrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb10.PadRight(8), 8), Char())
                        Else
                            .DrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo10 IsNot Nothing Then
                            .DrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo10.PadRight(8), 8), Char())
                        Else
                            .DrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Padding counts characters, not bytes. "Ä1" is 2 characters and gets 6
                        ' spaces, becoming 8 characters before conversion.
                        If DrOb11 IsNot Nothing Then
                            .DrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb11.PadRight(8), 8), Char())
                        Else
                            .DrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo11 IsNot Nothing Then
                            .DrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo11.PadRight(8), 8), Char())
                        Else
                            .DrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb12 IsNot Nothing Then
                            .DrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb12.PadRight(8), 8), Char())
                        Else
                            .DrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' DrSo12 closes the debit block, which holds 24 fields. The credit block
                        ' that follows has 24 more, in the same Ob-then-So order for each index.
                        If DrSo12 IsNot Nothing Then
                            .DrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo12.PadRight(8), 8), Char())
                        Else
                            .DrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Credit fields follow the same 8-character rule as the debit fields
                        ' above, with Nothing written as 8 spaces.
                        If CrOb1 IsNot Nothing Then
                            ' Worked example: CrOb1 = "C9" becomes "C9      " (2 characters plus 6
                            ' spaces) before conversion at width 8.
                            .CrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb1.PadRight(8), 8), Char())
                        Else
                            .CrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Credit and debit fields share no state. A missing CrSo1 does not affect
                        ' DrSo1 or any other field.
                        If CrSo1 IsNot Nothing Then
                            .CrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo1.PadRight(8), 8), Char())
                        Else
                            .CrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb2 IsNot Nothing Then
                            ' The debit block runs first. A failure converting CrOb2 therefore
                            ' leaves every debit field already written into sQDBIInt.
                            .CrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb2.PadRight(8), 8), Char())
                        Else
                            .CrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo2 IsNot Nothing Then
                            .CrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo2.PadRight(8), 8), Char())
                        Else
                            .CrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb3 IsNot Nothing Then
                            .CrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb3.PadRight(8), 8), Char())
                        Else
                            .CrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo3 IsNot Nothing Then
                            .CrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo3.PadRight(8), 8), Char())
                        Else
                            .CrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The credit fields use the same width in both branches, so a credit value
                        ' is padded the same way whichever layout is chosen.
                        If CrOb4 IsNot Nothing Then
                            .CrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb4.PadRight(8), 8), Char())
                        Else
                            .CrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo4 IsNot Nothing Then
                            .CrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo4.PadRight(8), 8), Char())
                        Else
                            .CrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb5 IsNot Nothing Then
                            .CrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb5.PadRight(8), 8), Char())
                        Else
                            .CrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo5 IsNot Nothing Then
                            ' A tab is padded like any other character. A value made of A, a tab
                            ' and B stays 3 characters and gets 5 trailing spaces.
                            .CrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo5.PadRight(8), 8), Char())
                        Else
                            .CrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb6 IsNot Nothing Then
                            .CrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb6.PadRight(8), 8), Char())
                        Else
                            .CrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo6 IsNot Nothing Then
                            .CrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo6.PadRight(8), 8), Char())
                        Else
                            .CrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb7 IsNot Nothing Then
                            .CrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb7.PadRight(8), 8), Char())
                        Else
                            .CrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo7 IsNot Nothing Then
                            .CrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo7.PadRight(8), 8), Char())
                        Else
                            .CrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb8 IsNot Nothing Then
                            .CrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb8.PadRight(8), 8), Char())
                        Else
                            .CrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo8 IsNot Nothing Then
                            .CrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo8.PadRight(8), 8), Char())
                        Else
                            .CrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb9 IsNot Nothing Then
                            .CrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb9.PadRight(8), 8), Char())
                        Else
                            .CrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo9 IsNot Nothing Then
                            .CrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo9.PadRight(8), 8), Char())
                        Else
                            .CrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' CrOb10 through CrSo12 follow the same pattern. After CrSo12 only the
                        ' audit fields remain.
                        If CrOb10 IsNot Nothing Then
                            .CrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb10.PadRight(8), 8), Char())
                        Else
                            .CrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo10 IsNot Nothing Then
                            .CrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo10.PadRight(8), 8), Char())
                        Else
                            .CrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb11 IsNot Nothing Then
                            .CrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb11.PadRight(8), 8), Char())
                        Else
                            .CrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo11 IsNot Nothing Then
                            .CrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo11.PadRight(8), 8), Char())
                        Else
                            .CrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb12 IsNot Nothing Then
                            .CrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb12.PadRight(8), 8), Char())
                        Else
                            .CrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' CrSo12 is the last credit field. A failure here still skips the audit
                        ' fields and the AsString call, so the method returns nothing.
                        If CrSo12 IsNot Nothing Then
                            .CrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo12.PadRight(8), 8), Char())
                        Else
                            .CrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' AuditId is 8 characters in this layout but 4 in the other one. For
                        ' example, "ABCDEFG" becomes "ABCDEFG " (8 characters) here. In the other
                        ' layout it stays "ABCDEFG" (7 characters) when passed to VBStrToHPStr
                        ' with width 4.
                        If AuditId IsNot Nothing Then
                            ' AuditId and DiNo are the only string fields whose width differs
                            ' between the branches. RecType, No and every debit and credit field
                            ' get the same width argument in both.
                            .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The audit date and time are the only fields encoded as unsigned numbers
                        ' instead of text. They are passed straight to the converters, without the
                        ' Nothing check the string fields get.
                        .AuditDate = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        ' AuditTime is passed with the arguments 8 and 0, the same as in the other
                        ' layout.
                        .AuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        ' mResponse is set only after every field has been converted. A failure in
                        ' any field skips this line and goes to the Catch block.
                        mResponse = sQDBIInt.AsString()
                    End With
                Catch myException As Exception
                    ' MsgBox waits for the user, so the exception does not reach the caller until
                    ' the box is closed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & myException.Message.ToString() & "<stacktrace>" & myException.StackTrace.ToString())
                    ' The exception is rebuilt as a new ApplicationException without the original
                    ' as its inner exception, so callers get the original message and stack trace
                    ' only as text. Callers must catch ApplicationException, not the original
                    ' exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & myException.Message.ToString() & "<stacktrace>" & myException.StackTrace.ToString())
                End Try
            ' Any format name other than QDBI, including an empty one, uses this layout.
            Case Else
                ' This Try mirrors the QDBI one. A failure in any conversion or in
                ' sHPInt.AsString() goes to its Catch, which reports and rethrows in the same way,
                ' so callers see one error form for both layouts.
                Try
                    ' Only sHPInt is written in this branch. A call in this layout leaves sQDBIInt
                    ' holding whatever an earlier QDBI call stored, and the QDBI branch never
                    ' touches sHPInt. After calls in both layouts, the two members can hold values
                    ' taken from different states of this structure.
                    With sHPInt
                        ' Worked example: DiNo = "7" becomes "7 " (2 characters). "123" stays 3
                        ' characters, since PadRight(2) does not shorten it.
                        If DiNo IsNot Nothing Then
                            ' DiNo is 2 characters here instead of the 3 used by the QDBI layout.
                            ' It goes through VBStrToHPStr, not InflateString.
                            .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            ' Space(2) with width 2 gives a missing DiNo two blanks. The QDBI
                            ' branch instead sends 3 blanks through InflateString.
                            .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If RecType IsNot Nothing Then
                            ' RecType is treated exactly as in the QDBI branch: it is padded to 2
                            ' and converted at width 2.
                            .RecType = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2), Char())
                        Else
                            .RecType = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If No IsNot Nothing Then
                            ' In this layout No is padded to 8 characters, matching the width
                            ' passed to VBStrToHPStr.
                            .No = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(No.PadRight(8), 8), Char())
                        Else
                            ' A missing No becomes 8 blanks, matching the padded length a present
                            ' value gets in this branch.
                            .No = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' From here through CrSo12 the statements match the QDBI branch except for
                        ' the target sHPInt. To keep the two layouts alike, a width change for any
                        ' debit or credit field has to be made in both branches.
                        If DrOb1 IsNot Nothing Then
                            ' Worked example: DrOb1 = "B7" becomes "B7      " (2 characters plus 6
                            ' spaces) before conversion at width 8.
                            .DrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb1.PadRight(8), 8), Char())
                        Else
                            .DrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo1 IsNot Nothing Then
                            .DrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo1.PadRight(8), 8), Char())
                        Else
                            .DrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb2 IsNot Nothing Then
                            .DrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb2.PadRight(8), 8), Char())
                        Else
                            .DrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo2 IsNot Nothing Then
                            .DrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo2.PadRight(8), 8), Char())
                        Else
                            .DrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb3 IsNot Nothing Then
                            .DrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb3.PadRight(8), 8), Char())
                        Else
                            .DrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' If a conversion in this block throws, the fields already set keep their
                        ' new values in sHPInt. The rest keep the values they had before the call.
                        If DrSo3 IsNot Nothing Then
                            .DrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo3.PadRight(8), 8), Char())
                        Else
                            .DrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb4 IsNot Nothing Then
                            .DrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb4.PadRight(8), 8), Char())
                        Else
                            .DrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo4 IsNot Nothing Then
                            .DrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo4.PadRight(8), 8), Char())
                        Else
                            .DrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb5 IsNot Nothing Then
                            .DrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb5.PadRight(8), 8), Char())
                        Else
                            .DrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Leading spaces, trailing spaces and letter case in DrSo5 are all kept.
                        ' Padding to 8 is the only change made before conversion.
                        If DrSo5 IsNot Nothing Then
                            .DrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo5.PadRight(8), 8), Char())
                        Else
                            .DrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb6 IsNot Nothing Then
                            .DrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb6.PadRight(8), 8), Char())
                        Else
                            .DrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo6 IsNot Nothing Then
                            .DrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo6.PadRight(8), 8), Char())
                        Else
                            .DrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb7 IsNot Nothing Then
                            .DrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb7.PadRight(8), 8), Char())
                        Else
                            .DrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' No field is checked for content here. Digits, letters and punctuation
                        ' are all padded and passed along the same way.
                        If DrSo7 IsNot Nothing Then
                            .DrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo7.PadRight(8), 8), Char())
                        Else
                            .DrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb8 IsNot Nothing Then
                            .DrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb8.PadRight(8), 8), Char())
                        Else
                            .DrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo8 IsNot Nothing Then
                            .DrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo8.PadRight(8), 8), Char())
                        Else
                            .DrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb9 IsNot Nothing Then
                            .DrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb9.PadRight(8), 8), Char())
                        Else
                            .DrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo9 IsNot Nothing Then
                            .DrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo9.PadRight(8), 8), Char())
                        Else
                            .DrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb10 IsNot Nothing Then
                            .DrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb10.PadRight(8), 8), Char())
                        Else
                            .DrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo10 IsNot Nothing Then
                            .DrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo10.PadRight(8), 8), Char())
                        Else
                            .DrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb11 IsNot Nothing Then
                            .DrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb11.PadRight(8), 8), Char())
                        Else
                            .DrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrSo11 IsNot Nothing Then
                            .DrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo11.PadRight(8), 8), Char())
                        Else
                            .DrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DrOb12 IsNot Nothing Then
                            .DrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrOb12.PadRight(8), 8), Char())
                        Else
                            .DrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' DrSo12 closes the 24 debit fields of this layout. The credit block below
                        ' follows the same order.
                        If DrSo12 IsNot Nothing Then
                            .DrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DrSo12.PadRight(8), 8), Char())
                        Else
                            .DrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Worked example: CrOb1 = "C12345" becomes "C12345  " (6 characters plus 2
                        ' spaces).
                        If CrOb1 IsNot Nothing Then
                            .CrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb1.PadRight(8), 8), Char())
                        Else
                            .CrOb1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo1 IsNot Nothing Then
                            .CrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo1.PadRight(8), 8), Char())
                        Else
                            .CrSo1 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb2 IsNot Nothing Then
                            .CrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb2.PadRight(8), 8), Char())
                        Else
                            .CrOb2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo2 IsNot Nothing Then
                            .CrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo2.PadRight(8), 8), Char())
                        Else
                            .CrSo2 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb3 IsNot Nothing Then
                            .CrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb3.PadRight(8), 8), Char())
                        Else
                            .CrOb3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo3 IsNot Nothing Then
                            .CrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo3.PadRight(8), 8), Char())
                        Else
                            .CrSo3 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Each field is converted once per call. Calling AsString again repeats
                        ' every conversion and overwrites the values in sHPInt.
                        If CrOb4 IsNot Nothing Then
                            .CrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb4.PadRight(8), 8), Char())
                        Else
                            .CrOb4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo4 IsNot Nothing Then
                            .CrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo4.PadRight(8), 8), Char())
                        Else
                            .CrSo4 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb5 IsNot Nothing Then
                            ' CrOb5 = "X" gives "X" plus 7 spaces, and Nothing gives 8 spaces. The
                            ' two inputs differ only in their first character.
                            .CrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb5.PadRight(8), 8), Char())
                        Else
                            .CrOb5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo5 IsNot Nothing Then
                            .CrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo5.PadRight(8), 8), Char())
                        Else
                            .CrSo5 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb6 IsNot Nothing Then
                            .CrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb6.PadRight(8), 8), Char())
                        Else
                            .CrOb6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo6 IsNot Nothing Then
                            .CrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo6.PadRight(8), 8), Char())
                        Else
                            .CrSo6 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' As in the QDBI branch, the error text built in the Catch does not say
                        ' which credit field failed.
                        If CrOb7 IsNot Nothing Then
                            .CrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb7.PadRight(8), 8), Char())
                        Else
                            .CrOb7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo7 IsNot Nothing Then
                            .CrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo7.PadRight(8), 8), Char())
                        Else
                            .CrSo7 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb8 IsNot Nothing Then
                            .CrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb8.PadRight(8), 8), Char())
                        Else
                            .CrOb8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo8 IsNot Nothing Then
                            .CrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo8.PadRight(8), 8), Char())
                        Else
                            .CrSo8 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb9 IsNot Nothing Then
                            .CrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb9.PadRight(8), 8), Char())
                        Else
                            .CrOb9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo9 IsNot Nothing Then
                            .CrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo9.PadRight(8), 8), Char())
                        Else
                            .CrSo9 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' An empty CrOb10 pads to 8 spaces. It therefore gives the converter the
                        ' same argument as the Else branch's Space(8).
                        If CrOb10 IsNot Nothing Then
                            .CrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb10.PadRight(8), 8), Char())
                        Else
                            .CrOb10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo10 IsNot Nothing Then
                            .CrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo10.PadRight(8), 8), Char())
                        Else
                            .CrSo10 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb11 IsNot Nothing Then
                            .CrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb11.PadRight(8), 8), Char())
                        Else
                            .CrOb11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrSo11 IsNot Nothing Then
                            .CrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo11.PadRight(8), 8), Char())
                        Else
                            .CrSo11 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CrOb12 IsNot Nothing Then
                            .CrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrOb12.PadRight(8), 8), Char())
                        Else
                            .CrOb12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' CrSo12 is the last string field before AuditId. A failure here skips the
                        ' audit fields and the AsString call.
                        If CrSo12 IsNot Nothing Then
                            .CrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(CrSo12.PadRight(8), 8), Char())
                        Else
                            .CrSo12 = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Worked example: a 6-character AuditId such as "ABCDEF" passes through
                        ' PadRight(4) unchanged. It reaches VBStrToHPStr with width 4 while still
                        ' 6 characters long.
                        If AuditId IsNot Nothing Then
                            ' AuditId is 4 characters here versus 8 in the QDBI layout.
                            ' PadRight(4) does not shorten longer values.
                            .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            ' Space(4) and the width 4 agree, so Nothing and "" both give the
                            ' converter four blanks for AuditId in this layout.
                            .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' Date and time use the COMP converters here, where the QDBI layout uses
                        ' the unsigned-number ones.
                        .AuditDate = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        ' Same 8 and 0 arguments as in the QDBI layout.
                        .AuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        ' Here the text comes from sHPInt.AsString(), a different member from the
                        ' one the QDBI branch uses. This is the text the method returns whenever
                        ' the format name is not QDBI, including when it is Nothing.
                        mResponse = sHPInt.AsString()
                    End With
                Catch myException As Exception
                    ' MsgBox waits for the user before the exception below is raised, as in the
                    ' QDBI branch.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & myException.Message.ToString() & "<stacktrace>" & myException.StackTrace.ToString())
                    ' As in the QDBI branch, the original exception survives only as message and
                    ' stack trace text inside a new ApplicationException.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & myException.Message.ToString() & "<stacktrace>" & myException.StackTrace.ToString())
                End Try
        End Select
        ' Both branches either assign mResponse or throw, so this line is reached only with a
        ' built record.
        Return (mResponse)
    End Function
End Structure
#End Region

End Class
