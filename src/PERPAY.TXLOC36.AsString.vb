' Serializes a TXLOC36 record into one of two fixed-layout string forms, chosen by a format name.
' AsString copies each managed member into the matching field of a member buffer and converts each
' one through the QSSHPNET helpers. The members are two dates, an audit id, a comment, two numbers
' and four ten-slot arrays. It then returns that buffer's own AsString result. The name "QDBI"
' selects sQDBIInt and its encoders; every other name selects sHPInt and the COMP helpers. Buffers
' are overwritten in place on each call.
Partial Public Class PERPAY
    Partial Public Structure TXLOC36

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Implements the retriever interface's AsString. Both branches assign fields in the same
        ''' order and apply the same null-to-blank rule to strings. They differ in the date and
        ''' number encoders and in the audit id width: 8 characters for QDBI, 4 otherwise. An
        ''' exception raised while filling or rendering either buffer is reported and reaches the
        ''' caller as an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Normalizing case and outer blanks makes the match forgiving, so " qdbi " becomes
            ' "QDBI" and selects the first branch. A Nothing or blank argument normalizes to an
            ' empty string, which compares unequal and falls through to the HP branch.
            Dim Q As String = Trim(UCase(DataFormatString))

            ' Only the exact normalized text QDBI chooses this layout. Unknown names raise no
            ' error: "HP", "XML" or a misspelled "QDB" all produce the sHPInt rendering.
            If Q = "QDBI" Then

                'Handle QDBI case
                'Note first all the types must be converted
                Try
                    ' Fields are assigned in record order into sQDBIInt. If a conversion throws
                    ' midway, the fields already assigned keep their new values and the rest keep
                    ' what the previous call left. That partially filled buffer is never rendered,
                    ' because control jumps to the Catch.
                    With sQDBIInt
                        ' In this layout both dates go through the unsigned-number date encoder,
                        ' whereas the HP branch uses VBDateToCOMP for the same members.
                        .Txloc36EffDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Txloc36EffDate)
                        .Txloc36AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Txloc36AuditDate)
                        ' A Nothing audit id is replaced by blanks rather than passed on, so the
                        ' encoder always receives a string at least as long as the field. PadRight
                        ' only lengthens: "ABC" becomes ABC plus five spaces. A 10-character id
                        ' stays 10 characters when handed to VBStrToHPStr with width 8.
                        If Txloc36AuditId IsNot Nothing Then
                            .Txloc36AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36AuditId.PadRight(8), 8)
                        Else
                            ' Space(8) yields exactly the field width, so a missing id encodes the
                            ' same as an id of eight blanks.
                            .Txloc36AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Same null-to-blank rule at width 30, identical in both branches. An
                        ' empty comment becomes thirty spaces through PadRight and Nothing becomes
                        ' thirty spaces through Space(30), so the two cases encode alike.
                        If Txloc36Comment IsNot Nothing Then
                            .Txloc36Comment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36Comment.PadRight(30), 30)
                        Else
                            .Txloc36Comment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The arguments (0, 4) are the same ones the HP branch passes to VarToCOMP
                        ' for this member, so a change to them has to be made in both branches to
                        ' keep the layouts matched.
                        .Txloc36SupRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36SupRate, 0, 4)
                        ' Whallow is the only number here encoded with the signed QDBI encoder,
                        ' while the other numbers use the unsigned one. Its (5, 2) arguments match
                        ' those given to VarToCOMP3 in the HP branch.
                        .Txloc36Whallow = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txloc36Whallow, 5, 2)
                        ' The ten W4Cc slots map indexes 0 to 9 onto fields _1 to _10. Each is
                        ' padded to two characters, and Nothing is replaced by two blanks.
                        ' Indexing assumes the array exists and holds at least ten elements. A
                        ' Nothing or shorter array raises an exception, which the Catch turns into
                        ' an ApplicationException.
                        If Txloc36W4Cc(0) IsNot Nothing Then
                            .Txloc36W4Cc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(0).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(1) IsNot Nothing Then
                            .Txloc36W4Cc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(1).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(2) IsNot Nothing Then
                            .Txloc36W4Cc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(2).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(3) IsNot Nothing Then
                            .Txloc36W4Cc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(3).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(4) IsNot Nothing Then
                            .Txloc36W4Cc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(4).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(5) IsNot Nothing Then
                            .Txloc36W4Cc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(5).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(6) IsNot Nothing Then
                            .Txloc36W4Cc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(6).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(7) IsNot Nothing Then
                            .Txloc36W4Cc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(7).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(8) IsNot Nothing Then
                            .Txloc36W4Cc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(8).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(9) IsNot Nothing Then
                            .Txloc36W4Cc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(9).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The W4Name slots follow the same index-to-suffix mapping at width 20, so
                        ' W4Name(3) fills Txloc36W4Name_4. A name of "SMITH" reaches the encoder
                        ' as SMITH followed by fifteen blanks.
                        If Txloc36W4Name(0) IsNot Nothing Then
                            .Txloc36W4Name_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(0).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(1) IsNot Nothing Then
                            .Txloc36W4Name_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(1).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(2) IsNot Nothing Then
                            .Txloc36W4Name_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(2).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(3) IsNot Nothing Then
                            .Txloc36W4Name_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(3).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(4) IsNot Nothing Then
                            .Txloc36W4Name_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(4).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(5) IsNot Nothing Then
                            .Txloc36W4Name_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(5).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(6) IsNot Nothing Then
                            .Txloc36W4Name_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(6).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(7) IsNot Nothing Then
                            .Txloc36W4Name_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(7).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(8) IsNot Nothing Then
                            .Txloc36W4Name_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(8).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(9) IsNot Nothing Then
                            .Txloc36W4Name_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(9).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        ' Unlike the string slots, tax percentages are passed straight to the
                        ' encoder with no null check. All ten use the same (0, 6) arguments as the
                        ' HP branch. How a missing value is treated is left to VarToHPUnsignedNum.
                        .Txloc36TaxPct_1 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(0), 0, 6)
                        .Txloc36TaxPct_2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(1), 0, 6)
                        .Txloc36TaxPct_3 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(2), 0, 6)
                        .Txloc36TaxPct_4 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(3), 0, 6)
                        .Txloc36TaxPct_5 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(4), 0, 6)
                        .Txloc36TaxPct_6 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(5), 0, 6)
                        .Txloc36TaxPct_7 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(6), 0, 6)
                        .Txloc36TaxPct_8 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(7), 0, 6)
                        .Txloc36TaxPct_9 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(8), 0, 6)
                        .Txloc36TaxPct_10 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txloc36TaxPct(9), 0, 6)
                        ' Tax rule codes take the two-character null-to-blank path. An unset rule
                        ' and an empty-string rule both become two blanks and so produce the same
                        ' encoded field.
                        If Txloc36TaxRule(0) IsNot Nothing Then
                            .Txloc36TaxRule_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(0).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(1) IsNot Nothing Then
                            .Txloc36TaxRule_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(1).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(2) IsNot Nothing Then
                            .Txloc36TaxRule_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(2).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(3) IsNot Nothing Then
                            .Txloc36TaxRule_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(3).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(4) IsNot Nothing Then
                            .Txloc36TaxRule_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(4).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(5) IsNot Nothing Then
                            .Txloc36TaxRule_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(5).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(6) IsNot Nothing Then
                            .Txloc36TaxRule_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(6).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(7) IsNot Nothing Then
                            .Txloc36TaxRule_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(7).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(8) IsNot Nothing Then
                            .Txloc36TaxRule_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(8).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(9) IsNot Nothing Then
                            .Txloc36TaxRule_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(9).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                    End With
                    ' Rendering is delegated to the buffer, so the output's layout and length come
                    ' from sQDBIInt's AsString, not from this method. This call sits inside the
                    ' Try, so its failures are wrapped as well.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    ' The message box is shown before the rethrow, so each failure in this branch
                    ' raises a dialog and still propagates. A caller that catches the exception
                    ' does not prevent the dialog.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLOC36.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' inside its own message and sets no InnerException. Callers catching it
                    ' therefore cannot inspect the original exception's type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLOC36.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' The HP branch follows the same traversal as above, but fills sHPInt and uses the
                ' COMP family of encoders. It runs for every format name other than QDBI.
                Try
                    'Note first all the types must be converted
                    With sHPInt
                        ' Here dates are encoded with VBDateToCOMP rather than the unsigned-number
                        ' encoder used for QDBI.
                        .Txloc36EffDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Txloc36EffDate)
                        ' The audit date shares the effective date's COMP encoding, so both date
                        ' fields have one representation within each layout.
                        .Txloc36AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Txloc36AuditDate)
                        If Txloc36AuditId IsNot Nothing Then
                            ' In this layout the audit id is four characters wide, against eight
                            ' in QDBI. "JDOE" fits exactly and "AB" becomes AB plus two blanks. An
                            ' id longer than four characters is passed on unshortened, and what
                            ' width 4 does to it is up to VBStrToHPStr.
                            .Txloc36AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36AuditId.PadRight(4), 4)
                        Else
                            .Txloc36AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Txloc36Comment IsNot Nothing Then
                            .Txloc36Comment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36Comment.PadRight(30), 30)
                        Else
                            .Txloc36Comment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The rate uses VarToCOMP with the same (0, 4) arguments as in the QDBI
                        ' branch.
                        .Txloc36SupRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36SupRate, 0, 4)
                        ' Only Whallow goes through VarToCOMP3 in this branch, mirroring its
                        ' separate signed encoder in the QDBI branch. The (5, 2) arguments are
                        ' shared between the two.
                        .Txloc36Whallow = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Txloc36Whallow, 5, 2)
                        ' From here the W4Cc, W4Name and TaxRule slots repeat the QDBI branch's
                        ' widths (2, 20, 2) and its null-to-blank rule exactly. The two layouts
                        ' stay consistent for these members only if edits are made in both
                        ' branches.
                        If Txloc36W4Cc(0) IsNot Nothing Then
                            .Txloc36W4Cc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(0).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(1) IsNot Nothing Then
                            .Txloc36W4Cc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(1).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(2) IsNot Nothing Then
                            .Txloc36W4Cc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(2).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(3) IsNot Nothing Then
                            .Txloc36W4Cc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(3).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(4) IsNot Nothing Then
                            .Txloc36W4Cc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(4).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(5) IsNot Nothing Then
                            .Txloc36W4Cc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(5).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(6) IsNot Nothing Then
                            .Txloc36W4Cc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(6).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(7) IsNot Nothing Then
                            .Txloc36W4Cc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(7).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(8) IsNot Nothing Then
                            .Txloc36W4Cc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(8).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36W4Cc(9) IsNot Nothing Then
                            .Txloc36W4Cc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Cc(9).PadRight(2), 2)
                        Else
                            .Txloc36W4Cc_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Same requirement as the QDBI branch: W4Name must not be Nothing and must
                        ' reach index 9, or the resulting exception is wrapped and rethrown.
                        If Txloc36W4Name(0) IsNot Nothing Then
                            .Txloc36W4Name_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(0).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(1) IsNot Nothing Then
                            .Txloc36W4Name_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(1).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(2) IsNot Nothing Then
                            .Txloc36W4Name_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(2).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(3) IsNot Nothing Then
                            .Txloc36W4Name_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(3).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(4) IsNot Nothing Then
                            .Txloc36W4Name_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(4).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(5) IsNot Nothing Then
                            .Txloc36W4Name_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(5).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(6) IsNot Nothing Then
                            .Txloc36W4Name_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(6).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(7) IsNot Nothing Then
                            .Txloc36W4Name_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(7).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(8) IsNot Nothing Then
                            .Txloc36W4Name_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(8).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Txloc36W4Name(9) IsNot Nothing Then
                            .Txloc36W4Name_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36W4Name(9).PadRight(20), 20)
                        Else
                            .Txloc36W4Name_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        ' Tax percentages go through VarToCOMP with (0, 6), the same arguments
                        ' given to VarToHPUnsignedNum in the QDBI branch. Again no null check is
                        ' made here.
                        .Txloc36TaxPct_1 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(0), 0, 6)
                        .Txloc36TaxPct_2 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(1), 0, 6)
                        .Txloc36TaxPct_3 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(2), 0, 6)
                        .Txloc36TaxPct_4 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(3), 0, 6)
                        .Txloc36TaxPct_5 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(4), 0, 6)
                        .Txloc36TaxPct_6 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(5), 0, 6)
                        .Txloc36TaxPct_7 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(6), 0, 6)
                        .Txloc36TaxPct_8 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(7), 0, 6)
                        .Txloc36TaxPct_9 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(8), 0, 6)
                        .Txloc36TaxPct_10 = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Txloc36TaxPct(9), 0, 6)
                        ' Tax rule index 0 fills suffix _1, and the same mapping continues through
                        ' index 9 to _10.
                        If Txloc36TaxRule(0) IsNot Nothing Then
                            .Txloc36TaxRule_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(0).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(1) IsNot Nothing Then
                            .Txloc36TaxRule_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(1).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(2) IsNot Nothing Then
                            .Txloc36TaxRule_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(2).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(3) IsNot Nothing Then
                            .Txloc36TaxRule_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(3).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(4) IsNot Nothing Then
                            .Txloc36TaxRule_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(4).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(5) IsNot Nothing Then
                            .Txloc36TaxRule_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(5).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(6) IsNot Nothing Then
                            .Txloc36TaxRule_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(6).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(7) IsNot Nothing Then
                            .Txloc36TaxRule_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(7).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(8) IsNot Nothing Then
                            .Txloc36TaxRule_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(8).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Txloc36TaxRule(9) IsNot Nothing Then
                            .Txloc36TaxRule_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txloc36TaxRule(9).PadRight(2), 2)
                        Else
                            .Txloc36TaxRule_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                    End With
                    ' The result layout comes from sHPInt's own AsString. Because sHPInt was just
                    ' fully overwritten, the returned text reflects only this call's record, while
                    ' sQDBIInt keeps what an earlier QDBI call left.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    ' The message text is identical to the QDBI branch's, so neither the dialog
                    ' nor the exception shows which layout was being built.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLOC36.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' As in the QDBI branch, the original exception survives only as text inside
                    ' the new exception's message.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLOC36.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function


    End Structure

End Class
