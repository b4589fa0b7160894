' Builds a fixed-width text form of one M_FIELD_DEF record in one of two layouts, chosen by the
' format name a caller passes through the IMasterfileRetriever interface. Each value in the
' structure is converted separately by a QSSHPNET helper and stored as a Char array in an internal
' layout member: sQDBIInt for the QDBI format, sHPInt for any other format. The values are DiNo,
' the six-entry arrays Fd2xNamesR to Fd10xNamesR and Fd2xNamesS to Fd10xNamesS, and three audit
' values. That layout member's own AsString then produces the returned text. The only state
' written is those two layout members, and a failure is shown in a message box before being
' rethrown as an ApplicationException.
Partial Public Class PERPAY

#Region " Structure defintions "

    Partial Public Structure M_FIELD_DEF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Returns the record as text, with the argument deciding only the layout; the content
        ''' comes entirely from the current field values. Both branches use the same pattern: guard
        ''' each string against Nothing, pad it, convert it at a fixed width, store it as a Char
        ''' array, then ask the layout member for its string form.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Holds the output of whichever layout ran. Each branch either assigns it as its last
            ' step or throws, so an unset value is never returned.
            Dim sTemp As String
            ' The comparison ignores case and surrounding spaces, so " qdbi " and "Qdbi" both
            ' select the QDBI layout. Any other text, including an unknown or misspelt format
            ' name, falls to Case Else instead of raising an error.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout differs from the other in three places: DiNo is built by
                ' InflateString at width 3, AuditId is 8 wide, and the audit date and time use the
                ' HPUnsignedNum converters instead of the COMP ones.
                Case "QDBI"
                    ' Any exception in this block lands in the Catch below: from a conversion,
                    ' from indexing a name array, or from the layout's AsString.
                    Try
                        ' Each member assigned here is overwritten on every call, so values from
                        ' an earlier call never leak into these fields.
                        With sQDBIInt
                            ' DiNo is padded to 3 and passed to InflateString with width 3 and "0"
                            ' as the third argument. A Nothing DiNo is replaced by three spaces,
                            ' so the same call runs either way; for example, "7" becomes "7  "
                            ' before the call. PadRight never shortens, so a DiNo longer than 3
                            ' reaches InflateString at its full length.
                            If Not DiNo Is Nothing Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray Else .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            ' Fd2xNamesR indexes 0 to 5 map onto members _1 to _6, and each entry
                            ' is padded to 8 and converted at width 8, with a Nothing entry
                            ' becoming eight spaces. The array itself must exist and hold at least
                            ' six entries; otherwise the indexing throws and the Catch rethrows.
                            If Not Fd2xNamesR(0) Is Nothing Then .Fd2xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(1) Is Nothing Then .Fd2xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(2) Is Nothing Then .Fd2xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(3) Is Nothing Then .Fd2xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_4 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(4) Is Nothing Then .Fd2xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(5) Is Nothing Then .Fd2xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd4xNamesR uses the same 0-to-5 onto _1-to-_6 mapping at width 8.
                            ' For example, "ABC" is sent as "ABC" followed by five spaces.
                            If Not Fd4xNamesR(0) Is Nothing Then .Fd4xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(1) Is Nothing Then .Fd4xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(2) Is Nothing Then .Fd4xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(3) Is Nothing Then .Fd4xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_4 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(4) Is Nothing Then .Fd4xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(5) Is Nothing Then .Fd4xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd6xNamesR also uses width 8. The PadRight width and the width
                            ' passed to VBStrToHPStr express the same column size, so they must be
                            ' changed together.
                            If Not Fd6xNamesR(0) Is Nothing Then .Fd6xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(1) Is Nothing Then .Fd6xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(2) Is Nothing Then .Fd6xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(3) Is Nothing Then .Fd6xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_4 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(4) Is Nothing Then .Fd6xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(5) Is Nothing Then .Fd6xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd8xNamesR works the same way. The Nothing check is made per entry,
                            ' so a partly filled array still converts, with its missing entries
                            ' written as blanks.
                            If Not Fd8xNamesR(0) Is Nothing Then .Fd8xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(1) Is Nothing Then .Fd8xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(2) Is Nothing Then .Fd8xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(3) Is Nothing Then .Fd8xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_4 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(4) Is Nothing Then .Fd8xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(5) Is Nothing Then .Fd8xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd10xNamesR is the last eight-wide group. The five R groups give 30
                            ' values of 8, which is 240 characters before conversion.
                            If Not Fd10xNamesR(0) Is Nothing Then .Fd10xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(1) Is Nothing Then .Fd10xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(2) Is Nothing Then .Fd10xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(3) Is Nothing Then .Fd10xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_4 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(4) Is Nothing Then .Fd10xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(5) Is Nothing Then .Fd10xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' The S arrays use width 12 instead of 8. For example, a
                            ' seven-character entry is padded with five spaces to 12, and the same
                            ' six-entry requirement on the array applies.
                            If Not Fd2xNamesS(0) Is Nothing Then .Fd2xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_1 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(1) Is Nothing Then .Fd2xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_2 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(2) Is Nothing Then .Fd2xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_3 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(3) Is Nothing Then .Fd2xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_4 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(4) Is Nothing Then .Fd2xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_5 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(5) Is Nothing Then .Fd2xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_6 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd4xNamesS maps indexes 0 to 5 onto _1 to _6 at width 12, with
                            ' blanks for Nothing entries.
                            If Not Fd4xNamesS(0) Is Nothing Then .Fd4xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_1 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(1) Is Nothing Then .Fd4xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_2 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(2) Is Nothing Then .Fd4xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_3 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(3) Is Nothing Then .Fd4xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_4 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(4) Is Nothing Then .Fd4xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_5 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(5) Is Nothing Then .Fd4xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_6 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd6xNamesS follows the same mapping and width of 12.
                            If Not Fd6xNamesS(0) Is Nothing Then .Fd6xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_1 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(1) Is Nothing Then .Fd6xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_2 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(2) Is Nothing Then .Fd6xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_3 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(3) Is Nothing Then .Fd6xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_4 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(4) Is Nothing Then .Fd6xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_5 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(5) Is Nothing Then .Fd6xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_6 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd8xNamesS follows the same mapping and width of 12.
                            If Not Fd8xNamesS(0) Is Nothing Then .Fd8xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_1 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(1) Is Nothing Then .Fd8xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_2 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(2) Is Nothing Then .Fd8xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_3 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(3) Is Nothing Then .Fd8xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_4 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(4) Is Nothing Then .Fd8xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_5 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(5) Is Nothing Then .Fd8xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_6 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd10xNamesS closes the name groups. The five S groups give 30 values
                            ' of 12, which is 360 characters before conversion.
                            If Not Fd10xNamesS(0) Is Nothing Then .Fd10xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_1 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(1) Is Nothing Then .Fd10xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_2 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(2) Is Nothing Then .Fd10xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_3 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(3) Is Nothing Then .Fd10xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_4 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(4) Is Nothing Then .Fd10xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_5 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(5) Is Nothing Then .Fd10xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_6 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' AuditId is 8 wide in this layout but only 4 wide in the other, so a
                            ' value that fits here can be longer than the pad width in the HP
                            ' branch.
                            If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' The audit date and time skip the Nothing guard used for the string
                            ' members and go straight to the converters; any error those raise
                            ' surfaces through the Catch.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate).ToCharArray
                            ' AuditTime goes to VarToHPUnsignedNum with the same 8 and 0 arguments
                            ' that the other layout passes to VarToCOMP, so only the encoding
                            ' differs between the formats.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
                            ' This runs only after every member above is set, so the text reflects
                            ' this record's current values. It is the only assignment of sTemp on
                            ' the QDBI path.
                            sTemp = sQDBIInt.AsString()
                        End With
                    Catch Ex As Exception
                        ' The message names the class and structure and embeds the original
                        ' message and stack trace as text. The box appears before the throw, so
                        ' the caller sees the exception only after the user dismisses it.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_FIELD_DEF." + "  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                        ' The original exception is not attached as InnerException, so its type is
                        ' visible only through the text. Callers get an ApplicationException for
                        ' any failure inside either Try block.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_FIELD_DEF." + "  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI builds the sHPInt layout.
                Case Else
                    ' The error path is identical to the QDBI branch, text included, so the
                    ' message does not say which layout failed.
                    Try
                        ' sHPInt is filled in the same order and from the same values as sQDBIInt;
                        ' only the widths of DiNo and AuditId and the audit converters differ.
                        With sHPInt
                            ' Here DiNo goes through VBStrToHPStr at width 2 instead of
                            ' InflateString at width 3. For example, "7" is sent as "7 ", and a
                            ' three-character DiNo passes PadRight unchanged at length 3.
                            If Not DiNo Is Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The R name groups keep width 8 in this layout, so these lines
                            ' produce the same per-entry input as the QDBI branch.
                            If Not Fd2xNamesR(0) Is Nothing Then .Fd2xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(1) Is Nothing Then .Fd2xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(2) Is Nothing Then .Fd2xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' QSSHPNet and QSSHPNET name the same module because Visual Basic
                            ' identifiers ignore case, so the mixed spelling on these lines
                            ' changes nothing.
                            If Not Fd2xNamesR(3) Is Nothing Then .Fd2xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_4 = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(4) Is Nothing Then .Fd2xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd2xNamesR(5) Is Nothing Then .Fd2xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd2xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd2xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd4xNamesR again maps indexes 0 to 5 onto _1 to _6 at width 8.
                            If Not Fd4xNamesR(0) Is Nothing Then .Fd4xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(1) Is Nothing Then .Fd4xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(2) Is Nothing Then .Fd4xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(3) Is Nothing Then .Fd4xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_4 = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(4) Is Nothing Then .Fd4xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd4xNamesR(5) Is Nothing Then .Fd4xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd4xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd4xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd6xNamesR uses the same width of 8, with eight spaces for a Nothing
                            ' entry.
                            If Not Fd6xNamesR(0) Is Nothing Then .Fd6xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(1) Is Nothing Then .Fd6xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(2) Is Nothing Then .Fd6xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(3) Is Nothing Then .Fd6xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_4 = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(4) Is Nothing Then .Fd6xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd6xNamesR(5) Is Nothing Then .Fd6xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd6xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd6xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd8xNamesR requires six entries here as well, or the indexing throws
                            ' into the Catch.
                            If Not Fd8xNamesR(0) Is Nothing Then .Fd8xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_1 = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(1) Is Nothing Then .Fd8xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(2) Is Nothing Then .Fd8xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(3) Is Nothing Then .Fd8xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_4 = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(4) Is Nothing Then .Fd8xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd8xNamesR(5) Is Nothing Then .Fd8xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd8xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd8xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' Fd10xNamesR in this layout is again six entries of 8.
                            If Not Fd10xNamesR(0) Is Nothing Then .Fd10xNamesR_1 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(0).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(1) Is Nothing Then .Fd10xNamesR_2 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(1).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(2) Is Nothing Then .Fd10xNamesR_3 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(2).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_3 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(3) Is Nothing Then .Fd10xNamesR_4 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(3).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_4 = QSSHPNet.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(4) Is Nothing Then .Fd10xNamesR_5 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(4).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_5 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Not Fd10xNamesR(5) Is Nothing Then .Fd10xNamesR_6 = QSSHPNET.VBStrToHPStr(Fd10xNamesR(5).PadRight(8), 8).ToCharArray Else .Fd10xNamesR_6 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' The S name groups keep width 12 in this layout too, and a Nothing
                            ' entry becomes twelve spaces before conversion.
                            If Not Fd2xNamesS(0) Is Nothing Then .Fd2xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_1 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(1) Is Nothing Then .Fd2xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_2 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(2) Is Nothing Then .Fd2xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_3 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(3) Is Nothing Then .Fd2xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_4 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(4) Is Nothing Then .Fd2xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_5 = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd2xNamesS(5) Is Nothing Then .Fd2xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd2xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd2xNamesS_6 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd4xNamesS follows the same mapping at width 12.
                            If Not Fd4xNamesS(0) Is Nothing Then .Fd4xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_1 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(1) Is Nothing Then .Fd4xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_2 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(2) Is Nothing Then .Fd4xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_3 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(3) Is Nothing Then .Fd4xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_4 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(4) Is Nothing Then .Fd4xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd4xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_5 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd4xNamesS(5) Is Nothing Then .Fd4xNamesS_6 = QSSHPNet.VBStrToHPStr(Fd4xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd4xNamesS_6 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd6xNamesS follows the same mapping at width 12.
                            If Not Fd6xNamesS(0) Is Nothing Then .Fd6xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_1 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(1) Is Nothing Then .Fd6xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_2 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(2) Is Nothing Then .Fd6xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_3 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(3) Is Nothing Then .Fd6xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_4 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(4) Is Nothing Then .Fd6xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_5 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd6xNamesS(5) Is Nothing Then .Fd6xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd6xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd6xNamesS_6 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd8xNamesS follows the same mapping at width 12.
                            If Not Fd8xNamesS(0) Is Nothing Then .Fd8xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_1 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(1) Is Nothing Then .Fd8xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_2 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(2) Is Nothing Then .Fd8xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_3 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(3) Is Nothing Then .Fd8xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_4 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(4) Is Nothing Then .Fd8xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_5 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd8xNamesS(5) Is Nothing Then .Fd8xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd8xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd8xNamesS_6 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Fd10xNamesS is the last name group of this layout, again six entries
                            ' of 12.
                            If Not Fd10xNamesS(0) Is Nothing Then .Fd10xNamesS_1 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(0).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_1 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(1) Is Nothing Then .Fd10xNamesS_2 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(1).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_2 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(2) Is Nothing Then .Fd10xNamesS_3 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(2).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_3 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(3) Is Nothing Then .Fd10xNamesS_4 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(3).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_4 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(4) Is Nothing Then .Fd10xNamesS_5 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(4).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_5 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Not Fd10xNamesS(5) Is Nothing Then .Fd10xNamesS_6 = QSSHPNET.VBStrToHPStr(Fd10xNamesS(5).PadRight(12), 12).ToCharArray Else .Fd10xNamesS_6 = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' AuditId is only 4 wide here. For example, "AB" becomes "AB  ", while
                            ' a six-character id such as "AB12CD" passes PadRight unchanged and
                            ' reaches the converter at length 6.
                            If Not AuditId Is Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' AuditDate uses the COMP date converter here instead of the
                            ' HPUnsignedNum one, so the two layouts encode the same date
                            ' differently.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate).ToCharArray
                            ' AuditTime uses VarToCOMP with the same 8 and 0 arguments as the QDBI
                            ' branch.
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0).ToCharArray
                            ' This is the only assignment of sTemp on this path, and it runs after
                            ' every member of sHPInt above has been written.
                            sTemp = sHPInt.AsString()
                        End With
                    Catch Ex As Exception
                        ' Shows the same dialog and text as the QDBI branch.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_FIELD_DEF." + "  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                        ' Rethrows as an ApplicationException. sTemp stays unassigned, but the
                        ' throw leaves the method before the Return is reached.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_FIELD_DEF." + "  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    End Try
            End Select
            ' This is reached only when one branch finished without throwing, so the value is
            ' always the output of sQDBIInt.AsString or sHPInt.AsString.
            Return sTemp
        End Function

    End Structure

#End Region

End Class
